''' <summary>
''' A licensed product. The host application implements it and hands it to the license forms.
''' </summary>
Public Interface ILicensedObject
    ReadOnly Property Product() As String
    ''' <summary>
    ''' The license id. Its ToString is part of the name of the product's key container.
    ''' </summary>
    ReadOnly Property ID() As Guid
    ''' <summary>
    ''' The product's password. Licenses are sealed with its hash.
    ''' </summary>
    ReadOnly Property Password() As String
    ReadOnly Property KeyFilePath() As String
    ReadOnly Property RegKeyPath() As String
    ReadOnly Property LicenseFilePath() As String
End Interface

''' <summary>
''' Registry hive of a product's license key.
''' </summary>
Public Enum enmRegHive
    HKEY_LOCAL_MACHINE
End Enum
