Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 見積明細表: 条件 (既定の条件か保存した条件を読む) で見積明細 (または見積合計) を一覧し (F5)、
''' 条件を名前を付けて保存し (F6)、読み (F7)、明細をファイルに出力する (F10)。
''' </summary>
Public Class FRM_LU03_001
    Inherits FRM_COM01_001

    Private Const C_TITLE As String = "見積明細表"
    ''' <summary>
    ''' Built-in condition names. F7 loads them through SetDefaultJoken, and F6 refuses to save
    ''' under them.
    ''' </summary>
    Private Shared ReadOnly C_DEFAULT As String() = {"得意先別見積明細表", "商品別見積明細表", "担当者別見積明細表", "見積明細表(２行形式)", "見積合計表"}

    ''' <summary>
    ''' Free-text combo: a typed name is used as the save name for F6 and the load name for F7.
    ''' </summary>
    Friend cboJoken As New ComboBox With {.Location = New Point(96, 8), .Width = 250}
    Friend txtDenYmdFr As New Ctl_GcColorDate With {.Location = New Point(96, 36), .Size = New Size(110, 22)}
    Friend txtDenYmdTo As New Ctl_GcColorDate With {.Location = New Point(232, 36), .Size = New Size(110, 22)}
    Friend txtTokskCdFr As New TextBox With {.Location = New Point(460, 36), .Width = 100}
    Friend txtTokskCdTo As New TextBox With {.Location = New Point(586, 36), .Width = 100}
    Friend cboKey1 As New Ctl_GcColorCombo With {.Location = New Point(96, 64), .Size = New Size(120, 22)}
    Friend cboKey2 As New Ctl_GcColorCombo With {.Location = New Point(226, 64), .Size = New Size(120, 22)}
    Friend cboKey3 As New Ctl_GcColorCombo With {.Location = New Point(356, 64), .Size = New Size(120, 22)}
    Friend chkKari As New Ctl_ColorCheck With {.Text = "仮見積", .Location = New Point(96, 94), .AutoSize = True}
    Friend chkMitumori As New Ctl_ColorCheck With {.Text = "見積", .Location = New Point(170, 94), .AutoSize = True}
    Friend chkSittyu As New Ctl_ColorCheck With {.Text = "失注", .Location = New Point(230, 94), .AutoSize = True}
    Friend chkSyukkoji As New Ctl_ColorCheck With {.Text = "出庫時", .Location = New Point(380, 94), .AutoSize = True}
    Friend chkNyukoji As New Ctl_ColorCheck With {.Text = "入庫時", .Location = New Point(450, 94), .AutoSize = True}
    Friend chkMukou As New Ctl_ColorCheck With {.Text = "無効", .Location = New Point(520, 94), .AutoSize = True}
    Friend chkZeiKomi As New Ctl_ColorCheck With {.Text = "税込金額", .Location = New Point(620, 94), .AutoSize = True}
    Friend chkGokei As New Ctl_ColorCheck With {.Text = "合計表", .Location = New Point(720, 94), .AutoSize = True}
    Friend spdList As New FpSpread With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' The sheet starts empty; F5 rebuilds its columns for either the detail or the total layout.
    ''' </summary>
    Friend spdList_Sheet1 As New SheetView With {.RowCount = 0, .ColumnCount = 0}
    ''' <summary>
    ''' Path of the last CSV written by F10.
    ''' </summary>
    Friend m_strExportFile As String = ""

    Public Sub New()
        lblFrmTitle.Text = C_TITLE
        Text = C_TITLE
        Name = "FRM_LU03_001"
        ClientSize = New Size(1000, 620)
        Dim pnl As New Panel With {.Dock = DockStyle.Top, .Height = 122}
        Dim title = Function(t As String, x As Integer, y As Integer) New Label With {.Text = t, .Location = New Point(x, y), .Size = New Size(80, 22),
                                                                                       .TextAlign = ContentAlignment.MiddleCenter, .BackColor = Color.FromArgb(153, 221, 187)}
        pnl.Controls.AddRange(New Control() {title("条件名", 12, 8), cboJoken, title("見積日", 12, 36), txtDenYmdFr, New Label With {.Text = "～", .Location = New Point(210, 40), .AutoSize = True},
                              txtDenYmdTo, title("得意先", 370, 36), txtTokskCdFr, New Label With {.Text = "～", .Location = New Point(564, 40), .AutoSize = True}, txtTokskCdTo,
                              title("並び", 12, 64), cboKey1, cboKey2, cboKey3, title("状況", 12, 92), chkKari, chkMitumori, chkSittyu,
                              title("保証請求", 290, 92), chkSyukkoji, chkNyukoji, chkMukou, chkZeiKomi, chkGokei})
        spdList.Sheets.AddRange(New SheetView() {spdList_Sheet1})
        pnl1.Controls.Add(spdList)
        pnl1.Controls.Add(pnl)
        btnF5.Text = "表示"
        btnF6.Text = "条件保存"
        btnF7.Text = "条件読込"
        btnF10.Text = "出力"

        ' The sort combos are filled before ShowJoken, because ShowJoken selects their items by
        ' Tag. Then the first built-in condition is loaded and shown; any message from that load
        ' is not displayed.
        MDL_LU03_001.SetSortCombo(cboKey1, cboKey2, cboKey3)
        FillJokenList()
        Dim strMsg As String = ""
        cboJoken.Text = C_DEFAULT(0)
        MDL_LU03_001.SetDefaultJoken(C_DEFAULT(0), strMsg)
        ShowJoken()
    End Sub

    ' 条件名の一覧 (既定の条件と保存した条件)
    Private Sub FillJokenList()
        ' The built-in names come first. Saved names are read from C15_UNYO for this company,
        ' program LU03 and an empty staff code, in key order. Names already in the list are
        ' skipped.
        Dim ds As New DataSet
        cboJoken.Items.Clear()
        cboJoken.Items.AddRange(C_DEFAULT)
        ' A negative result from ExecuteAdapter leaves only the built-in names in the list.
        If gcnnMain.ExecuteAdapter("SELECT UNYO_VAL FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'LU03' AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%\_JokenNm' ORDER BY UNYO_KEY", ds, "", gstrKaiCd) >= 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                If Not cboJoken.Items.Contains(dr("UNYO_VAL")) Then cboJoken.Items.Add(dr("UNYO_VAL"))
            Next
        End If
    End Sub

    ' MDL_LU03_001.m_Joken を画面に
    Private Sub ShowJoken()
        With MDL_LU03_001.m_Joken
            ' Dates are kept in the condition as yyyyMMdd text. Text that does not parse leaves
            ' the date box empty.
            txtDenYmdFr.Value = ToDate(.DenYmdFr)
            txtDenYmdTo.Value = ToDate(.DenYmdTo)
            txtTokskCdFr.Text = .TokskCdFr
            txtTokskCdTo.Text = .TokskCdTo
            ' For each sort combo, the item whose Tag equals the saved key is selected. If no Tag
            ' matches, the combo keeps its previous selection.
            For Each pair In {Tuple.Create(cboKey1, .Key(1)), Tuple.Create(cboKey2, .Key(2)), Tuple.Create(cboKey3, .Key(3))}
                For j As Integer = 0 To pair.Item1.Items.Count - 1
                    If CStr(pair.Item1.Items(j).Tag) = pair.Item2 Then pair.Item1.SelectedIndex = j
                Next
            Next
            chkKari.Checked = .MitStateKari
            chkMitumori.Checked = .MitStateMitumori
            chkSittyu.Checked = .MitStateSittyu
            chkSyukkoji.Checked = .SyukkojiChk
            chkNyukoji.Checked = .NyukojiChk
            chkMukou.Checked = .MukouCk
            chkZeiKomi.Checked = .ZeiKomi
            chkGokei.Checked = .SyukeiGokei
        End With
    End Sub

    ' 画面を MDL_LU03_001.m_Joken に (表示項目・行数などは読んだ条件のまま)
    Private Sub ReadJoken()
        ' Reverse of ShowJoken. Empty date boxes and unselected sort combos are stored as empty
        ' strings.
        With MDL_LU03_001.m_Joken
            .JokenNm = cboJoken.Text.Trim
            .DenYmdFr = If(txtDenYmdFr.Value.HasValue, txtDenYmdFr.Value.Value.ToString("yyyyMMdd"), "")
            .DenYmdTo = If(txtDenYmdTo.Value.HasValue, txtDenYmdTo.Value.Value.ToString("yyyyMMdd"), "")
            .TokskCdFr = txtTokskCdFr.Text.Trim
            .TokskCdTo = txtTokskCdTo.Text.Trim
            .Key(1) = If(cboKey1.SelectedItem Is Nothing, "", CStr(cboKey1.SelectedItem.Tag))
            .Key(2) = If(cboKey2.SelectedItem Is Nothing, "", CStr(cboKey2.SelectedItem.Tag))
            .Key(3) = If(cboKey3.SelectedItem Is Nothing, "", CStr(cboKey3.SelectedItem.Tag))
            .MitStateKari = chkKari.Checked
            .MitStateMitumori = chkMitumori.Checked
            .MitStateSittyu = chkSittyu.Checked
            .SyukkojiChk = chkSyukkoji.Checked
            .NyukojiChk = chkNyukoji.Checked
            .MukouCk = chkMukou.Checked
            .ZeiKomi = chkZeiKomi.Checked
            .SyukeiGokei = chkGokei.Checked
        End With
    End Sub

    ''' <summary>
    ''' Returns a Date only for an exact 8-digit yyyyMMdd text; an empty string or any other text
    ''' gives Nothing.
    ''' </summary>
    Private Shared Function ToDate(ByVal PI_Ymd As String) As Date?
        Dim dt As Date
        If Date.TryParseExact(PI_Ymd, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dt) Then Return dt
        Return Nothing
    End Function

    ''' <summary>表示: 条件の見積明細 (合計表なら見積合計) を一覧する</summary>
    Protected Overrides Sub SubF5Syori()
        Dim strMsg As String = ""
        Dim ds As New DataSet
        Try
            Cursor = Cursors.WaitCursor
            ' The columns are cleared as well as the rows, because the detail and total layouts
            ' have different column counts.
            spdList_Sheet1.RowCount = 0
            spdList_Sheet1.ColumnCount = 0      ' 前回の列 (見出し・書式) を残さない
            ReadJoken()
            ' The progress window is used only for the total table. The Finally closes it on every
            ' path, including the early Exit Sub.
            If MDL_LU03_001.m_Joken.SyukeiGokei Then
                MDL_LU03_001.m_frmSyori = New FRM_COM09_001(Me, True, {"集計中"})
                ' An Exit Sub inside the Try still runs the Finally, so the message left by
                ' GetGokeiData or GetData is shown.
                If MDL_LU03_001.GetGokeiData(ds, strMsg) < 0 Then Exit Sub
            ElseIf MDL_LU03_001.GetData(ds, strMsg) < 0 Then
                Exit Sub
            End If
            Dim dt As DataTable = ds.Tables(0)
            If dt.Rows.Count = 0 Then
                strMsg = "該当するデータがありません。"
                Exit Sub
            End If
            If MDL_LU03_001.m_Joken.SyukeiGokei Then ShowGokei(dt) Else ShowMeisai(dt)
        Catch ex As Exception
            strMsg = ex.Message
        Finally
            If MDL_LU03_001.m_frmSyori IsNot Nothing Then MDL_LU03_001.m_frmSyori.Close()
            MDL_LU03_001.m_frmSyori = Nothing
            Cursor = Cursors.Default
            If strMsg <> "" Then MessageBox.Show(strMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 明細: 1 件を LineCount 行 (Hyoji_1、Hyoji_2 の列) で
    Private Sub ShowMeisai(ByVal PI_dt As DataTable)
        Dim lstLines As New List(Of List(Of MDL_LU03_001.CellDef)) From {MDL_LU03_001.m_Joken.Hyoji_1}
        If MDL_LU03_001.m_Joken.LineCount = 2 Then lstLines.Add(MDL_LU03_001.m_Joken.Hyoji_2)
        ' The sheet has as many columns as the longer line. Each header joins both lines' names
        ' with "／", and each width is the larger of the two.
        Dim intCols As Integer = lstLines.Max(Function(l) l.Count)
        spdList_Sheet1.ColumnCount = intCols
        spdList_Sheet1.RowCount = PI_dt.Rows.Count * lstLines.Count
        For c As Integer = 0 To intCols - 1
            spdList_Sheet1.Columns(c).Label = String.Join("／", lstLines.Select(Function(l) If(c < l.Count, l(c).JpnNm, "")))
            spdList_Sheet1.Columns(c).Width = lstLines.Max(Function(l) If(c < l.Count, l(c).cellWidth, 0))
            spdList_Sheet1.Columns(c).Locked = True
        Next
        For r As Integer = 0 To PI_dt.Rows.Count - 1
            For k As Integer = 0 To lstLines.Count - 1
                For c As Integer = 0 To lstLines(k).Count - 1
                    Dim def As MDL_LU03_001.CellDef = lstLines(k)(c)
                    ' A cell with no field name, or whose field is not in the result, is left
                    ' empty.
                    If def.fieldNm = "" OrElse Not PI_dt.Columns.Contains(def.fieldNm) Then Continue For
                    Dim v As Object = PI_dt.Rows(r)(def.fieldNm)
                    Dim cell = spdList_Sheet1.Cells(r * lstLines.Count + k, c)
                    Select Case def.cellType
                        ' Amounts are shown as whole numbers with separators. Quantities and unit
                        ' prices keep up to two decimals, e.g. 1234.5 becomes "1,234.5".
                        Case MDL_LU03_001.enmCellType.Kin : v = Format(v, "#,##0")
                        Case MDL_LU03_001.enmCellType.Sur : v = Format(v, "#,##0.##")
                        Case MDL_LU03_001.enmCellType.Tnk : v = Format(v, "#,##0.##")
                    End Select
                    ' The date format is applied after the number format, to the value as it
                    ' stands then.
                    If def.format = MDL_LU03_001.enmOutFormat.day Then v = Com06.Com06_DayFmt(v)
                    ' Left text keeps the default alignment, centre text is centred, and every
                    ' other cell type is right-aligned.
                    If def.cellType <> MDL_LU03_001.enmCellType.LeftTxt Then cell.HorizontalAlignment = If(def.cellType = MDL_LU03_001.enmCellType.CenterTxt, CellHorizontalAlignment.Center, CellHorizontalAlignment.Right)
                    cell.Value = v
                Next
            Next
        Next
    End Sub

    ' 合計: キーの名称 (名称の無いキーと総合計の見出しはコード) と数量・金額・粗利
    Private Sub ShowGokei(ByVal PI_dt As DataTable)
        ' Fixed layout of nine columns. The first three headings are the sort key values stored in
        ' the condition (the combo Tags), not display names.
        Dim cols As String() = {"KEY1_NM", "KEY2_NM", "KEY3_NM", "SUR", "NORMAL_KIN", "KIHON_KIN", "TARGET_KIN", "ARARI", "ARARI_RITU"}
        Dim labels As String() = {MDL_LU03_001.m_Joken.Key(1), MDL_LU03_001.m_Joken.Key(2), MDL_LU03_001.m_Joken.Key(3), "数量", "金額", "基本料", "合計金額", "粗利", "粗利率"}
        spdList_Sheet1.ColumnCount = cols.Length
        spdList_Sheet1.RowCount = PI_dt.Rows.Count
        For c As Integer = 0 To cols.Length - 1
            spdList_Sheet1.Columns(c).Label = labels(c)
            spdList_Sheet1.Columns(c).Width = If(c < 3, 160, 90)
            spdList_Sheet1.Columns(c).Locked = True
            If c >= 3 Then spdList_Sheet1.Columns(c).HorizontalAlignment = CellHorizontalAlignment.Right
            For r As Integer = 0 To PI_dt.Rows.Count - 1
                Dim v As Object = PI_dt.Rows(r)(cols(c))
                ' When a key's name is blank, its code is shown instead, e.g. column 1 falls back
                ' to KEY2_CD.
                If c < 3 AndAlso v.ToString.Trim = "" Then v = PI_dt.Rows(r)("KEY" & (c + 1) & "_CD")
                ' Columns 3 to 7 are formatted with separators and up to two decimals. The ratio
                ' column 8 is shown as returned.
                spdList_Sheet1.Cells(r, c).Value = If(c >= 3 AndAlso c <= 7, Format(v, "#,##0.##"), v)
            Next
        Next
    End Sub

    ''' <summary>条件保存: 画面の条件を条件名で保存する</summary>
    Protected Overrides Sub SubF6Syori()
        Dim strMsg As String = ""
        Dim strNm As String = cboJoken.Text.Trim
        ' Built-in names are reserved, so a saved condition can never shadow one of them.
        If strNm = "" OrElse C_DEFAULT.Contains(strNm) Then
            strMsg = "保存する条件名を入力してください (既定の条件名は使えません)。"
        Else
            ReadJoken()
            ' After a successful save, the list is rebuilt and the saved name is put back into the
            ' combo text. The message uses the information icon whether or not the save succeeded.
            If MDL_LU03_001.SaveUserJoken(strNm, MDL_LU03_001.m_Joken, strMsg) = 0 Then FillJokenList() : cboJoken.Text = strNm : strMsg = "条件「" & strNm & "」を保存しました。"
        End If
        MessageBox.Show(strMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>条件読込: 条件名の条件 (既定の条件か保存した条件) を読んで画面に出す</summary>
    Protected Overrides Sub SubF7Syori()
        Dim strMsg As String = ""
        Dim strNm As String = cboJoken.Text.Trim
        ' A built-in name is loaded from the defaults and any other name from the saved
        ' conditions. The screen is refreshed only when the load returns 0 or more.
        If If(C_DEFAULT.Contains(strNm), MDL_LU03_001.SetDefaultJoken(strNm, strMsg), MDL_LU03_001.SetUserJoken(strNm, strMsg)) >= 0 Then ShowJoken()
        If strMsg <> "" Then MessageBox.Show(strMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>出力: 条件の見積明細を出力設定 (FRM_LU03_002) で選んだ列と並びで一時フォルダの 見積明細表.csv (Shift-JIS) に書く</summary>
    Protected Overrides Sub SubF10Syori()
        Dim strMsg As String = ""
        Dim ds As New DataSet
        Try
            ' The settings dialog stores the chosen columns and sort in shared settings.
            ' Cancelling it exits with an empty message, so nothing is shown or written.
            Using frm As New FRM_LU03_002
                If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            End Using
            ReadJoken()
            If MDL_LU03_001.GetExportData(ds, strMsg) < 0 Then Exit Sub
            Dim dt As DataTable = ds.Tables(0)
            If dt.Rows.Count = 0 Then
                strMsg = "該当するデータがありません。"
                Exit Sub
            End If
            ' The file name is fixed, so each export overwrites the previous file in the user's
            ' temporary folder.
            m_strExportFile = Path.Combine(gstrMyTmpDirNm, C_TITLE & ".csv")
            ' 先頭の MDATA_NO, LINE_NO は DISTINCT で明細を分けるための列なので書かない
            Using sw As New StreamWriter(m_strExportFile, False, Encoding.GetEncoding(932))
                ' The first two result columns are skipped in both the header and the rows so that
                ' names and values stay aligned. Header names are upper-cased.
                sw.WriteLine(String.Join(",", dt.Columns.Cast(Of DataColumn).Skip(2).Select(Function(col) col.ColumnName.ToUpper())))
                For Each dr As DataRow In dt.Rows
                    ' Every value is quoted with inner quotes doubled, and DBNull is written as an
                    ' empty field, e.g. ab"c becomes "ab""c".
                    sw.WriteLine(String.Join(",", dr.ItemArray.Skip(2).Select(Function(v) """" & CStr(If(IsDBNull(v), "", v)).Replace("""", """""") & """")))
                Next
            End Using
            strMsg = m_strExportFile & " に出力しました。"
        Catch ex As Exception
            strMsg = ex.Message
        Finally
            If strMsg <> "" Then MessageBox.Show(strMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
