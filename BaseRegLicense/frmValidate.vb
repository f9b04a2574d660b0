''' <summary>
''' Base form of the license dialogs. It holds the licensed product and its license generator, and
''' it lets the form leave with DialogResult OK only when ValidKeyInfo is True.
''' </summary>
Public Class frmValidate
    Inherits Form

    Protected Friend WithEvents lblInstructions As Label

    Public ReadOnly Property LicensedObject() As ILicensedObject

    Public Overridable Property Generator() As LicenseGenerator

    Public Sub New()
        MyBase.New()
        lblInstructions = New Label With {.Name = "lblInstructions", .Dock = DockStyle.Fill}
        Me.Controls.Add(lblInstructions)
    End Sub

    Public Sub New(ByVal LicensedObject As ILicensedObject)
        Me.New()
        Me.LicensedObject = LicensedObject
    End Sub

    ''' <summary>
    ''' True when the generator holds a valid license for the product.
    ''' </summary>
    Public Overridable Function ValidKeyInfo() As Boolean
        Return Generator IsNot Nothing AndAlso Generator.LicenseValid(Generator.HashData(LicensedObject.Password), False)
    End Function

    'Test for a valid key before the form closes
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Me.DialogResult = DialogResult.OK AndAlso Not ValidKeyInfo() Then
            Me.DialogResult = DialogResult.Cancel
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
