' A Windows Forms dialog that requests and imports product licenses for a licensed object. A
' request takes the name and company fields, gets a serial from the shared Generator, and writes a
' request file holding the public half of an RSA key kept in a named machine key container. The
' file is then mailed or its folder opened. An import rebinds Generator to a chosen license file,
' reopens the same container, grants the current account read access to its key file, and decrypts
' and validates the license with the object's hashed password. A valid import sets the flag that
' ValidKeyInfo reports and the OK dialog result.
Imports PelnoNix.BaseRegLicense
Partial Public Class ReqLicense
    Inherits frmValidate
    'Declare objects
    Private isValidImport As Boolean = False

    ' Declare public variable to hold strings
    Public Errors As Object = New Object
    Public Strings As Object
    Public HelpFile As String

    ' Declare private variables for minimum form dimensions
    Private meWidthMin As Integer
    Private meHeightMin As Integer
    ''' <summary>
    ''' Set at the end of Load so that resizes during InitializeComponent and before the first size
    ''' capture are not undone.
    ''' </summary>
    Private isMeLoad As Boolean

    'Override so we can test for valid before closing form
    Public Overrides Function ValidKeyInfo() As Boolean
        Return isValidImport
    End Function

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ShowWelcome is not read here; the licensed object is handed to the base form before the
    ''' designer runs.
    ''' </summary>
    Public Sub New(ByVal ShowWelcome As Boolean, ByVal LicensedObject As ILicensedObject)
        MyBase.New(LicensedObject)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        If Not (Me.LicensedObject Is Nothing) Then
            Me.Text += " for " & LicensedObject.Product
        End If
        ' The default generator has an empty first path and is used only for its serial in
        ' ProcessManualNewReg; Import replaces it with one bound to the license file.
        Me.Generator = New LicenseGenerator("", Me.LicensedObject.KeyFilePath, Me.LicensedObject.RegKeyPath, enmRegHive.HKEY_LOCAL_MACHINE)
    End Sub

    ''' <summary>
    ''' Reads and writes go straight to the base property, so the base form and this form share one
    ''' generator instance.
    ''' </summary>
    Public Overridable Shadows Property Generator() As LicenseGenerator
        Get
            Return MyBase.Generator
        End Get
        Set(ByVal value As LicenseGenerator)
            MyBase.Generator = value
        End Set
    End Property


    ''' <summary>
    ''' Fills the three text boxes and then runs the same request path as the OK button. A non-empty
    ''' license argument suppresses the mail and folder steps, and the request text comes back
    ''' through it. On an exception it shows a message and returns False, the Boolean default.
    ''' </summary>
    Public Function CreateLicense(ByVal firstName As String, ByVal lastName As String, ByVal company As String, Optional ByVal isCreateEmail As Boolean = True, Optional ByRef license As String = "") As Boolean
        Try
            Me.txtFirstName.Text = firstName
            Me.txtLastName.Text = lastName
            Me.txtCompany.Text = company
            Return ProcessManualNewReg(isCreateEmail, license)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result is the shared flag, so a failed import after an earlier success in the same form
    ''' still reports True.
    ''' </summary>
    Public Function ImportLicense(ByVal licenseFile As String) As Boolean
        Import(licenseFile)
        Return Me.isValidImport
    End Function

    Protected Overridable Function ProcessManualNewReg(Optional ByVal isCreateEmail As Boolean = True, Optional ByRef license As String = "") As Boolean
        ' If any of the three fields is empty, no branch returns, so the function yields False
        ' without any message.
        If txtFirstName.Text <> "" And txtLastName.Text <> "" And txtCompany.Text <> "" Then
            Dim isNeedCreateReqFile As Boolean = False
            If license <> "" Then isNeedCreateReqFile = True

            Try

                Dim reqFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\OneClickHelp\" & BorlasRetail.Common.Helper.Strings.SafeFileName(Me.LicensedObject.Product & "@LR_" & Me.txtCompany.Text & "_" & Me.txtFirstName.Text & "_" & Me.txtLastName.Text & ".req")

                ' A second generator, separate from the shared one, is built around the request
                ' file path; the fields set below are what end up in that file.
                Dim licGen As New LicenseGenerator(reqFilePath, Me.LicensedObject.KeyFilePath, Me.LicensedObject.RegKeyPath, enmRegHive.HKEY_LOCAL_MACHINE)

                licGen.FirstName = Me.txtFirstName.Text
                licGen.LastName = Me.txtLastName.Text
                licGen.Company = Me.txtCompany.Text

                'Generate the serial number
                Me.Generator.GenerateSerial(DateTime.MaxValue, 0)

                'Pull the serial number into the text box
                txtSerial.Text = Me.Generator.SerialNumber
                licGen.SerialNumber = txtSerial.Text

                'Generate the Product ID for this product
                licGen.Product = Me.LicensedObject.Product
                licGen.LicenseID = Me.LicensedObject.ID
                licGen.EndLicenseFileName = System.IO.Path.GetFileName(Me.LicensedObject.LicenseFilePath)

                Dim objCrypto As System.Security.Cryptography.RSACryptoServiceProvider = Nothing
                ' Import rebuilds this exact container name from the same product and ID, so the
                ' two must stay in step or the import will not find the key.
                Dim cryptoContainerName As String = "LanvaVel Solutions." & Me.LicensedObject.Product & "." & Me.LicensedObject.ID.ToString
                ' Provider type 1 is PROV_RSA_FULL. Because the key is in the machine store,
                ' creating or opening it can fail without admin rights.
                Dim cspParams As New System.Security.Cryptography.CspParameters(1, Nothing, cryptoContainerName)
                ' The exchange key slot and machine store select the same key that Import later
                ' opens by name.
                cspParams.KeyNumber = System.Security.Cryptography.KeyNumber.Exchange
                cspParams.Flags = System.Security.Cryptography.CspProviderFlags.UseMachineKeyStore
                Try
                    objCrypto = New System.Security.Cryptography.RSACryptoServiceProvider(cspParams)
                Catch ex As Exception
                    Throw New Exception("Error generating license request." & vbCrLf & ex.Message & vbCrLf & "You need Admin rights to works with program")
                End Try
                ' ToXmlString(False) exports only the public modulus and exponent, so the request
                ' file never holds the private key; the pair stays in the named container.
                licGen.LicenseKeyXML = objCrypto.ToXmlString(False)
                objCrypto.Clear()

                ' The generated request text is written back through the ByRef argument before any
                ' mail or folder step.
                license = licGen.GenerateLicenseFile("")
                ' A caller that passed a non-empty license wants only the request text, so the
                ' mail and folder steps are skipped.
                If isNeedCreateReqFile Then
                    Return True
                Else
                    If isCreateEmail Then
                        Try
                            'Just open up an e-mail with attachment for request
                            Dim Mail As New BorlasRetail.Common.Mapi
                            ' The request file path is passed as the attachment, and the subject
                            ' and body come from the localized Strings object.
                            Mail.AddRecip("license.requests@vendor.example", Nothing, False)
                            Mail.SendMail(reqFilePath, licGen.Product & Me.Strings.ProcessManualNewReg_1, Me.Strings.ProcessManualNewReg_2 & reqFilePath)
                        Catch ex As Exception
                            ' A mail failure is reported with the file path so the user can send
                            ' it by hand, and the request counts as failed.
                            BorlasRetail.Common.Logger.Wrapper.ShowError(ex.Message & vbCrLf & Me.Strings.ProcessManualNewReg_3 & reqFilePath, Constants.MessageType.Error, True, True, True)
                            Return False
                        End Try
                    Else
                        ' Without mail, the folder holding the request file is opened instead.
                        BorlasRetail.Common.Shell.Utils.ExecuteFile(System.IO.Path.GetDirectoryName(reqFilePath), Constants.WindowStyle.Normally)
                    End If
                End If
                Return True
            Catch ex As Exception
                ' This also catches the rethrown container error, whose message mentions admin
                ' rights.
                BorlasRetail.Common.Logger.Wrapper.ShowError("Error generating license request." & vbCrLf & ex.Message, Constants.MessageType.Fatal, True, True, True)
                Return False
            End Try
        End If
    End Function

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' The wait cursor is set before the dialog appears, and the Finally block restores it
        ' whether the user cancels, the import succeeds or it throws.
        Cursor.Current = Cursors.WaitCursor
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        ofd.Title = Me.Strings.OfdTitle
        ofd.Filter = Me.Strings.OfdFilter

        Try
            ofd.FileName = ""
            If ofd.ShowDialog = DialogResult.OK Then
                Import(ofd.FileName)
            End If
        Catch ex As Exception
            BorlasRetail.Common.Logger.Wrapper.ShowError("Import of license failed!  " & ex.Message, Constants.MessageType.Fatal, True, False, True)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Import catches its own exceptions, so btnImport_Click's handler sees only errors from the
    ''' file dialog itself.
    ''' </summary>
    Private Sub Import(ByVal licenseFile As String)
        'change licence from file
        Dim licenseStream As System.IO.StreamReader = Nothing

        Try
            ' Rebinding here replaces the generator made in the constructor; afterwards Generator
            ' points at the license file even if the import fails.
            Me.Generator = New LicenseGenerator(licenseFile, Me.LicensedObject.KeyFilePath, Me.LicensedObject.RegKeyPath, enmRegHive.HKEY_LOCAL_MACHINE)
            With Me.Generator

                Dim apiHelper As New BorlasRetail.Common.Api.Helper
                Dim machineKeysFolder As String
                Dim aryMachineKeyFiles As New ArrayList

                ' Opens the key pair that ProcessManualNewReg stored under the same container
                ' name, so decryption can use the private key.
                .SetKeyFromStore("LanvaVel Solutions." & Me.LicensedObject.Product & "." & Me.LicensedObject.ID.ToString)
                BorlasRetail.Common.Logger.Wrapper.ShowError("Container was created", Constants.MessageType.Information, False, False, True)

                Dim oWMI As New BorlasRetail.Common.WMI()
                ' An empty result skips the permission step entirely and is only logged.
                Dim sAccountName As String = oWMI.Win32_AccountSID()
                Dim isGranted As Boolean
                If sAccountName <> "" Then
                    machineKeysFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Microsoft\Crypto\RSA\MachineKeys"
                    ' Collects every file in the machine key folder without recursion; each is
                    ' read as text to find the one whose contents name this container.
                    BorlasRetail.Common.IO.FilesAndDir.GetFilesListByFilter(machineKeysFolder, aryMachineKeyFiles, BorlasRetail.Common.IO.FilesAndDir.IsRecursion.No, ".", "", "", True)
                    Dim i As Integer
                    Dim s As String
                    For i = 0 To aryMachineKeyFiles.Count - 1
                        s = BorlasRetail.Common.IO.FilesAndDir.FileToString(aryMachineKeyFiles(i), "", "")
                        If s Is Nothing Then Continue For
                        ' A match counts only when the container name occurs past the first
                        ' character of the file text; the first match ends the loop whether or not
                        ' the grant succeeds.
                        If s.IndexOf("LanvaVel Solutions." & Me.LicensedObject.Product & "." & Me.LicensedObject.ID.ToString) > 0 Then
                            isGranted = BorlasRetail.Common.Security.AccessControl.AddFileSecurity(aryMachineKeyFiles(i), sAccountName, System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.AccessControlType.Allow)
                            If isGranted = False Then
                                Exit For
                            End If
                            BorlasRetail.Common.Logger.Wrapper.ShowError("Container permissions was init for " & sAccountName, Constants.MessageType.Information, False, False, True)
                            Exit For
                        End If
                    Next
                    ' isGranted is False if no file matched or if the grant failed. Either way this is
                    ' only logged and the import continues.
                    If isGranted = False Then
                        BorlasRetail.Common.Logger.Wrapper.ShowError("Container permissions was not init for " & sAccountName, Constants.MessageType.Information, False, False, True)
                    End If
                Else
                    BorlasRetail.Common.Logger.Wrapper.ShowError("Can not assign rights for all users!", Constants.MessageType.Information, False, False, True)
                End If

                ' The license ID must be set before decryption and validation, which run on this
                ' generator.
                .LicenseID = Me.LicensedObject.ID

                licenseStream = New System.IO.StreamReader(licenseFile, System.Text.Encoding.Unicode)
                'Read the entire file
                licenseStream.ReadToEnd()

                ' The hashed password serves both to decrypt the file contents and to parse and
                ' validate them below.
                Dim newLicense As String = .GetLicenseFromFileDecrypted(Generator.HashData(Me.LicensedObject.Password), False)

                'Now read the license data and validate
                .ParseLicense(newLicense, Generator.HashData(Me.LicensedObject.Password))
                If .LicenseValid(Generator.HashData(Me.LicensedObject.Password), False) Then
                    .GetLicenseFromFile()
                    isValidImport = True
                    ' Setting DialogResult to OK closes a modally shown form and reports success
                    ' to the caller.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    BorlasRetail.Common.Logger.Wrapper.ShowError("Successful license import!  ", Constants.MessageType.Information, False, False, True)
                Else
                    ' An invalid license leaves isValidImport as it was and keeps the form open.
                    MsgBox("License is not valid!", MsgBoxStyle.Critical, "Error")
                End If
            End With
        Catch ex As Exception
            BorlasRetail.Common.Logger.Wrapper.ShowError("Import of license failed!  You do not have administrative rights, probably." & ex.Message, Constants.MessageType.Fatal, True, False, True)
        Finally
            If Not (licenseStream Is Nothing) Then
                licenseStream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' All visible text, tooltips and help keywords come from the Strings object, so it must be
    ''' assigned before Load or these lookups fail.
    ''' </summary>
    Private Sub PrepareHelp()
        Dim app As AppDomain = System.AppDomain.CurrentDomain
        ' The help file is expected beside the application's base directory; the form itself opens
        ' at the table of contents while each control opens the keyword index.
        HelpProvider.HelpNamespace = app.BaseDirectory + "LicenseHelp.chm"

        HelpProvider.SetHelpNavigator(Me, HelpNavigator.TableOfContents)

        lblInfo.Text = Me.Strings.lblInfo
        grpImportLicense.Text = Me.Strings.grpImportLicense


        ' Load up lblFirstName text
        lblFirstName.Text = Me.Strings.lblFirstName
        ToolTip.SetToolTip(lblFirstName, Me.Strings.TTlblFirstName)
        HelpProvider.SetHelpKeyword(lblFirstName, Me.Strings.TTlblFirstName)
        HelpProvider.SetHelpNavigator(lblFirstName, HelpNavigator.KeywordIndex)
        lblFirstName.FlatStyle = FlatStyle.System

        ' Load up lblCompany text
        lblCompany.Text = Me.Strings.lblCompany
        ToolTip.SetToolTip(lblCompany, Me.Strings.TTlblCompany)
        HelpProvider.SetHelpKeyword(lblCompany, Me.Strings.TTlblCompany)
        HelpProvider.SetHelpNavigator(lblCompany, HelpNavigator.KeywordIndex)
        lblCompany.FlatStyle = FlatStyle.System

        ' Load up btnOk text
        btnOk.Text = Me.Strings.btnOk
        ToolTip.SetToolTip(btnOk, Me.Strings.TTbtnOk)
        HelpProvider.SetHelpKeyword(btnOk, Me.Strings.TTbtnOk)
        HelpProvider.SetHelpNavigator(btnOk, HelpNavigator.KeywordIndex)
        btnOk.FlatStyle = FlatStyle.System

        ' Load up lblLastName text
        lblLastName.Text = Me.Strings.lblLastName
        ToolTip.SetToolTip(lblLastName, Me.Strings.TTlblLastName)
        HelpProvider.SetHelpKeyword(lblLastName, Me.Strings.TTlblLastName)
        HelpProvider.SetHelpNavigator(lblLastName, HelpNavigator.KeywordIndex)
        lblLastName.FlatStyle = FlatStyle.System

        ' Load up lblImport text
        lblImport.Text = Me.Strings.lblImport
        ToolTip.SetToolTip(lblImport, Me.Strings.TTlblImport)
        HelpProvider.SetHelpKeyword(lblImport, Me.Strings.TTlblImport)
        HelpProvider.SetHelpNavigator(lblImport, HelpNavigator.KeywordIndex)
        lblImport.FlatStyle = FlatStyle.System

        ' Load up btnImport text
        btnImport.Text = Me.Strings.btnImport
        ToolTip.SetToolTip(btnImport, Me.Strings.TTbtnImport)
        HelpProvider.SetHelpKeyword(btnImport, Me.Strings.TTbtnImport)
        HelpProvider.SetHelpNavigator(btnImport, HelpNavigator.KeywordIndex)
        btnImport.FlatStyle = FlatStyle.System

        ' Load up btn Save text
        btnSave.Text = Me.Strings.btnSave
        ToolTip.SetToolTip(btnSave, Me.Strings.TTbtnSave)
        HelpProvider.SetHelpKeyword(btnSave, Me.Strings.TTbtnSave)
        HelpProvider.SetHelpNavigator(btnSave, HelpNavigator.KeywordIndex)
        btnSave.FlatStyle = FlatStyle.System
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Cursor.Current = Cursors.WaitCursor
        ' Without arguments a request mails the file; the form closes only when the request
        ' succeeds.
        If ProcessManualNewReg() Then
            Me.Close()
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Passing False opens the request folder instead of mail, and the form stays open with a
        ' confirmation.
        If ProcessManualNewReg(False) Then
            MsgBox(Me.Strings.btnSave_Click_1, MsgBoxStyle.Information, "Information")
        End If
    End Sub

    Private Sub ReqLicense_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Close()
    End Sub

    Private Sub ReqLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PrepareHelp()
        ' get starting size for the form
        meWidthMin = Me.Size.Width
        meHeightMin = Me.Size.Height
        isMeLoad = True
    End Sub

    Private Sub ReqLicense_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'to prevent user from changing form size 
        If isMeLoad Then
            Me.Width = meWidthMin
            Me.Height = meHeightMin
        End If
    End Sub

End Class
