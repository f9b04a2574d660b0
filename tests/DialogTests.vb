Imports PelnoNix.RegLicense

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DialogTests

    <Fact>
    Public Sub OpensInTheLanguageGivenWithTheImportGroupInside()
        Using dialog As New Dialog
            Assert.Equal("License Request for Demo Product", dialog.Form.Text)
            ' Each control's text must equal the shared StringsEn field with the same name as the
            ' control, read by reflection, so a renamed control or field fails here.
            For Each name As String In {"lblInfo", "grpImportLicense", "lblFirstName", "lblLastName", "lblCompany", "lblImport", "btnOk", "btnImport", "btnSave"}
                Assert.Equal(GetType(StringsEn).GetField(name).GetValue(Nothing), dialog.Find(name).Text)
            Next
            ' ToolTip is a non-public instance property of ReqLicense, so it is read by
            ' reflection.
            Dim tips As ToolTip = GetType(ReqLicense).GetProperty("ToolTip", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog.Form)
            Assert.Equal(StringsEn.TTbtnOk, tips.GetToolTip(dialog.Find("btnOk")))
            Dim import As Control = dialog.Find("btnImport")
            ' The import button's bounds, converted from screen to form client coordinates, must
            ' lie within the client area, so the button is not clipped.
            Assert.True(dialog.Form.ClientRectangle.Contains(dialog.Form.RectangleToClient(import.RectangleToScreen(import.ClientRectangle))))
            Dim width As Integer = dialog.Form.Width
            ' The width must stay unchanged after trying to widen the form by 50.
            dialog.Form.Width += 50
            Assert.Equal(width, dialog.Form.Width)
        End Using
    End Sub

End Class
