' Stand-in for BorlasRetail.Common.Security.AccessControl, part of another maker's library that
' can't be had: adds a rule to a file's access list where the platform has one.
Namespace Security
    Public NotInheritable Class AccessControl

        ''' <summary>
        ''' Adds the rule for account to the file's access list. False when it can't (Mono has no
        ''' file access lists).
        ''' </summary>
        Public Shared Function AddFileSecurity(ByVal file As String, ByVal account As String, ByVal rights As FileSystemRights, ByVal type As AccessControlType) As Boolean
            Try
                Dim fileSecurity As FileSecurity = System.IO.File.GetAccessControl(file)
                fileSecurity.AddAccessRule(New FileSystemAccessRule(account, rights, type))
                System.IO.File.SetAccessControl(file, fileSecurity)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
