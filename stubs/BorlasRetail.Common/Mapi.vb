' Stand-in for BorlasRetail.Common.Mapi, the desktop mail client of another maker's library that
' can't be had: the composed mail is written as a mail file into an outbox folder.
Public Class Mapi
    Private ReadOnly recipients As New List(Of String)

    ''' <summary>
    ''' The outbox: the setting BORLASRETAIL_OUTBOX, else Outbox in the application's folder.
    ''' </summary>
    Public Shared ReadOnly Property Outbox() As String
        Get
            Return IO.FilesAndDir.GetEnvironmentInfo("BORLASRETAIL_OUTBOX", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Outbox"))
        End Get
    End Property

    ''' <summary>
    ''' Adds a recipient: "name &lt;address&gt;" when a name is given; as a copy when isCopy.
    ''' </summary>
    Public Sub AddRecip(ByVal address As String, ByVal name As String, ByVal isCopy As Boolean)
        recipients.Add(If(isCopy, "Cc: ", "To: ") & If(String.IsNullOrEmpty(name), address, name & " <" & address & ">"))
    End Sub

    ''' <summary>
    ''' Writes the mail to the recipients with the file attached into the outbox. Throws when the
    ''' file can't be read or the outbox can't be written.
    ''' </summary>
    Public Sub SendMail(ByVal attachment As String, ByVal subject As String, ByVal body As String)
        Const boundary As String = "=_attachment"
        Dim mail As New Text.StringBuilder()
        recipients.ForEach(Sub(r) mail.AppendLine(r))
        mail.AppendLine("Subject: " & subject)
        mail.AppendLine("MIME-Version: 1.0")
        mail.AppendLine("Content-Type: multipart/mixed; boundary=""" & boundary & """")
        mail.AppendLine().AppendLine("--" & boundary)
        mail.AppendLine("Content-Type: text/plain; charset=utf-8").AppendLine().AppendLine(body)
        mail.AppendLine("--" & boundary)
        mail.AppendLine("Content-Type: application/octet-stream; name=""" & Path.GetFileName(attachment) & """")
        mail.AppendLine("Content-Disposition: attachment; filename=""" & Path.GetFileName(attachment) & """")
        mail.AppendLine("Content-Transfer-Encoding: base64").AppendLine()
        mail.AppendLine(Convert.ToBase64String(File.ReadAllBytes(attachment), Base64FormattingOptions.InsertLineBreaks))
        mail.AppendLine("--" & boundary & "--")
        Directory.CreateDirectory(Outbox)
        File.WriteAllText(Path.Combine(Outbox, DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".eml"), mail.ToString())
    End Sub

End Class
