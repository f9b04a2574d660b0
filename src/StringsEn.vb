''' <summary>
''' Holds English text for the license request and import form as public shared string fields, with
''' names that match those in Strings, and each can be read without an instance. OfdFilter and
''' SfdFilter follow the file dialog filter form of a description, a pipe, then a pattern, so the
''' dialogs offer only .lic or .req files. ProcessManualNewReg_2 and _3 end with a dash and a space
''' so that a file path can be appended, and _1 begins with a space so that it can follow preceding
''' text. The fields are not ReadOnly, so a runtime assignment replaces the text for all readers.
''' </summary>
Public Class StringsEn

#Region " Main "

#Region " Form"
    Public Shared btnImport As String = "License import"
    Public Shared btnOk As String = "Send"
    Public Shared lblCompany As String = "Company:"
    Public Shared lblFirstName As String = "First name:"
    Public Shared lblImport As String = "Press the button Import license, find the license file sent to you (file format: CompanyName@_ FirstName_LastName.lic) in form Import License and press a key to open»"
    Public Shared lblLastName As String = "Last name:"
    Public Shared OfdFilter As String = "License Files|*.lic"
    Public Shared OfdTitle As String = "Import License"
    Public Shared SfdFilter As String = "Request License Files|*.req"
    Public Shared SfdTitle As String = "Save license request"
    Public Shared TTbtnImport As String = "License import to register application"
    Public Shared TTbtnOk As String = "Create license request as email and to save it as a file."
    Public Shared TTlblCompany As String = "Enter your company name"
    Public Shared TTlblFirstName As String = "Enter your First name"
    Public Shared TTlblImport As String = "Enter or drag and drop license file"
    Public Shared TTlblLastName As String = "Enter your Last name"

    Public Shared ProcessManualNewReg_1 As String = " license request"
    Public Shared ProcessManualNewReg_2 As String = " OneClickHelp: the created file is attached to the letter. Send email to the specified address (don’t change a theme of the letter). If for any reasons the file was not attached, attach it manually. The file is - "
    Public Shared ProcessManualNewReg_3 As String = " It was not possible to create email. Create it. Email = license.desk@vendor.example Attach file. The file is - "
    Public Shared TTCreateContainer As String = "Create RSA the container by name"
    Public Shared btnSave As String = "Save"
    Public Shared TTbtnSave As String = "Save license request as file, for the subsequent sending on email and open a file folder"

    Public Shared btnSave_Click_1 As String = "File saved! There is additional information in section License reception."
    Public Shared lblInfo As String = "To receive license, enter your registration data (F1 for Help)"
    Public Shared grpImportLicense As String = "If you have received the license (F1 for Help)"

#End Region
#End Region
End Class
