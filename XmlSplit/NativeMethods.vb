Imports System.Runtime.InteropServices

''' <summary>
''' Only shared members are used; the private constructor blocks instances.
''' </summary>
Friend Class NativeMethods
        '
         '* The function determines whether the calling process is
         '* being debugged.
         '
         <DllImport("kernel32.dll", EntryPoint:="IsDebuggerPresent", CharSet:=CharSet.Unicode)> _
         Private Shared Function IsDebuggerPresent() As Integer
         End Function

         Private Sub New()
         End Sub

        '
         '* This method just provides a wrapper around IsDebuggerPresent
         '* method.
         '
         Public Shared Function unmanagedDebuggerPresent() As Boolean
         ' Reports only a debugger attached to this process through kernel32, so this works on
         ' Windows only.
         Return (IsDebuggerPresent() = 1)
         End Function
End Class
