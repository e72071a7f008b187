' Stand-in for Process.Start on non-Windows builds: Debian's Mono 6.8 never hands a document or
' address to the desktop's opener, so this hands it to xdg-open. A backslash in a Windows path
' stands for the folder separator.
Namespace Global.System.Diagnostics

    Public Class Process

        Public Shared Function Start(fileName As String) As Process
            Shell("xdg-open """ & fileName.Replace("\", "/") & """", AppWinStyle.NormalFocus)
            Return Nothing
        End Function

    End Class

End Namespace
