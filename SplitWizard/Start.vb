''' <summary>
''' The start: makes sure the data folder that an installer leaves is there, hands unhandled
''' UI-thread exceptions to the error report, and runs the intro.
''' </summary>
Friend Module Start
    Friend Sub Main()
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & KeyMaterial.DataFolder)
        AddHandler Application.ThreadException, AddressOf SplitDialog.UnhandledThreadExceptionHandler
        Application.Run(New IntroForm())
    End Sub
End Module
