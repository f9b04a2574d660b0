' Stand-in for BorlasRetail.Common.Helper.Strings and BorlasRetail.Common.Api.Helper, parts of
' another maker's library that can't be had: only what src/ calls.
Namespace Helper
    Public NotInheritable Class Strings

        ''' <summary>
        ''' Replaces each character that Windows forbids in a file name with "_".
        ''' </summary>
        Public Shared Function SafeFileName(ByVal name As String) As String
            Return New String(name.Select(Function(c) If(Char.IsControl(c) OrElse "\/:*?""<>|".Contains(c), "_"c, c)).ToArray())
        End Function

    End Class
End Namespace

Namespace Api
    ''' <summary>
    ''' src/ only constructs it; none of its members is called.
    ''' </summary>
    Public Class Helper
    End Class
End Namespace
