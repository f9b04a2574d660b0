Imports PelnoNix.BaseRegLicense
Imports PelnoNix.RegLicense

''' <summary>
''' The host application's part: a demo product that asks for its license.
''' </summary>
Public Class DemoProduct
    Implements ILicensedObject

    Public ReadOnly Property Product As String = "Demo Product" Implements ILicensedObject.Product
    Public ReadOnly Property ID As Guid = New Guid("3f2b6c1e-8d4a-4e59-9a0b-5c7d2e1f4a68") Implements ILicensedObject.ID
    Public ReadOnly Property Password As String = "demo password" Implements ILicensedObject.Password
    Public ReadOnly Property KeyFilePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Demo.key") Implements ILicensedObject.KeyFilePath
    Public ReadOnly Property RegKeyPath As String = "Software\Demo Product" Implements ILicensedObject.RegKeyPath
    Public ReadOnly Property LicenseFilePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Demo.lic") Implements ILicensedObject.LicenseFilePath
End Class

Module Program
    ''' <summary>
    ''' Shows the license request dialog in English, or in Russian with the argument ru.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim dialog As New ReqLicense(True, New DemoProduct)
        dialog.Strings = If(args.Contains("ru"), CObj(New PelnoNix.RegLicense.Strings), New StringsEn)
        dialog.ShowDialog()
        Console.WriteLine("Valid key imported: " & dialog.ValidKeyInfo())
    End Sub
End Module
