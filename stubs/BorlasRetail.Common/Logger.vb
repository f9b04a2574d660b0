' Stand-in for BorlasRetail.Common.Logger.Wrapper, part of another maker's library that can't be
' had: writes the log line and shows the message box that src/ asks for.
Namespace Logger
    Public NotInheritable Class Wrapper

        ''' <summary>
        ''' The log file: the setting BORLASRETAIL_LOG, else BorlasRetail.log in the application's folder.
        ''' </summary>
        Public Shared ReadOnly Property LogFile() As String
            Get
                Return IO.FilesAndDir.GetEnvironmentInfo("BORLASRETAIL_LOG", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BorlasRetail.log"))
            End Get
        End Property

        ''' <summary>
        ''' Writes the type and text as a log line when log is set, and shows the text in a message
        ''' box when show is set. This stand-in has no error report service, so report is not used.
        ''' </summary>
        Public Shared Sub ShowError(ByVal text As String, ByVal type As Constants.MessageType, ByVal show As Boolean, ByVal report As Boolean, ByVal log As Boolean)
            If log Then
                File.AppendAllText(LogFile, DateTime.Now.ToString("s") & " " & type.ToString() & ": " & text.Replace(vbCrLf, " ") & Environment.NewLine)
            End If
            If show Then
                MessageBox.Show(text, type.ToString(), MessageBoxButtons.OK, If(type = Constants.MessageType.Information, MessageBoxIcon.Information, MessageBoxIcon.Error))
            End If
        End Sub

    End Class
End Namespace
