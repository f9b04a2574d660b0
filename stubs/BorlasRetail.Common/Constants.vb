' Stand-in for BorlasRetail.Common.Constants, part of another maker's library that can't be had:
' only the enumerations that src/ uses.
Public NotInheritable Class Constants

    ''' <summary>
    ''' Kind of a message written by Logger.Wrapper.ShowError.
    ''' </summary>
    Public Enum MessageType
        [Error]
        Fatal
        Information
    End Enum

    ''' <summary>
    ''' How Shell.Utils.ExecuteFile shows what it opens; the values are those of ProcessWindowStyle.
    ''' </summary>
    Public Enum WindowStyle
        Normally = ProcessWindowStyle.Normal
    End Enum

End Class
