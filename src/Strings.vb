''' <summary>
''' Holds Russian-language text for a license request and license import form as public shared
''' string fields, read through the class name without creating an instance. Fields prefixed TT hold
''' hint text paired with the same name minus the prefix, such as TTbtnOk with btnOk. OfdFilter and
''' SfdFilter use the file dialog filter form of a description, a pipe, then a pattern, limiting
''' choices to .lic and .req files. ProcessManualNewReg_2 and _3 end in a dash and a space so that a
''' file path can follow, while _1 starts with a space so that it can follow other text. None of the
''' fields are ReadOnly, so assigning one changes the text for every reader.
''' </summary>
Public Class Strings
#Region " Main "

#Region " Form"
    Public Shared btnImport As String = "Ввод лицензии"
    Public Shared btnOk As String = "Послать"
    Public Shared lblCompany As String = "Фирма:"
    Public Shared lblFirstName As String = "Ваше имя:"
    Public Shared lblImport As String = "Нажмите кнопку Ввод лицензии, найдите присланую вам лицензию (формат файла: ИмяКомпании@_Имя_Фамилия.lic) в форме Import License и нажмите клавишу Открыть"
    Public Shared lblLastName As String = "Ваша фамилия:"
    Public Shared OfdFilter As String = "License Files|*.lic"
    Public Shared OfdTitle As String = "Import License"
    Public Shared SfdFilter As String = "Request License Files|*.req"
    Public Shared SfdTitle As String = "Сохранить запрос лицензии"
    Public Shared TTbtnImport As String = "Импорт лицензии для регистрации продукта"
    Public Shared TTbtnOk As String = "Создать запрос на лицензию в виде email и сохранить его в виде файла."
    Public Shared TTlblCompany As String = "Введите имя компании"
    Public Shared TTlblFirstName As String = "Введите ваше имя"
    Public Shared TTlblImport As String = "Введите или перетащите файл лицензии"
    Public Shared TTlblLastName As String = "Введите вашу фамилию"

    Public Shared ProcessManualNewReg_1 As String = " запрос лицензии"
    Public Shared ProcessManualNewReg_2 As String = " OneClickHelp: к письму присоединен созданный файл. Отправьте email по указанному адресу (просьба ничего не менять в теме письма). Если по каким-то причинам файл не был присоединен, присоедените его вручную. Файл находится  - "
    Public Shared ProcessManualNewReg_3 As String = " Не удалось создать email. Создайте его сами. email = license.desk@vendor.example Присоедините файлл. Файл находится  - "
    Public Shared TTCreateContainer As String = "Создаем RSA контейнер по имени"

    Public Shared btnSave As String = "Сохранить"
    Public Shared TTbtnSave As String = "Сохранить запрос на лицензию, для последующей отправки по email и открыть папку с файлом."
    Public Shared btnSave_Click_1 As String = "Файл сохранен! Дальнейшая информация находится в Справке, в разделе Получение лицензии."
    Public Shared lblInfo As String = "Если вам нужна лицензия, введите ваши учетные данные (F1 для справки)"
    Public Shared grpImportLicense As String = "Если вы получили лицензию (F1 для справки)"
    Public Shared TTReqLicense_Load As String = "Ввести параметры для лицензии или импортировать лицензию"




#End Region
#End Region

End Class
