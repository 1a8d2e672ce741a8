''' <summary>
''' マスタインポート (F01): 得意先マスタを取込む。ファイルの列は得意先コードと、一覧でチェックした項目の順。
''' F5 で取込み、登録・更新件数かエラー (行と項目) を表示する。
''' </summary>
Public Class FRM_F01_001
    Inherits FRM_COM01_001

    Friend txtFilePath As New TextBox With {.Location = New Point(120, 10), .Size = New Size(560, 22)}
    Friend chkIdLine As New CheckBox With {.Text = "１行目は項目名 (読み飛ばす)", .Location = New Point(120, 40), .AutoSize = True}
    Friend lvwItem As New ListView With {.Location = New Point(120, 70), .Size = New Size(560, 330), .View = View.Details, .CheckBoxes = True,
                                         .ShowItemToolTips = True, .FullRowSelect = True}
    Friend lblResult As New Label With {.Location = New Point(120, 410), .Size = New Size(560, 60)}

    Public Sub New()
        Me.Text = "マスタインポート"
        Me.lblFrmTitle.Text = "マスタインポート (得意先)"
        Me.btnF5.Text = "取込"
        Me.pnl1.Controls.Add(New Label With {.Text = "ファイル", .Location = New Point(12, 13), .AutoSize = True})
        Me.pnl1.Controls.Add(New Label With {.Text = "取込む項目" & vbCrLf & "(１列目は" & vbCrLf & "得意先コード)", .Location = New Point(12, 70), .AutoSize = True})
        lvwItem.Columns.Add("項目", 300)
        Me.pnl1.Controls.AddRange({txtFilePath, chkIdLine, lvwItem, lblResult})
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim strErrMsg As String = ""
        ' OrElse stops at the first failure, so the item list is not filled when reading the
        ' system settings fails. Both calls report through the same message variable.
        If FK01_ReadSysUnyo(strErrMsg) <> 0 OrElse SetListTokskItem(lvwItem, strErrMsg) <> 0 Then MessageBox.Show(strErrMsg, "マスタインポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ' 取込
    Protected Overrides Sub SubF5Syori()
        Dim strErrMsg As String = ""
        ' Column IDs are rebuilt on every run. Entry 0 stands for the leading customer-code
        ' column, then the Tag of each checked item follows in list order. For example, checking
        ' items tagged 5 and 9 gives {0, 5, 9}, one ID per file column.
        m_arrID.Clear()
        m_arrID.Add(0)
        For Each item As ListViewItem In lvwItem.CheckedItems
            m_arrID.Add(CInt(item.Tag))
        Next
        lblResult.Text = ""
        ' The progress dialog lists the import steps, one of which is blank. It is closed in
        ' Finally, so it goes away even if Import_Toksk throws.
        MDL_F01_Main.m_frmSyori = New FRM_COM09_001(Me, True, {"ファイルの読み込み", "マスタの読み込み", "", "データのチェック", "登録"})
        Dim intRtn As Integer
        Try
            ' The second argument is the number of leading lines to skip: 1 when the first line
            ' holds headings, otherwise 0.
            intRtn = Import_Toksk(txtFilePath.Text.Trim, If(chkIdLine.Checked, 1, 0), strErrMsg)
        Finally
            MDL_F01_Main.m_frmSyori.Close()
        End Try
        ' Zero means success, and the insert and update counters are shown. A nonzero result with
        ' no message shows nothing.
        If intRtn = 0 Then
            lblResult.Text = "取込みました。登録 " & m_insCnt & " 件、更新 " & m_updCnt & " 件"
        ElseIf strErrMsg <> "" Then
            MessageBox.Show(strErrMsg, "マスタインポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
