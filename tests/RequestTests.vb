Imports System.Security.Cryptography
Imports PelnoNix.RegLicense

''' <summary>
''' Send, Save, an empty field and CreateLicense, through the dialog as the example opens it.
''' </summary>
Public Class RequestTests

    <Fact>
    Public Sub SendWritesTheRequestMailsItAndCloses()
        Using dialog As New Dialog
            dialog.Fill("Ann", "Lee", "ACME")
            Dim serial As Control = dialog.Find("txtSerial")
            dialog.Click("btnOk")

            Assert.Equal(New Byte() {&HFF, &HFE}, File.ReadAllBytes(dialog.RequestFile).Take(2))
            Dim request As XElement = XElement.Parse(File.ReadAllText(dialog.RequestFile, Text.Encoding.Unicode))
            Assert.Equal({"Ann", "Lee", "ACME", serial.Text, "Demo Product", dialog.Product.ID.ToString(), "Demo.lic"},
                         {request.<FirstName>.Value, request.<LastName>.Value, request.<Company>.Value, request.<SerialNumber>.Value, request.<Product>.Value, request.<LicenseID>.Value, request.<EndLicenseFileName>.Value})
            Assert.NotEmpty(request.<SerialNumber>.Value)
            ' Provider type 1 is the full RSA provider. The key container name ends with the
            ' product ID, so each product gets its own machine-store key.
            Dim cspParams As New CspParameters(1, Nothing, "LanvaVel Solutions.Demo Product." & dialog.Product.ID.ToString())
            cspParams.KeyNumber = KeyNumber.Exchange
            cspParams.Flags = CspProviderFlags.UseMachineKeyStore Or CspProviderFlags.UseExistingKey
            ' ToXmlString(False) exports only the public parameters. This is the exact text the
            ' request must carry as LicenseKeyXML.
            Dim publicKey As String = New RSACryptoServiceProvider(cspParams).ToXmlString(False)
            Assert.Equal(publicKey, request.<LicenseKeyXML>.Value)
            ' The private exponent is serialized as a D element, so its absence shows no private
            ' key material went into the request.
            Assert.DoesNotContain("<D>", publicKey)

            ' Single fails unless exactly one mail was written for one click.
            Dim mail As String = File.ReadAllText(dialog.Mails().Single())
            Assert.Contains("To: license.requests@vendor.example", mail)
            Assert.Contains("Subject: Demo Product license request", mail)
            Assert.Contains(StringsEn.ProcessManualNewReg_2 & dialog.RequestFile & vbLf, mail)
            ' The attachment name is built as product, "@LR_", then company, first name and last
            ' name joined by underscores, plus ".req".
            Assert.Contains("filename=""Demo Product@LR_ACME_Ann_Lee.req""", mail)
            ' MIME base64 bodies wrap at 76 characters, so only the first encoded line can be
            ' matched verbatim.
            Assert.Contains(Convert.ToBase64String(File.ReadAllBytes(dialog.RequestFile)).Substring(0, 76), mail)
            Assert.False(dialog.Form.Visible)
            Assert.Empty(dialog.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SendWhenTheMailFailsShowsThePathAndStaysOpen()
        Using dialog As New Dialog
            ' An outbox inside a file can't be written
            Environment.SetEnvironmentVariable("BORLASRETAIL_OUTBOX", Path.Combine(dialog.Log, "outbox"))
            File.WriteAllText(dialog.Log, "")
            dialog.Fill("Ann", "Lee", "ACME")
            dialog.Click("btnOk")

            Assert.Contains(StringsEn.ProcessManualNewReg_3 & dialog.RequestFile, dialog.Messages.Single())
            Assert.Contains("Error: ", File.ReadAllText(dialog.Log))
            Assert.Contains(StringsEn.ProcessManualNewReg_3 & dialog.RequestFile, File.ReadAllText(dialog.Log))
            Assert.True(dialog.Form.Visible)
            ' While the outbox stays unwritable, a direct CreateLicense call with the same fields
            ' also reports failure.
            Assert.False(dialog.Form.CreateLicense("Ann", "Lee", "ACME"))
        End Using
    End Sub

    <Fact>
    Public Sub SaveOpensTheFolderAndTellsTheUser()
        Using dialog As New Dialog
            dialog.Fill("Ann", "Lee", "ACME")
            dialog.Click("btnSave")

            Assert.True(File.Exists(dialog.RequestFile))
            Assert.Equal({StringsEn.btnSave_Click_1}, dialog.Messages)
            ' The folder is opened without the click waiting for it, so this polls for up to 5000
            ' ms.
            Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(dialog.Opened), 5000))
            ' The opener receives the full directory of the request, not the file itself.
            Assert.Equal(Path.GetDirectoryName(Path.GetFullPath(dialog.RequestFile)), File.ReadAllText(dialog.Opened).Trim())
            Assert.Empty(dialog.Mails())
            Assert.True(dialog.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyFieldWritesNothingAndStaysOpen()
        Using dialog As New Dialog
            ' Each case blanks exactly one of the three fields.
            For Each fields As String() In {({"", "Lee", "ACME"}), ({"Ann", "", "ACME"}), ({"Ann", "Lee", ""})}
                dialog.Fill(fields(0), fields(1), fields(2))
                dialog.Click("btnOk")
                dialog.Click("btnSave")
                ' A False fourth argument does not bypass the empty-field check either.
                Assert.False(dialog.Form.CreateLicense(fields(0), fields(1), fields(2), False))
            Next

            ' These checks run after the loop, so none of the three attempts, by either button or
            ' by direct call, may have written a request, mail, message or folder opening.
            Assert.False(File.Exists(dialog.RequestFile))
            Assert.Empty(dialog.Mails())
            Assert.Empty(dialog.Messages)
            Assert.False(File.Exists(dialog.Opened))
            Assert.True(dialog.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CreateLicenseWithALicenseReturnsTheRequestTextOnly()
        Using dialog As New Dialog
            ' The preset value shows that the ByRef argument was overwritten with the request XML.
            Dim license As String = "wanted"
            Assert.True(dialog.Form.CreateLicense("Ann", "Lee", "ACME", True, license))

            Assert.Equal(File.ReadAllText(dialog.RequestFile, Text.Encoding.Unicode), license)
            Assert.Equal("Ann", XElement.Parse(license).<FirstName>.Value)
            Assert.Empty(dialog.Mails())
            Assert.Empty(dialog.Messages)
            ' Nothing can be polled for an event that should not happen, so this waits a fixed
            ' half second before asserting that no folder was opened.
            Threading.Thread.Sleep(500)
            Assert.False(File.Exists(dialog.Opened))
        End Using
    End Sub

End Class
