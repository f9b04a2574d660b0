Imports PelnoNix.RegLicense

''' <summary>
''' Opens the dialog as the example does, and closes the message boxes that it shows.
''' </summary>
Public Class Dialog
    Implements IDisposable

    Public ReadOnly Product As New Example.DemoProduct
    Public ReadOnly Form As New ReqLicense(True, Product)
    ''' <summary>
    ''' The texts of the message boxes closed so far.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents closer As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub New()
        Form.Strings = New StringsEn
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Function Find(ByVal name As String) As Control
        Return Form.Controls.Find(name, True)(0)
    End Function

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
            Messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
            box.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        Form.Dispose()
    End Sub
End Class
