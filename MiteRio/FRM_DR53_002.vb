' Dialog that shows the shared g_sMemo text in a label when loaded and closes with a Cancel result
' when its button is clicked.
Option Explicit On

Public Class FRM_DR53_002

#Region "FRM_DR53_002_Load"
    Private Sub FRM_DR53_002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblMemo.Text = g_sMemo
    End Sub
#End Region

#Region "btnCancel_Click"
    ''' <summary>
    ''' 閉じるボタンEnter処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Set before Close so a caller of ShowDialog receives Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

End Class
