<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DialogTests

    <Fact>
    Public Sub OpensForTheProduct()
        Using dialog As New Dialog
            Assert.Equal("License Request for Demo Product", dialog.Form.Text)
        End Using
    End Sub

End Class
