''' <summary>
''' Form whose cancel button closes it, returning Cancel to a ShowDialog caller.
''' </summary>
Public Class FRM_DR53_003

    Private Sub FRM_DR53_003_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Set before closing so the caller reads Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
