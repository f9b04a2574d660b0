''' <summary>
''' Writes license requests, and reads, checks and installs the license file that comes back.
''' A license file is UTF-16 text of two Base64 lines: a session secret encrypted with the public key
''' of the request, then an AES IV and the license text (UTF-8) encrypted with the SHA-256 of that
''' secret and the product's password hash.
''' </summary>
Public Class LicenseGenerator
    Private ReadOnly licenseFile As String
    Private ReadOnly keyFilePath As String
    Private keyPair As RSACryptoServiceProvider
    Private seal As String

    Public Property FirstName() As String = ""
    Public Property LastName() As String = ""
    Public Property Company() As String = ""
    Public Property SerialNumber() As String = ""
    Public Property Product() As String = ""
    ''' <summary>
    ''' The license id that this generator writes, and that a parsed license must be sealed for.
    ''' </summary>
    Public Property LicenseID() As Guid
    ''' <summary>
    ''' The name under which the license is installed.
    ''' </summary>
    Public Property EndLicenseFileName() As String = ""
    ''' <summary>
    ''' The public key of the request, as RSAKeyValue XML.
    ''' </summary>
    Public Property LicenseKeyXML() As String = ""

    ''' <summary>
    ''' licenseFile is the request or license file; the license is installed beside keyFilePath.
    ''' regKeyPath and hive name the product's registry key, which this generator does not use.
    ''' </summary>
    Public Sub New(ByVal licenseFile As String, ByVal keyFilePath As String, ByVal regKeyPath As String, ByVal hive As enmRegHive)
        Me.licenseFile = licenseFile
        Me.keyFilePath = keyFilePath
    End Sub

    ''' <summary>
    ''' Sets SerialNumber to the serial number of this machine for these arguments.
    ''' </summary>
    Public Sub GenerateSerial(ByVal expires As DateTime, ByVal count As Integer)
        SerialNumber = MachineSerial(expires, count)
    End Sub

    Private Shared Function MachineSerial(ByVal expires As DateTime, ByVal count As Integer) As String
        Dim machine As String = String.Join("|", Environment.MachineName, Environment.OSVersion, expires.ToString("o"), count)
        Dim digits As String = BitConverter.ToString(SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(machine)), 0, 10).Replace("-", "")
        Return String.Join("-", Enumerable.Range(0, 5).Select(Function(i) digits.Substring(i * 4, 4)))
    End Function

    ''' <summary>
    ''' Writes the request text, or with a password hash the license text sealed with it, to the
    ''' license file (UTF-16) and returns it.
    ''' </summary>
    Public Function GenerateLicenseFile(ByVal hash As String) As String
        Dim text As String = (<License>
                                  <FirstName><%= FirstName %></FirstName>
                                  <LastName><%= LastName %></LastName>
                                  <Company><%= Company %></Company>
                                  <SerialNumber><%= SerialNumber %></SerialNumber>
                                  <Product><%= Product %></Product>
                                  <LicenseID><%= LicenseID %></LicenseID>
                                  <EndLicenseFileName><%= EndLicenseFileName %></EndLicenseFileName>
                                  <LicenseKeyXML><%= LicenseKeyXML %></LicenseKeyXML>
                                  <Seal><%= If(hash = "", "", MakeSeal(hash)) %></Seal>
                              </License>).ToString()
        Directory.CreateDirectory(Path.GetDirectoryName(licenseFile))
        File.WriteAllText(licenseFile, text, Encoding.Unicode)
        Return text
    End Function

    ''' <summary>
    ''' Opens the key pair of the named container in the machine store, as the request made it.
    ''' </summary>
    Public Sub SetKeyFromStore(ByVal container As String)
        Dim cspParams As New CspParameters(1, Nothing, container)
        cspParams.KeyNumber = KeyNumber.Exchange
        cspParams.Flags = CspProviderFlags.UseMachineKeyStore Or CspProviderFlags.UseExistingKey
        keyPair = New RSACryptoServiceProvider(cspParams)
    End Sub

    ''' <summary>
    ''' The Base64 SHA-256 hash of the text.
    ''' </summary>
    Public Function HashData(ByVal text As String) As String
        Return Convert.ToBase64String(SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(text)))
    End Function

    ''' <summary>
    ''' Reads the license file and decrypts it with the key pair from SetKeyFromStore and the
    ''' password hash; useOAEP chooses the RSA padding. Throws when the file is not a license
    ''' encrypted for that key.
    ''' </summary>
    Public Function GetLicenseFromFileDecrypted(ByVal hash As String, ByVal useOAEP As Boolean) As String
        Dim lines() As String = File.ReadAllText(licenseFile, Encoding.Unicode).Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Dim secret() As Byte = keyPair.Decrypt(Convert.FromBase64String(lines(0)), useOAEP)
        Dim data() As Byte = Convert.FromBase64String(lines(1))
        Using cipher As Aes = Aes.Create()
            cipher.Key = SHA256.Create().ComputeHash(secret.Concat(Encoding.UTF8.GetBytes(hash)).ToArray())
            cipher.IV = data.Take(16).ToArray()
            Return Encoding.UTF8.GetString(cipher.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
        End Using
    End Function

    ''' <summary>
    ''' Fills the properties from the license text. LicenseID stays the one expected: LicenseValid
    ''' checks that the seal was made for it with the password hash.
    ''' </summary>
    Public Sub ParseLicense(ByVal text As String, ByVal hash As String)
        Dim license As XElement = XElement.Parse(text)
        FirstName = license.<FirstName>.Value
        LastName = license.<LastName>.Value
        Company = license.<Company>.Value
        SerialNumber = license.<SerialNumber>.Value
        Product = license.<Product>.Value
        EndLicenseFileName = license.<EndLicenseFileName>.Value
        LicenseKeyXML = license.<LicenseKeyXML>.Value
        seal = license.<Seal>.Value
    End Sub

    ''' <summary>
    ''' True when the parsed license is sealed for its fields, LicenseID and the password hash;
    ''' with checkSerial, it must also carry this machine's serial number.
    ''' </summary>
    Public Function LicenseValid(ByVal hash As String, ByVal checkSerial As Boolean) As Boolean
        Return seal = MakeSeal(hash) AndAlso (Not checkSerial OrElse SerialNumber = MachineSerial(DateTime.MaxValue, 0))
    End Function

    Private Function MakeSeal(ByVal hash As String) As String
        Return HashData(String.Join(vbLf, FirstName, LastName, Company, SerialNumber, Product, LicenseID, EndLicenseFileName, LicenseKeyXML, hash))
    End Function

    ''' <summary>
    ''' Installs the license file for the product: a copy under EndLicenseFileName beside the key file.
    ''' </summary>
    Public Sub GetLicenseFromFile()
        File.Copy(licenseFile, Path.Combine(Path.GetDirectoryName(keyFilePath), EndLicenseFileName), True)
    End Sub

End Class
