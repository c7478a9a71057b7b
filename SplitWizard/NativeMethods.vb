''' <summary>
''' Wraps the kernel32 IsDebuggerPresent call, which returns nonzero when a native debugger is
''' attached; unmanagedDebuggerPresent tests for exactly one.
''' </summary>
Class NativeMethods
    Private Sub New()
    End Sub

    Public Shared Function unmanagedDebuggerPresent() As Boolean
        Return NativeMethods.IsDebuggerPresent() = 1
    End Function

    <System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="IsDebuggerPresent", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Private Shared Function IsDebuggerPresent() As Integer
    End Function
End Class
