Imports System.Security.Cryptography
Imports PelnoNix.BaseRegLicense

''' <summary>
''' The rules that requests and imports rest on: the serial number, the request text, decryption.
''' </summary>
Public Class LicenseGeneratorTests

    ''' <summary>
    ''' Only the license file path matters here: the constructor ignores the registry arguments, and
    ''' no test installs a license, so the key file path stays empty.
    ''' </summary>
    Private Shared Function Generator(ByVal file As String) As LicenseGenerator
        Return New LicenseGenerator(file, "", "", enmRegHive.HKEY_LOCAL_MACHINE)
    End Function

    <Fact>
    Public Sub TheSerialNumberFollowsTheMachineAndTheArguments()
        Dim first As LicenseGenerator = Generator("")
        Dim second As LicenseGenerator = Generator("")
        ' The serial hashes the machine name, OS version, round-trip expiry text and count, so the
        ' same arguments on one machine give the same serial.
        first.GenerateSerial(DateTime.MaxValue, 0)
        second.GenerateSerial(DateTime.MaxValue, 0)
        ' The first 10 hash bytes give 20 hex digits, split into five groups of four joined by
        ' dashes.
        Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){4}$", first.SerialNumber)
        Assert.Equal(first.SerialNumber, second.SerialNumber)
        ' Changing only the count or only the expiry changes the hashed text, so the serial
        ' differs.
        second.GenerateSerial(DateTime.MaxValue, 1)
        Assert.NotEqual(first.SerialNumber, second.SerialNumber)
        second.GenerateSerial(New DateTime(2030, 1, 1), 0)
        Assert.NotEqual(first.SerialNumber, second.SerialNumber)
    End Sub

    <Fact>
    Public Sub TheRequestTextIsWrittenToANewFolderAndParsesBackButTheExpectedId()
        ' Neither folder exists yet; GenerateLicenseFile must create both.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "new", "a.req")
        Dim request As LicenseGenerator = Generator(file)
        request.FirstName = "Ann"
        request.LastName = "Lee"
        ' Markup characters check that the XML literal escapes them on write and that parsing
        ' restores them.
        request.Company = "ACME <&> Co"
        request.SerialNumber = "1234-5678"
        request.Product = "Demo Product"
        request.LicenseID = Guid.NewGuid()
        request.EndLicenseFileName = "Demo.lic"
        request.LicenseKeyXML = "<RSAKeyValue><Modulus>AQ==</Modulus></RSAKeyValue>"
        Dim requestText As String = request.GenerateLicenseFile("")
        Assert.Equal(requestText, IO.File.ReadAllText(file, Text.Encoding.Unicode))

        Dim expected As Guid = Guid.NewGuid()
        Dim read As LicenseGenerator = Generator(file)
        read.LicenseID = expected
        ' ParseLicense never reads the LicenseID element, so the id set beforehand stays.
        read.ParseLicense(requestText, "")
        Assert.Equal({"Ann", "Lee", "ACME <&> Co", "1234-5678", "Demo Product", "Demo.lic", request.LicenseKeyXML},
                     {read.FirstName, read.LastName, read.Company, read.SerialNumber, read.Product, read.EndLicenseFileName, read.LicenseKeyXML})
        Assert.Equal(expected, read.LicenseID)
        ' An empty hash leaves the request's Seal empty, while MakeSeal always returns a Base64
        ' hash, so the check fails.
        Assert.False(read.LicenseValid("", False))
    End Sub

    <Fact>
    Public Sub DecryptionNeedsTheStoredKeyPairAndTheSameHash()
        ' Without UseExistingKey this creates the container's key pair when it is missing, so
        ' SetKeyFromStore below can open it.
        Dim cspParams As New CspParameters(1, Nothing, "Tests.Decryption")
        cspParams.KeyNumber = KeyNumber.Exchange
        cspParams.Flags = CspProviderFlags.UseMachineKeyStore
        Dim publicKey As String = New RSACryptoServiceProvider(cspParams).ToXmlString(False)
        Dim file As String = Path.GetTempFileName()
        Dim reader As LicenseGenerator = Generator(file)
        ' SetKeyFromStore sets UseExistingKey, so a missing container throws.
        Assert.ThrowsAny(Of CryptographicException)(Sub() reader.SetKeyFromStore("Tests.NoSuchContainer"))
        reader.SetKeyFromStore("Tests.Decryption")

        ' Cyrillic text checks the UTF-8 round trip.
        ImportTests.WriteLicenseFile(file, "<License>Привет</License>", publicKey, "hash")
        Assert.Equal("<License>Привет</License>", reader.GetLicenseFromFileDecrypted("hash", False))
        ' Another hash gives another AES key; the test expects decryption to fail on the final
        ' block.
        Assert.ThrowsAny(Of CryptographicException)(Function() reader.GetLicenseFromFileDecrypted("other hash", False))
    End Sub

End Class
