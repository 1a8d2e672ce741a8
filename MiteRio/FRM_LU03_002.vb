''' <summary>
''' 見積明細表 出力設定。出力する列と並び (3 キーまで、出力する列から) を選び、FK12 (gusrFK12_ColSelect,
''' gintFK12_SortCol, gstrFK12_SortType) に入れる。前回の選択 (初回は全列、見積No 順) で開く。OK(F5)、ｷｬﾝｾﾙ(Esc)。
''' </summary>
Public Class FRM_LU03_002
    Inherits Form

    ' 出力できる列 (見積明細表の項目名, SELECT に書く列)
    Private Shared ReadOnly C_EXPORT_COL As String(,) = {{"見積No", "H.MIT_NO"}, {"見積日", "H.DEN_YMD"}, {"得意先ｺｰﾄﾞ", "H.TOKSK_CD"}, {"得意先略名", "TK.TOKSK_RM"},
                                                        {"商品ｺｰﾄﾞ", "B.HIN_CD"}, {"品名", "B.HIN_NM1"}, {"数量", "B.SUR"}, {"単価", "B.TANKA"}, {"金額", "B.KIN"}}

    ''' <summary>
    ''' One checkbox per row of C_EXPORT_COL; its upper bound sizes the array.
    ''' </summary>
    Friend ReadOnly chkCol(C_EXPORT_COL.GetUpperBound(0)) As Ctl_ColorCheck
    ''' <summary>
    ''' Three sort keys, each with a column combo and an ascending/descending combo at the same
    ''' index.
    ''' </summary>
    Friend ReadOnly cboSortCol(2) As Ctl_GcColorCombo
    Friend ReadOnly cboSortType(2) As Ctl_GcColorCombo
    Private WithEvents btnOk As New Button With {.Text = "OK(F5)", .Location = New Point(160, 250), .Size = New Size(85, 26)}
    Private WithEvents btnCancel As New Button With {.Text = "ｷｬﾝｾﾙ(Esc)", .Location = New Point(253, 250), .Size = New Size(85, 26)}

    Public Sub New()
        Me.Name = "FRM_LU03_002"
        Me.Text = "見積明細表　出力設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.ClientSize = New Size(346, 284)
        Me.Controls.AddRange(New Control() {New Label With {.Text = "出力する列", .Location = New Point(8, 8), .AutoSize = True},
                                            New Label With {.Text = "並び", .Location = New Point(150, 8), .AutoSize = True}, btnOk, btnCancel})
        For i As Integer = 0 To chkCol.Length - 1
            chkCol(i) = New Ctl_ColorCheck With {.Text = C_EXPORT_COL(i, 0), .Location = New Point(16, 28 + i * 24), .AutoSize = True,
                                                 .Checked = gusrFK12_ColSelect.Length = 0 OrElse gusrFK12_ColSelect.Any(Function(c) c.SqlColNm = C_EXPORT_COL(i, 1))}
            Me.Controls.Add(chkCol(i))
        Next
        For k As Integer = 0 To 2
            cboSortCol(k) = New Ctl_GcColorCombo With {.Location = New Point(150, 28 + k * 28), .Size = New Size(110, 22), .DropDownStyle = ComboBoxStyle.DropDownList}
            cboSortType(k) = New Ctl_GcColorCombo With {.Location = New Point(266, 28 + k * 28), .Size = New Size(70, 22), .DropDownStyle = ComboBoxStyle.DropDownList}
            ' The blank first item means no sort key. Every other item carries the column's SQL
            ' text as its Tag.
            cboSortCol(k).AddList("", "")
            For i As Integer = 0 To chkCol.Length - 1
                cboSortCol(k).AddList(C_EXPORT_COL(i, 0), C_EXPORT_COL(i, 1))
            Next
            cboSortType(k).AddList("昇順", "ASC")
            cboSortType(k).AddList("降順", "DESC")
            ' With no previous selection, key 1 defaults to the first column (見積No) and the other
            ' keys to blank. Otherwise the stored value for the key is used.
            Dim strCol As String = If(gusrFK12_ColSelect.Length = 0, If(k = 0, C_EXPORT_COL(0, 1), ""), gintFK12_SortCol(k))
            cboSortCol(k).SelectedIndex = 0
            For i As Integer = 0 To chkCol.Length - 1
                ' The SQL text is matched to an item at i + 1 because index 0 is the blank item.
                ' An unmatched value leaves the key blank.
                If C_EXPORT_COL(i, 1) = strCol Then cboSortCol(k).SelectedIndex = i + 1
            Next
            ' A stored "DESC" selects descending; anything else, including blank, selects
            ' ascending.
            cboSortType(k).SelectedIndex = If(gstrFK12_SortType(k) = "DESC", 1, 0)
            Me.Controls.AddRange(New Control() {cboSortCol(k), cboSortType(k)})
        Next
    End Sub

    Private Sub FRM_LU03_002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are ignored while a dropdown is open, so Esc closes the dropdown rather than the
        ' form.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) OrElse Not Me.Enabled Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                btnCancel_Click(Nothing, Nothing)
            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    ' 選んだ列と並びを FK12 に入れて閉じる。並びの列は出力する列から重ねずに (GetExportData の SELECT DISTINCT と ORDER BY)
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim lstCol As New List(Of String)
        For i As Integer = 0 To chkCol.Length - 1
            If chkCol(i).Checked Then lstCol.Add(C_EXPORT_COL(i, 1))
        Next
        Dim strSort As String() = cboSortCol.Select(Function(c) CStr(c.SelectedItem.Tag)).ToArray()
        Dim strMsg As String = ""
        If lstCol.Count = 0 Then
            strMsg = "出力する列を選んでください。"
        ElseIf strSort.Any(Function(s) s <> "" AndAlso (Not lstCol.Contains(s) OrElse strSort.Count(Function(t) t = s) > 1)) Then
            strMsg = "並びは出力する列から、重ならないように選んでください。"
        End If
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "見積明細表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The shared settings are overwritten only after validation, so cancelling keeps the
        ' previous choice for the next time the dialog opens.
        gusrFK12_ColSelect = lstCol.Select(Function(s) New gtypFK12_ColSelect With {.SqlColNm = s}).ToArray()
        gintFK12_SortCol = strSort
        ' A blank key gets a blank sort type, whatever its type combo shows.
        gstrFK12_SortType = Enumerable.Range(0, 3).Select(Function(k) If(strSort(k) = "", "", CStr(cboSortType(k).SelectedItem.Tag))).ToArray()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' DialogResult is not set to OK here, so the caller treats this as a cancel and exports
        ' nothing.
        Me.Close()
    End Sub

End Class
