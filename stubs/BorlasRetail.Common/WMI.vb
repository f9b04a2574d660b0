' Stand-in for BorlasRetail.Common.WMI, the Windows Management Instrumentation queries of another
' maker's library that can't be had: the account is found through its well-known SID instead.
Public Class WMI

    ''' <summary>
    ''' The name of the all-users account (well-known SID S-1-1-0), or "" when it can't be found.
    ''' </summary>
    Public Function Win32_AccountSID() As String
        Try
            Return New SecurityIdentifier("S-1-1-0").Translate(GetType(NTAccount)).Value
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
