Imports System.Security.Cryptography
Imports PelnoNix.BaseRegLicense
Imports PelnoNix.RegLicense

''' <summary>
''' Import of a license file after a request, through the dialog as the example opens it. No license
''' here passes the check: each test ends at its refusal.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Writes the license text as the vendor sends it: encrypted for the public key with the hash.
    ''' </summary>
    Public Shared Sub WriteLicenseFile(ByVal licenseFile As String, ByVal licenseText As String, ByVal publicKey As String, ByVal hash As String)
        Dim secret(31) As Byte
        RandomNumberGenerator.Create().GetBytes(secret)
        Dim keyPair As New RSACryptoServiceProvider
        keyPair.FromXmlString(publicKey)
        Using cipher As Aes = Aes.Create()
            cipher.Key = SHA256.Create().ComputeHash(secret.Concat(Text.Encoding.UTF8.GetBytes(hash)).ToArray())
            Dim data() As Byte = Text.Encoding.UTF8.GetBytes(licenseText)
            data = cipher.IV.Concat(cipher.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)).ToArray()
            IO.File.WriteAllText(licenseFile, Convert.ToBase64String(keyPair.Encrypt(secret, False)) & vbCrLf & Convert.ToBase64String(data), Text.Encoding.Unicode)
        End Using
    End Sub

    ''' <summary>
    ''' Requests a license in the dialog, then writes a license file for the request, sealed with
    ''' sealHash for the license id, and returns its path.
    ''' </summary>
    Private Shared Function LicenseFor(ByVal dialog As Dialog, ByVal licenseID As Guid, ByVal sealHash As String) As String
        Dim request As String = "request"
        Assert.True(dialog.Form.CreateLicense("Ann", "Lee", "ACME", True, request))
        Dim file As String = Path.Combine(dialog.Folder, "Demo.lic")
        Dim license As New LicenseGenerator(file, "", "", enmRegHive.HKEY_LOCAL_MACHINE)
        license.ParseLicense(request, "")
        license.LicenseID = licenseID
        Dim hash As String = license.HashData(dialog.Product.Password)
        WriteLicenseFile(file, license.GenerateLicenseFile(license.HashData(sealHash)), license.LicenseKeyXML, hash)
        Return file
    End Function

    <Fact>
    Public Sub ALicenseWithAWrongSealOrForAnotherIdIsRefused()
        Using dialog As New Dialog
            Assert.False(dialog.Form.ImportLicense(LicenseFor(dialog, dialog.Product.ID, "not the password")))
            Assert.False(dialog.Form.ImportLicense(LicenseFor(dialog, Guid.NewGuid(), dialog.Product.Password)))

            Assert.Equal({"License is not valid!", "License is not valid!"}, dialog.Messages)
            Assert.False(dialog.Form.ValidKeyInfo())
            Assert.Equal(DialogResult.None, dialog.Form.DialogResult)
            Assert.True(dialog.Form.Visible)
            Dim log As String = File.ReadAllText(dialog.Log)
            Assert.Contains("Information: Container was created", log)
            Assert.Contains("Information: Container permissions was not init for Everyone", log)
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatIsNotALicenseForTheKeyFails()
        Using dialog As New Dialog
            ' The request makes the key pair; its license file is then replaced
            Dim licenseFile As String = LicenseFor(dialog, dialog.Product.ID, "not the password")
            File.WriteAllText(licenseFile, "not a license", Text.Encoding.Unicode)
            dialog.ChosenFile = licenseFile
            dialog.Click("btnImport")
            Dim otherKey As String = New RSACryptoServiceProvider(1024).ToXmlString(False)
            WriteLicenseFile(licenseFile, File.ReadAllText(dialog.RequestFile, Text.Encoding.Unicode), otherKey, "")
            Assert.False(dialog.Form.ImportLicense(licenseFile))

            Assert.Equal({StringsEn.OfdTitle & "|" & StringsEn.OfdFilter.Split("|"c)(0)}, dialog.FileDialogs)
            Assert.Equal(2, dialog.Messages.Count)
            Assert.All(dialog.Messages, Sub(text) Assert.StartsWith("Import of license failed!", text))
            Assert.Equal(2, File.ReadAllLines(dialog.Log).Count(Function(line) line.Contains("Fatal: Import of license failed!")))
            Assert.False(dialog.Form.ValidKeyInfo())
        End Using
    End Sub

End Class
