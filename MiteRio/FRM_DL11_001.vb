Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 納品請求書発行 (DL11)。検索条件 (MDL_DL11_001.Joken) で印字できる売上伝票を一覧にし (F1)、チェックした伝票の
''' 納品請求書 (正・控) を発行する (F10)。印字設定は運用設定 (共有)、出力・並び順・即伝プレビューは INI に残す。
''' </summary>
Public Class FRM_DL11_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Date range inputs, created in the constructor through D(). SubSetJoken copies their Text
    ''' into m_Joken untrimmed, unlike the text inputs.
    ''' </summary>
    Friend txtHaitYmdFr, txtHaitYmdTo, txtDenYmdFr, txtDenYmdTo, txtChgYmdFr, txtChgYmdTo As Ctl_GcColorDate
    ''' <summary>
    ''' Text inputs created through T(n). Their MaxLength also sets their width in Add: 14 or less
    ''' gives 96 px, anything longer gives 150 px.
    ''' </summary>
    Friend txtTokskCd, txtGenbaNm, txtDenNoFr, txtDenNoTo, txtJyuNoFr, txtJyuNoTo, txtJigyouCd, txtBukaCd, txtTanCd, txtInpman,
           txtHinCd, txtHinNm, txtTekiyou, txtTokskTno, txtKenmei, txtBikou As Ctl_GcColorText
    ''' <summary>
    ''' The constructor adds three items in the order 右詰, 0を印字, ｽﾍﾟｰｽ埋め. SubSetJoken turns the
    ''' selected index 0–2 straight into enmInjiDecimalZero with CType, so the item order fixes
    ''' which enum value is stored.
    ''' </summary>
    Friend cboSurInji As New Ctl_GcColorCombo With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend cboTankaInji As New Ctl_GcColorCombo With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend chkKubunKisai As New Ctl_ColorCheck With {.Text = "課税区分・税率を印字"}
    Friend chkTaxInvoiceNo As New Ctl_ColorCheck With {.Text = "登録番号を印字"}
    Friend chkSortTokskCd As New Ctl_ColorCheck With {.Text = "得意先・現場順"}
    Friend chkSokudenPreviewOn As New Ctl_ColorCheck With {.Text = "即伝時にプレビュー"}
    ''' <summary>
    ''' Index 0 is 正 and 1 is 控. These same instances are handed to MDL_DL11_001.m_chkInsatuOn, so
    ''' the module reads their live Checked state. F10 refuses to print unless at least one is
    ''' checked.
    ''' </summary>
    Friend chkInsatuOn As Ctl_ColorCheck() = {New Ctl_ColorCheck With {.Text = "納品請求書(正)"}, New Ctl_ColorCheck With {.Text = "納品請求書(控)"}}
    ''' <summary>
    ''' The initial True is replaced in the constructor by the INI value "Preview". Any stored value
    ''' other than "0" leaves it checked.
    ''' </summary>
    Friend chkPreview As New Ctl_ColorCheck With {.Text = "印刷プレビューあり", .Checked = True}
    Friend lblDataCnt As New Label With {.AutoSize = True}
    ''' <summary>
    ''' Sheet row r shows m_dtDenpyo row r. F10 copies rows by that index, so the sheet must keep
    ''' the same rows in the same order as the table.
    ''' </summary>
    Friend spdList As New FpSpread
    Friend spdList_Sheet1 As New SheetView

    Public Sub New()
        MyBase.New()
        Dim strMsg As String = ""
        Try
            Me.Name = "FRM_DL11_001"
            lblFrmTitle.Text = "納品請求書発行"
            Me.Text = lblFrmTitle.Text
            ' y is the running row position shared with the Add closure. Add moves y down 24 px
            ' only after a right-column call (PI_Col = 1), so calls must come in left/right pairs.
            Dim y As Integer = 6
            Dim x As Integer = 0
            ' 見出しと入力を左右 2 列に並べる (PI_Col: 0 左、1 右)
            Dim Add = Sub(PI_Col As Integer, PI_Title As String, PI_Ctls As Control())
                          ' Column 0 starts at x = 8 and column 1 at x = 408. After the 70 px
                          ' caption, the inputs begin at 78 or 478.
                          x = 8 + PI_Col * 400
                          pnl1.Controls.Add(New Label With {.Text = PI_Title, .Location = New Point(x, y + 3), .Size = New Size(68, 18)})
                          x += 70
                          For Each c As Control In PI_Ctls
                              c.Location = New Point(x, y)
                              ' Labels and button-type controls are sized to their text. Labels
                              ' get 4 px of padding and button-type controls get 24 px, which
                              ' leaves room for a check glyph.
                              If TypeOf c Is Label OrElse TypeOf c Is ButtonBase Then c.Width = c.GetPreferredSize(Size.Empty).Width + If(TypeOf c Is Label, 4, 24)
                              If TypeOf c Is Ctl_GcColorDate Then c.Width = 96
                              ' For example, txtTokskCd (MaxLength 14) gets 96 px, and txtGenbaNm
                              ' (MaxLength 60) gets 150 px.
                              If TypeOf c Is Ctl_GcColorText Then c.Width = If(CType(c, Ctl_GcColorText).MaxLength <= 14, 96, 150)
                              If TypeOf c Is Ctl_GcColorCombo Then c.Width = 96
                              ' Each control is placed 4 px after the previous one, so a range
                              ' such as 配達日 lays out as From, "～", To.
                              x += c.Width + 4
                              pnl1.Controls.Add(c)
                          Next
                          If PI_Col = 1 Then y += 24
                      End Sub
            Dim D = Function() New Ctl_GcColorDate
            Dim T = Function(PI_Len As Integer) New Ctl_GcColorText With {.MaxLength = PI_Len}
            txtHaitYmdFr = D() : txtHaitYmdTo = D() : txtDenYmdFr = D() : txtDenYmdTo = D() : txtChgYmdFr = D() : txtChgYmdTo = D()
            txtTokskCd = T(14) : txtGenbaNm = T(60) : txtDenNoFr = T(9) : txtDenNoTo = T(9) : txtJyuNoFr = T(9) : txtJyuNoTo = T(9)
            txtJigyouCd = T(2) : txtBukaCd = T(4) : txtTanCd = T(4) : txtInpman = T(10) : txtHinCd = T(14) : txtHinNm = T(60)
            txtTekiyou = T(60) : txtTokskTno = T(30) : txtKenmei = T(60) : txtBikou = T(60)
            Dim Kara = Function() New Label With {.Text = "～"}
            Add(0, "配達日", {txtHaitYmdFr, Kara(), txtHaitYmdTo}) : Add(1, "売上日", {txtDenYmdFr, Kara(), txtDenYmdTo})
            Add(0, "伝票No", {txtDenNoFr, Kara(), txtDenNoTo}) : Add(1, "受注No", {txtJyuNoFr, Kara(), txtJyuNoTo})
            Add(0, "変更日", {txtChgYmdFr, Kara(), txtChgYmdTo}) : Add(1, "得意先", {txtTokskCd})
            Add(0, "事業所", {txtJigyouCd}) : Add(1, "部課", {txtBukaCd})
            Add(0, "担当者", {txtTanCd}) : Add(1, "入力者", {txtInpman})
            Add(0, "商品", {txtHinCd}) : Add(1, "注文No", {txtTokskTno})
            Add(0, "現場名", {txtGenbaNm}) : Add(1, "商品名", {txtHinNm})
            Add(0, "摘要", {txtTekiyou}) : Add(1, "件名", {txtKenmei})
            ' The empty right-hand call only moves y to the next row.
            Add(0, "備考", {txtBikou}) : Add(1, "", {})
            For Each cbo In {cboSurInji, cboTankaInji}
                cbo.AddList("右詰", "0") : cbo.AddList("0を印字", "1") : cbo.AddList("ｽﾍﾟｰｽ埋め", "2")
            Next
            Add(0, "数量の印字", {cboSurInji, New Label With {.Text = "単価の印字"}, cboTankaInji}) : Add(1, "", {chkKubunKisai, chkTaxInvoiceNo})
            Add(0, "出力", chkInsatuOn) : Add(1, "", {chkSortTokskCd, chkSokudenPreviewOn})
            Add(0, "", {chkPreview, lblDataCnt}) : Add(1, "", {})

            ' There are twelve Add pairs, so y = 6 + 12 × 24 = 294 here. The grid starts at 298,
            ' and the client height becomes 294 + 330 = 624.
            spdList.Location = New Point(8, y + 4)
            spdList.Size = New Size(790, 220)
            spdList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            spdList.Sheets.AddRange({spdList_Sheet1})
            spdList_Sheet1.ColumnCount = 8
            spdList_Sheet1.RowCount = 0
            Dim cols() As String = {"選択", "配達日", "受注No", "伝票No", "得意先", "現場", "担当者", "入力者"}
            Dim widths() As Integer = {40, 80, 70, 70, 170, 170, 70, 70}
            For i As Integer = 0 To cols.Length - 1
                spdList_Sheet1.Columns(i).Label = cols(i)
                spdList_Sheet1.Columns(i).Width = widths(i)
                ' Only column 0 (選択) stays unlocked. With Protect on, the user can toggle the
                ' check box but cannot edit the other cells.
                spdList_Sheet1.Columns(i).Locked = (i > 0)
            Next
            spdList_Sheet1.Columns(0).CellType = New CheckBoxCellType
            spdList_Sheet1.Protect = True
            pnl1.Controls.Add(spdList)
            Me.ClientSize = New Size(810, y + 330)

            btnF1.Text = "検索"
            btnF10.Text = "発行"
            ' Only F1 (検索) and F10 (発行) are given work on this screen. F5–F9 and F11 are turned
            ' off.
            For Each i As SyoriBtnIdxCom In {SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8, SyoriBtnIdxCom.F9, SyoriBtnIdxCom.F11}
                SyoriBtnChg(i, SyoriBtnState.OutOfUse)
            Next

            ' 出力のチェックとその INI キーは呼出元 (この画面) が渡す
            MDL_DL11_001.m_chkInsatuOn(0) = chkInsatuOn(0)
            MDL_DL11_001.m_chkInsatuOn(1) = chkInsatuOn(1)
            ' This array runs parallel to m_chkInsatuOn: key 0 belongs to 正 and key 1 to 控.
            MDL_DL11_001.m_iniKeyInsatuOn = {"ZenkaiOn_NouhinSeiqSei", "ZenkaiOn_NouhinSeiqHikae"}
            ' Initialize must run before ReadIni_DL11 so the stored settings overwrite the
            ' defaults, not the other way round.
            MDL_DL11_001.m_Joken.Initialize()
            MDL_DL11_001.ReadIni_DL11()
            With MDL_DL11_001.m_Joken
                ' The value is clamped to 0–2 so the index always exists among the three items.
                ' For example, a stored 5 becomes 2 and -1 becomes 0.
                cboSurInji.SelectedIndex = Math.Max(0, Math.Min(2, CInt(.SurInjiDecZero)))
                cboTankaInji.SelectedIndex = Math.Max(0, Math.Min(2, CInt(.TankaInjiDecZero)))
                chkKubunKisai.Checked = .injiKubunKisai
                chkTaxInvoiceNo.Checked = .injiTaxInvoiceNo
                chkSortTokskCd.Checked = .SortTokskCd
                chkSokudenPreviewOn.Checked = .SokudenPreviewOn
                txtJigyouCd.Text = .JigyouCd
            End With
            Dim strVal As String = ""
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strVal)
            chkPreview.Checked = (strVal <> "0")
        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this constructor. The message therefore names this
            ' class and method, not the place inside a callee where the exception arose.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "納品請求書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort tells the caller that the screen could not be built.
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    ' 画面の条件と設定を m_Joken に入れる
    Private Sub SubSetJoken()
        ' Codes and numbers are trimmed, while dates are taken as typed. This is called before
        ' search, before issue and on close, so m_Joken follows the screen at each of those
        ' points.
        With MDL_DL11_001.m_Joken
            .HaitYmdFr = txtHaitYmdFr.Text : .HaitYmdTo = txtHaitYmdTo.Text
            .DenYmdFr = txtDenYmdFr.Text : .DenYmdTo = txtDenYmdTo.Text
            .ChgYmdFr = txtChgYmdFr.Text : .ChgYmdTo = txtChgYmdTo.Text
            .DenNoFr = txtDenNoFr.Text.Trim : .DenNoTo = txtDenNoTo.Text.Trim
            .JyuNoFr = txtJyuNoFr.Text.Trim : .JyuNoTo = txtJyuNoTo.Text.Trim
            .TokskCd = txtTokskCd.Text.Trim : .GenbaNm_Like = txtGenbaNm.Text.Trim
            .JigyouCd = txtJigyouCd.Text.Trim : .BukaCd = txtBukaCd.Text.Trim : .TanCd = txtTanCd.Text.Trim : .Inpman = txtInpman.Text.Trim
            .HinCd = txtHinCd.Text.Trim : .HinNm_Like = txtHinNm.Text.Trim : .Tekiyou_Like = txtTekiyou.Text.Trim
            .TokskTno = txtTokskTno.Text.Trim : .Kenmei_Like = txtKenmei.Text.Trim : .Bikou_Like = txtBikou.Text.Trim
            .SurInjiDecZero = CType(cboSurInji.SelectedIndex, MDL_DL11_001.enmInjiDecimalZero)
            .TankaInjiDecZero = CType(cboTankaInji.SelectedIndex, MDL_DL11_001.enmInjiDecimalZero)
            .injiKubunKisai = chkKubunKisai.Checked
            .injiTaxInvoiceNo = chkTaxInvoiceNo.Checked
            .SortTokskCd = chkSortTokskCd.Checked
            .SokudenPreviewOn = chkSokudenPreviewOn.Checked
        End With
    End Sub

    ' 終了時: 印字設定を運用設定に、出力・並び順・プレビューを INI に残す
    Private Sub FRM_DL11_001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' SubSetJoken must run first, or the two writes would save the values from the last search
        ' or issue instead of what is on screen now.
        SubSetJoken()
        MDL_DL11_001.WriteUnyo_Kyoyu()
        MDL_DL11_001.WriteIni_DL11()
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", If(chkPreview.Checked, "1", "0"))
    End Sub

    ' 即時発行で起動されたとき (… 即時発行 <DATA_NO>): その売上を発行して閉じる
    Private Sub FRM_DL11_001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A normal start returns here. IsNumeric keeps CInt from throwing on a non-numeric data
        ' number.
        If gstrKidoMode <> "即時発行" OrElse Not IsNumeric(gstrKidoDataNo) Then Exit Sub
        Dim strMsg As String = ""
        ' Unlike F10, m_dtPrintOn is not filled here. The launch data number is passed as the
        ' third argument, where F10 passes 0.
        MDL_DL11_001.PrintJikko_DL11(Me, 0, CInt(gstrKidoDataNo), chkPreview.Checked, strMsg)
        If strMsg <> "" Then MessageBox.Show(strMsg, "納品請求書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Closing also raises FormClosing, so the settings are saved in this mode too.
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))       '表示時の他の処理 (Shown) の後で閉じる
    End Sub

    Protected Overrides Sub SubF1Syori()
        ' True makes an empty result show a message.
        SubSearch(True)
    End Sub

    ' 検索: 印字できる売上伝票 (受注ごと、受注の無い売上は伝票ごと) を一覧にする (PI_NoDataMsg: 0 件を知らせる)
    Private Sub SubSearch(ByVal PI_NoDataMsg As Boolean)
        Dim strMsg As String = ""
        Try
            SubSetJoken()
            Me.Cursor = Cursors.WaitCursor
            ' When this fails the grid is left as it was. Finally restores the cursor and shows
            ' strMsg.
            If MDL_DL11_001.GetData_Denpyo(strMsg) < 0 Then Exit Try
            ' Setting RowCount to the table's row count keeps sheet row r aligned with table row r
            ' for F10.
            spdList_Sheet1.RowCount = MDL_DL11_001.m_dtDenpyo.Rows.Count
            For r As Integer = 0 To MDL_DL11_001.m_dtDenpyo.Rows.Count - 1
                Dim dr As DataRow = MDL_DL11_001.m_dtDenpyo.Rows(r)
                ' Each search clears every selection.
                spdList_Sheet1.Cells(r, 0).Value = False
                spdList_Sheet1.Cells(r, 1).Value = Com06.Com06_DayFmt(dr("HAIT_YMD"))
                spdList_Sheet1.Cells(r, 2).Value = CStr(dr("JYU_NO")).Trim
                ' A DEN_NO of 0 is shown as a blank cell.
                spdList_Sheet1.Cells(r, 3).Value = If(CInt(dr("DEN_NO")) = 0, "", CStr(dr("DEN_NO")))
                ' The two name parts are joined with a space, then trimmed. For example, "ABC" and
                ' "" give "ABC", not "ABC ".
                spdList_Sheet1.Cells(r, 4).Value = (CStr(dr("TOKSK_NM1")).Trim & " " & CStr(dr("TOKSK_NM2")).Trim).Trim
                spdList_Sheet1.Cells(r, 5).Value = (CStr(dr("GENBA_NM1")).Trim & " " & CStr(dr("GENBA_NM2")).Trim).Trim
                spdList_Sheet1.Cells(r, 6).Value = CStr(dr("TAN_RM")).Trim
                spdList_Sheet1.Cells(r, 7).Value = CStr(dr("INPMAN_RM")).Trim
            Next
            lblDataCnt.Text = spdList_Sheet1.RowCount & " 件"
            ' Only an empty result with PI_NoDataMsg set produces this message.
            If spdList_Sheet1.RowCount = 0 AndAlso PI_NoDataMsg Then strMsg = "該当するデータがありません"
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Cursor = Cursors.Default
            If strMsg <> "" Then MessageBox.Show(strMsg, "納品請求書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 発行: チェックした伝票を m_dtPrintOn に入れて印刷する
    Protected Overrides Sub SubF10Syori()
        Dim strMsg As String = ""
        Try
            If Not chkInsatuOn(0).Checked AndAlso Not chkInsatuOn(1).Checked Then
                strMsg = "出力チェックのいずれかをONにしてください"
                Exit Try
            End If
            SubSetJoken()
            ' Clone copies the columns only. Before any search m_dtDenpyo is Nothing, so an empty
            ' table is cloned, the sheet has no rows, and the "select" message follows.
            MDL_DL11_001.m_dtPrintOn = If(MDL_DL11_001.m_dtDenpyo, New DataTable).Clone
            For r As Integer = 0 To spdList_Sheet1.RowCount - 1
                ' ImportRow copies the selected row's values. The copy relies on sheet row r being
                ' m_dtDenpyo row r.
                If CBool(spdList_Sheet1.Cells(r, 0).Value) Then MDL_DL11_001.m_dtPrintOn.ImportRow(MDL_DL11_001.m_dtDenpyo.Rows(r))
            Next
            If MDL_DL11_001.m_dtPrintOn.Rows.Count = 0 Then
                strMsg = "発行する伝票を選択してください"
                Exit Try
            End If
            ' The form is disabled while printing so F-keys cannot start a second run. Finally
            ' re-enables it even after an exception.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Both numbers are 0 here; the selection travels in m_dtPrintOn instead.
            MDL_DL11_001.PrintJikko_DL11(Me, 0, 0, chkPreview.Checked, strMsg)
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If strMsg <> "" Then MessageBox.Show(strMsg, "納品請求書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
