Imports PelnoNix.RegLicense

''' <summary>
''' Opens the dialog as the example does, with its own outbox, log and desktop opener, and closes
''' the message boxes that it shows.
''' </summary>
Public Class Dialog
    Implements IDisposable

    Public ReadOnly Product As New Example.DemoProduct
    Public ReadOnly Form As New ReqLicense(True, Product)
    Public ReadOnly RequestFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\OneClickHelp\Demo Product@LR_ACME_Ann_Lee.req"
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    Public ReadOnly Outbox As String = Path.Combine(Folder, "outbox")
    Public ReadOnly Log As String = Path.Combine(Folder, "log.txt")
    ''' <summary>
    ''' Where the desktop opener writes what it was handed.
    ''' </summary>
    Public ReadOnly Opened As String = Path.Combine(Folder, "opened.txt")
    ''' <summary>
    ''' The texts of the message boxes closed so far.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The file that the user chooses in a file dialog, and each file dialog's title and file type.
    ''' </summary>
    Public ChosenFile As String
    Public ReadOnly FileDialogs As New List(Of String)
    Private WithEvents closer As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub New()
        Environment.SetEnvironmentVariable("BORLASRETAIL_OUTBOX", Outbox)
        Environment.SetEnvironmentVariable("BORLASRETAIL_LOG", Log)
        File.WriteAllText(Path.Combine(Folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & Opened & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(Folder, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        File.Delete(RequestFile)
        Form.Strings = New StringsEn
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Function Find(ByVal name As String) As Control
        Return Form.Controls.Find(name, True)(0)
    End Function

    Public Sub Fill(ByVal firstName As String, ByVal lastName As String, ByVal company As String)
        Find("txtFirstName").Text = firstName
        Find("txtLastName").Text = lastName
        Find("txtCompany").Text = company
    End Sub

    Public Sub Click(ByVal button As String)
        DirectCast(Find(button), Button).PerformClick()
        Application.DoEvents()
    End Sub

    Public Function Mails() As String()
        Return If(Directory.Exists(Outbox), Directory.GetFiles(Outbox), New String() {})
    End Function

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
            Messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
            box.Close()
        Next
        For Each picker As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "DialogForm").ToArray()
            Dim boxes() As ComboBox = picker.Controls.OfType(Of ComboBox).ToArray()
            FileDialogs.Add(picker.Text & "|" & boxes(0).Text)
            boxes(1).Text = ChosenFile
            picker.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class
