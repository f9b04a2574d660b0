' Stand-in for BorlasRetail.Common.Shell.Utils, part of another maker's library that can't be had:
' hands a file or folder to the desktop's opener, xdg-open (Debian's xdg-utils).
Namespace Shell
    Public NotInheritable Class Utils

        ''' <summary>
        ''' Opens the file or folder with the program that the desktop chose for it.
        ''' </summary>
        Public Shared Sub ExecuteFile(ByVal path As String, ByVal style As Constants.WindowStyle)
            Process.Start(New ProcessStartInfo("xdg-open", """" & path & """") With {.UseShellExecute = False, .WindowStyle = CType(style, ProcessWindowStyle)})
        End Sub

    End Class
End Namespace
