Imports PelnoNix.BaseRegLicense
Imports System.ComponentModel
<System.Runtime.InteropServices.Guid("C75BC233-0FD2-47c5-A585-19CAB6B4B8A4")> _
<LicenseProvider(GetType(RegistryLicenseProvider))> _
Partial Public Class ReqLicense
    Inherits frmValidate

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Protected Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents grpInput As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Protected Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents grpImportLicense As System.Windows.Forms.GroupBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents lblImport As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.txtSerial = New System.Windows.Forms.TextBox
        Me.grpInput = New System.Windows.Forms.GroupBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.lblInfo = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lblLastName = New System.Windows.Forms.Label
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.grpImportLicense = New System.Windows.Forms.GroupBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.lblImport = New System.Windows.Forms.Label
        Me.grpInput.SuspendLayout()
        Me.grpImportLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstructions
        '
        Me.lblInstructions.Dock = System.Windows.Forms.DockStyle.None
        Me.lblInstructions.Location = New System.Drawing.Point(259, 55)
        Me.lblInstructions.Size = New System.Drawing.Size(327, 120)
        Me.lblInstructions.Visible = False
        '
        'txtSerial
        '
        Me.txtSerial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerial.Location = New System.Drawing.Point(307, 185)
        Me.txtSerial.Name = "txtSerial"
        Me.txtSerial.ReadOnly = True
        Me.txtSerial.Size = New System.Drawing.Size(242, 22)
        Me.txtSerial.TabIndex = 1
        Me.txtSerial.Visible = False
        '
        'grpInput
        '
        Me.grpInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInput.Controls.Add(Me.btnSave)
        Me.grpInput.Controls.Add(Me.lblInfo)
        Me.grpInput.Controls.Add(Me.btnOk)
        Me.grpInput.Controls.Add(Me.lblCompany)
        Me.grpInput.Controls.Add(Me.lblLastName)
        Me.grpInput.Controls.Add(Me.lblFirstName)
        Me.grpInput.Controls.Add(Me.txtCompany)
        Me.grpInput.Controls.Add(Me.txtLastName)
        Me.grpInput.Controls.Add(Me.txtFirstName)
        Me.grpInput.Location = New System.Drawing.Point(10, 9)
        Me.grpInput.Name = "grpInput"
        Me.grpInput.Size = New System.Drawing.Size(500, 185)
        Me.grpInput.TabIndex = 5
        Me.grpInput.TabStop = False
        Me.grpInput.Text = "GroupBox1"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(291, 148)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 26)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "btnSave"
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(5, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(523, 27)
        Me.lblInfo.TabIndex = 12
        Me.lblInfo.Text = "lblInfo"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(390, 148)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 26)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "btnOk"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(10, 111)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(115, 23)
        Me.lblCompany.TabIndex = 9
        Me.lblCompany.Text = "lblCompany"
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(10, 74)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(115, 23)
        Me.lblLastName.TabIndex = 10
        Me.lblLastName.Text = "lblLastName"
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(10, 37)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(86, 23)
        Me.lblFirstName.TabIndex = 8
        Me.lblFirstName.Text = "lblFirstName"
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.Location = New System.Drawing.Point(144, 111)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(339, 22)
        Me.txtCompany.TabIndex = 2
        '
        'txtLastName
        '
        Me.txtLastName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.Location = New System.Drawing.Point(144, 74)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(339, 22)
        Me.txtLastName.TabIndex = 1
        '
        'txtFirstName
        '
        Me.txtFirstName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFirstName.Location = New System.Drawing.Point(144, 37)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(339, 22)
        Me.txtFirstName.TabIndex = 0
        '
        'grpImportLicense
        '
        Me.grpImportLicense.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportLicense.Controls.Add(Me.btnImport)
        Me.grpImportLicense.Controls.Add(Me.lblImport)
        Me.grpImportLicense.Location = New System.Drawing.Point(10, 203)
        Me.grpImportLicense.Name = "grpImportLicense"
        Me.grpImportLicense.Size = New System.Drawing.Size(500, 102)
        Me.grpImportLicense.TabIndex = 6
        Me.grpImportLicense.TabStop = False
        Me.grpImportLicense.Text = "grpImportLicense"
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(345, 65)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(134, 26)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "btnImport"
        '
        'lblImport
        '
        Me.lblImport.Location = New System.Drawing.Point(10, 18)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.Size = New System.Drawing.Size(374, 74)
        Me.lblImport.TabIndex = 4
        Me.lblImport.Text = "lblImport"
        '
        'ReqLicense
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(520, 315)
        Me.Controls.Add(Me.grpImportLicense)
        Me.Controls.Add(Me.grpInput)
        Me.Controls.Add(Me.txtSerial)
        Me.MaximizeBox = False
        Me.Name = "ReqLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Request"
        Me.TopMost = True
        Me.Controls.SetChildIndex(Me.lblInstructions, 0)
        Me.Controls.SetChildIndex(Me.txtSerial, 0)
        Me.Controls.SetChildIndex(Me.grpInput, 0)
        Me.Controls.SetChildIndex(Me.grpImportLicense, 0)
        Me.grpInput.ResumeLayout(False)
        Me.grpInput.PerformLayout()
        Me.grpImportLicense.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
