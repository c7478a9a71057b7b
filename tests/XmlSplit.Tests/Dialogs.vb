Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that the wizard opens, as a user would, while a test's action runs.
''' </summary>
Friend Module Dialogs
    Private ReadOnly MessageText As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)

    ''' <summary>
    ''' Runs act. Each modal dialog that opens meanwhile is handed to answer with its text (a
    ''' message box's message, else the form's type name); answer returns the caption of the button
    ''' to click, or Nothing to close the dialog. Returns the texts of the dialogs, in order.
    ''' </summary>
    Friend Function Answering(ByVal act As Action, Optional ByVal answer As Func(Of Form, String, String) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim timer As New Timer()
        timer.Interval = 100
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If dialog Is Nothing OrElse Not answered.Add(dialog) Then Return
                Dim text As String = If(MessageText.DeclaringType.IsInstanceOfType(dialog), CStr(MessageText.GetValue(dialog)), dialog.GetType().Name)
                seen.Add(text)
                Dim caption As String = If(answer Is Nothing, Nothing, answer(dialog, text))
                If caption Is Nothing Then
                    dialog.Close()
                Else
                    Find(Of Button)(dialog, caption).PerformClick()
                End If
            End Sub
        timer.Start()
        Try
            act()
        Finally
            timer.Stop()
        End Try
        Return seen
    End Function

    ''' <summary>Types path into an open or save file dialog; returns the caption of the button to click.</summary>
    Friend Function ChooseFile(ByVal dialog As Form, ByVal path As String) As String
        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        Return If(Find(Of Button)(dialog, "Save") Is Nothing, "Open", "Save")
    End Function

    ''' <summary>The control of type T in parent, at any depth, whose Text or Name is given.</summary>
    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal textOrName As String) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (c.Text = textOrName OrElse c.Name = textOrName) Then Return DirectCast(c, T)
            Dim inner As T = Find(Of T)(c, textOrName)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Module
