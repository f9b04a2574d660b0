''' <summary>
''' The LicenseProvider named on the license forms. No form asks it for a license, and it grants
''' none: a license comes only from an import that LicenseGenerator validates.
''' </summary>
Public Class RegistryLicenseProvider
    Inherits LicenseProvider

    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
        Return Nothing
    End Function

End Class
