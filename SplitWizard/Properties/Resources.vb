Namespace Properties
    ''' <summary>
    ''' The images that the forms' designers show. The art is missing: each is a blank placeholder.
    ''' </summary>
    Friend Class Resources
        Friend Shared ReadOnly SplitXml As New Bitmap(16, 16)
        Friend Shared ReadOnly wizard As New Bitmap(16, 16)
        Friend Shared ReadOnly buyxmlsplit As New Bitmap(16, 16)
        Friend Shared ReadOnly key As New Bitmap(16, 16)
        Friend Shared ReadOnly help As New Bitmap(16, 16)
        Friend Shared ReadOnly Info As New Bitmap(16, 16)
        Friend Shared ReadOnly document As New Bitmap(16, 16)
    End Class
End Namespace
