Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' DL21 注文書・見積依頼書発行。条件 (MDL_DL21_001.m_Joken) で伝票を検索し (F1)、チェックした伝票の
''' 明細を読み込み、注文書・見積依頼書を印刷して発行済にする (F10)。印刷設定 (共有設定) は発行時に保存する。
''' </summary>
Public Class FRM_DL21_001
    Inherits FRM_COM01_001

    Private Const C_TITLE As String = "注文書・見積依頼書発行"

    ''' <summary>
    ''' The 帳票 radios and the 発行区分 radios go into separate panels, so each set toggles
    ''' independently.
    ''' </summary>
    Private radChumon, radIrai, radHakkoAll, radHakkoYet, radHakkoAlready As Ctl_ColorRadio
    Private txtHDataNo, txtHtuNoFr, txtHtuNoTo, txtSirskCd, txtSirskNm, txtChokusoNm, txtJigyouCd, txtBukaCd, txtTanCd,
        txtTekiyou, txtHinCd, txtHinNm, txtBikou, txtInpman, txtComment As Ctl_GcColorText
    Private txtHtuYmdFr, txtHtuYmdTo, txtNoukiYmdFr, txtNoukiYmdTo, txtChgYmdFr, txtChgYmdTo As Ctl_GcColorDate
    Private cboMark, cboSurDecZero, cboTankaDecZero As Ctl_GcColorCombo
    Private chkChumonNotPrintTnkKin, chkIraiNotPrintNebiki, chkSyuyakuOn, chkInjiHinCd, chkPreview As Ctl_ColorCheck
    ''' <summary>
    ''' spdDenpyo lists the search results with check boxes. spdMeisai is filled only after an
    ''' issue, with the detail lines that were printed.
    ''' </summary>
    Private spdDenpyo, spdMeisai As FpSpread
    ''' <summary>
    ''' This DataSet is passed to both GetData_Denpyo and GetData_Meisai and lives as long as the
    ''' form.
    ''' </summary>
    Private m_ds As New DataSet

    Public Sub New()
        Dim msgText As String = ""
        Try
            lblFrmTitle.Text = C_TITLE
            Me.ClientSize = New Size(990, 740)
            btnF1.Text = "検索" : btnF10.Text = "発行"

            Dim pnlTyohyo As New Panel With {.Location = New Point(88, 4), .Size = New Size(200, 24)}
            Dim pnlHakko As New Panel With {.Location = New Point(408, 4), .Size = New Size(290, 24)}
            pnl1.Controls.Add(New Label With {.Text = "帳票", .Location = New Point(8, 8), .AutoSize = True})
            pnl1.Controls.Add(New Label With {.Text = "発行区分", .Location = New Point(328, 8), .AutoSize = True})
            radChumon = Radio(pnlTyohyo, "注文書", 0) : radIrai = Radio(pnlTyohyo, "見積依頼書", 1)
            radHakkoAll = Radio(pnlHakko, "全て", 0) : radHakkoYet = Radio(pnlHakko, "未発行", 1) : radHakkoAlready = Radio(pnlHakko, "発行済", 2)
            pnl1.Controls.AddRange({pnlTyohyo, pnlHakko})

            ' Put places a control at x = 8 + col × 325 and y = 6 + row × 26. For example, 発注No
            ' (col 1, row 1) has its label at (333, 32) and its input at x = 413.
            txtHDataNo = Put(New Ctl_GcColorText, "データNo", 0, 1)
            txtHtuNoFr = Put(New Ctl_GcColorText, "発注No", 1, 1) : txtHtuNoTo = PutTo(New Ctl_GcColorText, 1, 1)
            txtHtuYmdFr = Put(New Ctl_GcColorDate, "発注日", 2, 1) : txtHtuYmdTo = PutTo(New Ctl_GcColorDate, 2, 1)
            txtSirskCd = Put(New Ctl_GcColorText, "仕入先", 0, 2)
            txtSirskNm = Put(New Ctl_GcColorText, "仕入先名", 1, 2, 200)
            txtChokusoNm = Put(New Ctl_GcColorText, "直送先名", 2, 2, 200)
            txtJigyouCd = Put(New Ctl_GcColorText, "事業所", 0, 3)
            txtBukaCd = Put(New Ctl_GcColorText, "部課", 1, 3)
            txtTanCd = Put(New Ctl_GcColorText, "担当者", 2, 3)
            txtNoukiYmdFr = Put(New Ctl_GcColorDate, "納期", 0, 4) : txtNoukiYmdTo = PutTo(New Ctl_GcColorDate, 0, 4)
            txtChgYmdFr = Put(New Ctl_GcColorDate, "更新日", 1, 4) : txtChgYmdTo = PutTo(New Ctl_GcColorDate, 1, 4)
            cboMark = Put(New Ctl_GcColorCombo, "マーク", 2, 4)
            txtTekiyou = Put(New Ctl_GcColorText, "摘要", 0, 5, 200)
            txtHinCd = Put(New Ctl_GcColorText, "商品", 1, 5)
            txtHinNm = Put(New Ctl_GcColorText, "品名", 2, 5, 200)
            txtBikou = Put(New Ctl_GcColorText, "備考", 0, 6, 200)
            txtInpman = Put(New Ctl_GcColorText, "入力者", 1, 6)

            '共有設定 (印刷)
            chkChumonNotPrintTnkKin = Put(New Ctl_ColorCheck With {.Text = "注文書：単価・金額を印刷しない"}, "印刷設定", 0, 7, 230)
            ' An empty label skips the caption but keeps the input offset of 80 px.
            chkIraiNotPrintNebiki = Put(New Ctl_ColorCheck With {.Text = "見積依頼書：値引き行は印刷しない"}, "", 1, 7, 230)
            chkSyuyakuOn = Put(New Ctl_ColorCheck With {.Text = "依頼時 見積金額等を印刷"}, "", 2, 7, 230)
            chkInjiHinCd = Put(New Ctl_ColorCheck With {.Text = "品名の後に品番を印刷する"}, "", 0, 8, 230)
            cboSurDecZero = Put(New Ctl_GcColorCombo, "数量 小数0", 1, 8)
            cboTankaDecZero = Put(New Ctl_GcColorCombo, "単価 小数0", 2, 8)
            ' The 560 px width runs from x = 88 to 648, across column 1 of row 9, which is left
            ' empty.
            txtComment = Put(New Ctl_GcColorText, "コメント", 0, 9, 560)
            chkPreview = Put(New Ctl_ColorCheck With {.Text = "印刷プレビューあり", .Checked = True}, "", 2, 9, 230)
            ' The item order 0–2 must match enmMark, because SetJoken casts SelectedIndex to it
            ' and InitControl uses CInt(.Mark) as the index.
            cboMark.AddList("全て", "0") : cboMark.AddList("マーク有り", "1") : cboMark.AddList("マーク無し", "2")
            For Each cbo As Ctl_GcColorCombo In {cboSurDecZero, cboTankaDecZero}
                ' In the same way, the index order here must match enmInjiDecimalZero.
                cbo.AddList("なし", "0") : cbo.AddList("印刷する", "1") : cbo.AddList("印刷しない", "2")
            Next

            ' The last input row (9) sits at y = 240, so the list starts at 270 and ends at 510.
            ' The detail grid runs from 516 to 656, inside the 740 px client height.
            spdDenpyo = NewSpd({"選択", "発注日", "発注No", "仕入先", "直送先", "納期", "担当者", "入力者"}, 270, 240)
            spdDenpyo.ActiveSheet.Columns(0).CellType = New CheckBoxCellType
            ' NewSpd makes column 0 50 px wide whatever it holds, so here 発注No gets 50 px.
            spdMeisai = NewSpd({"発注No", "行", "商品", "品名", "数量", "単位", "単価", "金額", "納期"}, 516, 140)

            ' Initialize must run before InitControl, which copies m_Joken onto the controls.
            MDL_DL21_001.m_Joken.Initialize()
            InitControl()
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            msgText = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
            ' Unlike the other screens, the error is only shown and no DialogResult is set.
            MessageBox.Show(msgText, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Function Radio(ByVal PI_Pnl As Panel, ByVal PI_Text As String, ByVal PI_Idx As Integer) As Ctl_ColorRadio
        ' Radios sit 95 px apart (x = 0, 95, 190), so three 92 px buttons fit the 290 px 発行区分
        ' panel.
        Dim rad As New Ctl_ColorRadio With {.Text = PI_Text, .Location = New Point(PI_Idx * 95, 2), .Size = New Size(92, 20)}
        PI_Pnl.Controls.Add(rad)
        Return rad
    End Function

    ' ラベルと入力を (列, 行) に置く
    Private Function Put(Of T As Control)(ByVal PI_Ctl As T, ByVal PI_Label As String, ByVal PI_Col As Integer, ByVal PI_Row As Integer, Optional ByVal PI_W As Integer = 96) As T
        Dim x As Integer = 8 + PI_Col * 325, y As Integer = 6 + PI_Row * 26
        If PI_Label <> "" Then pnl1.Controls.Add(New Label With {.Text = PI_Label, .Location = New Point(x, y + 4), .AutoSize = True})
        PI_Ctl.SetBounds(x + 80, y, PI_W, 22)
        pnl1.Controls.Add(PI_Ctl)
        Return PI_Ctl
    End Function

    ' 範囲の To を Fr の右に置く
    Private Function PutTo(Of T As Control)(ByVal PI_Ctl As T, ByVal PI_Col As Integer, ByVal PI_Row As Integer) As T
        ' x is the right edge of a default-width (96 px) From input in the same cell. For example,
        ' in col 0 x = 184, the "～" sits at 186 and the To input covers 204–300.
        Dim x As Integer = 8 + PI_Col * 325 + 80 + 96, y As Integer = 6 + PI_Row * 26
        pnl1.Controls.Add(New Label With {.Text = "～", .Location = New Point(x + 2, y + 4), .AutoSize = True})
        PI_Ctl.SetBounds(x + 20, y, 96, 22)
        pnl1.Controls.Add(PI_Ctl)
        Return PI_Ctl
    End Function

    Private Function NewSpd(ByVal PI_Labels As String(), ByVal PI_Y As Integer, ByVal PI_H As Integer) As FpSpread
        Dim spd As New FpSpread With {.Location = New Point(8, PI_Y), .Size = New Size(972, PI_H)}
        ' The grid starts with no rows. The search and issue code set RowCount.
        Dim sht As New SheetView With {.ColumnCount = PI_Labels.Length, .RowCount = 0}
        For i As Integer = 0 To PI_Labels.Length - 1
            sht.Columns(i).Label = PI_Labels(i)
            sht.Columns(i).Width = If(i = 0, 50, 110)
        Next
        spd.ActiveSheet = sht
        pnl1.Controls.Add(spd)
        Return spd
    End Function

    ' m_Joken を画面に表示する
    Private Sub InitControl()
        With MDL_DL21_001.m_Joken
            ' radIrai is set as the complement, so any Tyohyo other than Chyumon shows 見積依頼書, and
            ' SetJoken maps it back to Irai.
            radChumon.Checked = (.Tyohyo = MDL_DL21_001.enmTyohyo.Chyumon) : radIrai.Checked = Not radChumon.Checked
            ' If HakkoKbn matches none of the three, no radio is checked, and SetJoken then reads
            ' that as All.
            radHakkoAll.Checked = (.HakkoKbn = MDL_DL21_001.enmHakkoKbn.All)
            radHakkoYet.Checked = (.HakkoKbn = MDL_DL21_001.enmHakkoKbn.Yet)
            radHakkoAlready.Checked = (.HakkoKbn = MDL_DL21_001.enmHakkoKbn.Already)
            cboMark.SelectedIndex = CInt(.Mark)
            chkChumonNotPrintTnkKin.Checked = .Chumon_NotPrint_TnkKin
            chkIraiNotPrintNebiki.Checked = .Irai_NotPrint_Nebiki
            chkSyuyakuOn.Checked = .SyuyakuOn
            chkInjiHinCd.Checked = .InjiHinCd
            ' The enum value is used directly as the item index 0–2.
            cboSurDecZero.SelectedIndex = CInt(.SurInjiDecZero)
            cboTankaDecZero.SelectedIndex = CInt(.TankaInjiDecZero)
            txtComment.Text = .Comment
        End With
    End Sub

    ' 画面の抽出条件を m_Joken に入れる
    Private Sub SetJoken()
        With MDL_DL21_001.m_Joken
            .Tyohyo = If(radIrai.Checked, MDL_DL21_001.enmTyohyo.Irai, MDL_DL21_001.enmTyohyo.Chyumon)
            ' 未発行 is checked first, then 発行済; anything else, including no radio checked, means
            ' All.
            .HakkoKbn = If(radHakkoYet.Checked, MDL_DL21_001.enmHakkoKbn.Yet, If(radHakkoAlready.Checked, MDL_DL21_001.enmHakkoKbn.Already, MDL_DL21_001.enmHakkoKbn.All))
            .HDataNo = txtHDataNo.Text.Trim
            .HtuNoFr = txtHtuNoFr.Text.Trim : .HtuNoTo = txtHtuNoTo.Text.Trim
            .HtuYmdFr = txtHtuYmdFr.Text : .HtuYmdTo = txtHtuYmdTo.Text
            .ChgYmdFr = txtChgYmdFr.Text : .ChgYmdTo = txtChgYmdTo.Text
            .NoukiYmdFr = txtNoukiYmdFr.Text : .NoukiYmdTo = txtNoukiYmdTo.Text
            .SirskCd = txtSirskCd.Text.Trim
            .SirskNm_Like = txtSirskNm.Text.Trim
            .ChokusoNm_Like = txtChokusoNm.Text.Trim
            .JigyouCd = txtJigyouCd.Text.Trim
            .BukaCd = txtBukaCd.Text.Trim
            .TanCd = txtTanCd.Text.Trim
            .Tekiyou_Like = txtTekiyou.Text.Trim
            .HinCd = txtHinCd.Text.Trim
            .HinNm_Like = txtHinNm.Text.Trim
            .Bikou_Like = txtBikou.Text.Trim
            ' The selected index 0–2 becomes enmMark in the order the items were added.
            .Mark = CType(cboMark.SelectedIndex, MDL_DL21_001.enmMark)
            .Inpman = txtInpman.Text.Trim
        End With
    End Sub

    ' 画面の印刷設定 (共有設定) を m_Joken に入れる
    Private Sub SetKyoyu()
        ' Kept apart from SetJoken so the print settings reach m_Joken and are saved only on issue
        ' (F10), never on search.
        With MDL_DL21_001.m_Joken
            .Chumon_NotPrint_TnkKin = chkChumonNotPrintTnkKin.Checked
            .Irai_NotPrint_Nebiki = chkIraiNotPrintNebiki.Checked
            .SyuyakuOn = chkSyuyakuOn.Checked
            .InjiHinCd = chkInjiHinCd.Checked
            .SurInjiDecZero = CType(cboSurDecZero.SelectedIndex, MDL_DL21_001.enmInjiDecimalZero)
            .TankaInjiDecZero = CType(cboTankaDecZero.SelectedIndex, MDL_DL21_001.enmInjiDecimalZero)
            .Comment = txtComment.Text
        End With
    End Sub

    ' 検索
    Protected Overrides Sub SubF1Syori()
        Dim msgText As String = ""
        Try
            SetJoken()
            ' "No data" is shown only when the search succeeded. On failure msgText carries the
            ' error, which Finally shows.
            If SearchDenpyo(msgText) = 0 AndAlso MDL_DL21_001.m_dtDenpyo.Rows.Count = 0 Then
                MessageBox.Show("該当するデータはありません", C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Only the exception text is shown here, without the class and method names.
            msgText = ex.Message
        Finally
            If msgText <> "" Then MessageBox.Show(msgText, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 伝票を読み込み一覧に表示する
    Private Function SearchDenpyo(ByRef PO_ErrMsg As String) As Integer
        ' It returns -255 on failure and leaves the grid unchanged. On success it returns 0 after
        ' filling one row per m_dtDenpyo row.
        If MDL_DL21_001.GetData_Denpyo(m_ds, PO_ErrMsg) < 0 Then Return -255
        Dim sht As SheetView = spdDenpyo.ActiveSheet
        Dim dt As DataTable = MDL_DL21_001.m_dtDenpyo
        sht.RowCount = dt.Rows.Count
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            sht.Cells(i, 0).Value = False
            ' Values are shown with CStr as stored, without any date formatting.
            sht.Cells(i, 1).Text = CStr(dr("DEN_YMD")) : sht.Cells(i, 2).Text = CStr(dr("HTU_NO"))
            sht.Cells(i, 3).Text = CStr(dr("SIRSK_NM1")) : sht.Cells(i, 4).Text = CStr(dr("NOUNYU_NM1"))
            sht.Cells(i, 5).Text = CStr(dr("NOUKI_YMD")) : sht.Cells(i, 6).Text = CStr(dr("TAN_RM")) : sht.Cells(i, 7).Text = CStr(dr("INPMAN_RM"))
        Next
        Return 0
    End Function

    ' 発行: チェックした伝票の明細を読み込み、印刷して発行済にする
    Protected Overrides Sub SubF10Syori()
        Dim msgText As String = ""
        Try
            ' The checked rows are copied by index from the last search result. SetJoken is not
            ' called, so m_Joken keeps the conditions of the last search.
            MDL_DL21_001.m_dtPrintOn = If(MDL_DL21_001.m_dtDenpyo, New DataTable).Clone()
            For i As Integer = 0 To spdDenpyo.ActiveSheet.RowCount - 1
                If CBool(spdDenpyo.ActiveSheet.Cells(i, 0).Value) Then MDL_DL21_001.m_dtPrintOn.ImportRow(MDL_DL21_001.m_dtDenpyo.Rows(i))
            Next
            If MDL_DL21_001.m_dtPrintOn.Rows.Count = 0 Then
                ' msgText stays empty, so Finally shows nothing more.
                MessageBox.Show("発行する伝票を選択してください", C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            ' Settings are saved before printing, so they persist even if a later step fails.
            SetKyoyu()
            MDL_DL21_001.WriteUnyo_Kyoyu()
            ' Each step runs only if the previous one returned 0 or more. A print failure, for
            ' example, leaves the issued flags unchanged, while a flag update failure comes after
            ' the documents have already printed.
            If MDL_DL21_001.GetData_Meisai(m_ds, msgText) < 0 Then Exit Try
            If MDL_DL21_001.PrintJikko_DL21(Me, chkPreview.Checked, msgText) < 0 Then Exit Try
            ' 注文書 sets DENHA_FL and 見積依頼書 sets CHECK_FL on the selected documents.
            If MDL_DL21_001.m_Joken.Tyohyo = MDL_DL21_001.enmTyohyo.Chyumon Then
                If MDL_DL21_001.UpdateFl_DENHA_FL(msgText) < 0 Then Exit Try
            Else
                If MDL_DL21_001.UpdateFl_CHECK_FL(msgText) < 0 Then Exit Try
            End If

            Dim sht As SheetView = spdMeisai.ActiveSheet
            Dim dt As DataTable = MDL_DL21_001.m_dtMeisai
            Dim cols As String() = {"HTU_NO", "LINE_NO", "HIN_CD", "HIN_NM1", "SUR", "TANI_NM", "TANKA", "KIN", "MEI_NOUKI_YMD"}
            sht.RowCount = dt.Rows.Count
            For i As Integer = 0 To dt.Rows.Count - 1
                For c As Integer = 0 To cols.Length - 1
                    ' DBNull becomes an empty cell. Other values go through CStr as stored.
                    sht.Cells(i, c).Text = CStr(If(IsDBNull(dt.Rows(i)(cols(c))), "", dt.Rows(i)(cols(c))))
                Next
            Next
            MessageBox.Show(MDL_DL21_001.m_dtPrintOn.Rows.Count & " 件を発行しました（明細 " & dt.Rows.Count & " 行）", C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The list is refreshed with the unchanged m_Joken, which clears every check. Under
            ' 未発行 the documents just issued drop out, and any error lands in msgText for Finally.
            SearchDenpyo(msgText)
        Catch ex As Exception
            msgText = ex.Message
        Finally
            If msgText <> "" Then MessageBox.Show(msgText, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
