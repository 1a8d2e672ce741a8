Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 得意先別商品単価 (M54)。得意先の商品単価を一覧し (F10 表示)、一覧の単価セルに入れた単価を
''' 登録・変更、削除にチェックした行を削除する (F5 登録、まとめて１トランザクション)。
''' 一覧の単価は得意先の単価種類・掛率で商品の単価から求める (CLS_M54_TokskTnk)。
''' </summary>
Public Class FRM_M54_001
    Inherits FRM_COM01_001

    ' 一覧の列: 削除、商品コード、商品名、分類、(登録単価、一覧単価) x 販売・ﾚﾝﾀﾙ・日極・月極・基本、更新回数
    Private Const C_COL_DEL As Integer = 0
    ''' <summary>
    ''' Update-count column. It is shown as plain text and is blank for items that have no price
    ''' yet.
    ''' </summary>
    Private Const C_COL_CNTER As Integer = 14
    ''' <summary>
    ''' Registered price columns (sales, rental, daily, monthly, basic). Only these get the overlay
    ''' editor; the list price column next to each is display only.
    ''' </summary>
    Private ReadOnly C_COL_TNK As Integer() = {4, 6, 8, 10, 12}

    Friend txtTokskCd As New Ctl_GcColorText With {.MaxLength = 14, .ImeMode = ImeMode.Disable}
    Friend lblTokskRm As New Label With {.AutoSize = True}
    Friend lblTka As New Label With {.AutoSize = True}
    Friend txtHinCd1 As New Ctl_GcColorText With {.MaxLength = 14, .ImeMode = ImeMode.Disable}
    Friend txtHinCd2 As New Ctl_GcColorText With {.MaxLength = 14, .ImeMode = ImeMode.Disable}
    Friend chkAllHin As New Ctl_ColorCheck With {.Text = "全商品", .AutoSize = True}
    Friend chkUseKakeRate As New Ctl_ColorCheck With {.Text = "掛率を使う", .AutoSize = True, .Checked = True}
    Friend cboJunjo As New Ctl_GcColorCombo With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend spdTnk As New FpSpread With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Numeric box laid over a price cell while it is edited. The grid cell itself is never edited
    ''' directly.
    ''' </summary>
    Friend txtTanka As New Ctl_GcColorNum With {.Visible = False}

    Private m_clsTnk As New CLS_M54_TokskTnk(gcnnMain)
    ''' <summary>
    ''' Parallel to the grid rows: index i holds row i's data as last read by F10.
    ''' </summary>
    Private m_lstData As New List(Of CLS_M54_TokskTnk.gtypTokskTnk)     '一覧の行の単価
    ''' <summary>
    ''' Parallel to the grid rows. F5 only saves rows flagged here or checked for delete.
    ''' </summary>
    Private m_lstChg As New List(Of Boolean)                              '単価を変えた行
    ''' <summary>
    ''' Row and column of the cell under the overlay editor; a row of -1 means the editor is closed.
    ''' </summary>
    Private m_intRow As Integer = -1
    Private m_intCol As Integer = -1

    Public Sub New()
        Me.Text = "得意先別商品単価"
        Me.lblFrmTitle.Text = "得意先別商品単価"
        Me.ClientSize = New Size(1100, 640)
        Me.btnF5.Text = "登録"
        Me.btnF10.Text = "表示"
        Dim pnlJoken As New Panel With {.Dock = DockStyle.Top, .Height = 62}
        ' Places a control on the condition panel. When a label is given, the label sits at x and
        ' the control 64 pixels to its right.
        Dim add = Sub(lbl As String, ctl As Control, x As Integer, y As Integer, w As Integer)
                      If lbl <> "" Then pnlJoken.Controls.Add(New Label With {.Text = lbl, .Location = New Point(x, y + 3), .AutoSize = True})
                      ctl.Location = New Point(x + If(lbl = "", 0, 64), y)
                      If w > 0 Then ctl.Size = New Size(w, 22)
                      pnlJoken.Controls.Add(ctl)
                  End Sub
        add("得意先", txtTokskCd, 8, 6, 110)
        add("", lblTokskRm, 190, 9, 0)
        add("", lblTka, 420, 9, 0)
        add("商品", txtHinCd1, 8, 34, 110)
        add("～", txtHinCd2, 190, 34, 110)
        add("", chkAllHin, 380, 34, 0)
        add("", chkUseKakeRate, 460, 34, 0)
        add("順序", cboJunjo, 580, 34, 130)
        For Each s As String In {"商品コード順", "カナ順", "登録順", "分類順"}
            cboJunjo.AddList(s, s)
        Next
        cboJunjo.SelectedIndex = 0

        Dim sv As New SheetView
        spdTnk.Sheets.AddRange({sv})
        sv.ColumnCount = 15
        sv.RowCount = 0
        Dim lbls As String() = {"削除", "商品コード", "商品名", "分類", "販売単価", "(一覧)", "ﾚﾝﾀﾙ単価", "(一覧)", "日極単価", "(一覧)",
                                "月極単価", "(一覧)", "基本単価", "(一覧)", "更新回数"}
        Dim wids As Single() = {40, 110, 200, 100, 80, 70, 80, 70, 80, 70, 80, 70, 80, 70, 60}
        For c As Integer = 0 To 14
            sv.Columns(c).Label = lbls(c)
            sv.Columns(c).Width = wids(c)
            ' Columns 4 to 14 get a number cell type, and then the delete and count columns are
            ' overridden below.
            If c >= 4 Then sv.Columns(c).CellType = New CurrencyCellType With {.DecimalPlaces = gKetaTANKA_SYOSU_DISP, .ShowSeparator = True, .ShowCurrencySymbol = False}
        Next
        sv.Columns(C_COL_DEL).CellType = New CheckBoxCellType
        sv.Columns(C_COL_CNTER).CellType = New TextCellType
        spdTnk.Controls.Add(txtTanka)
        AddHandler spdTnk.EnterCell, Sub(s, e) ShowEditor(e.Row, e.Column)
        AddHandler spdTnk.LeaveCell, Sub(s, e) HideEditor()
        ' 現在セルのままのクリック (EnterCell が来ない) でも入力欄を出す
        AddHandler spdTnk.MouseUp, Sub(s, e)
                                       ' Runs only while the editor is closed and the click falls
                                       ' inside the active cell, which covers clicking the current
                                       ' cell again.
                                       If m_intRow < 0 AndAlso spdTnk.GetCellRectangle(0, 0, sv.ActiveRowIndex, sv.ActiveColumnIndex).Contains(e.Location) Then
                                           ShowEditor(sv.ActiveRowIndex, sv.ActiveColumnIndex)
                                       End If
                                   End Sub
        AddHandler txtTanka.KeyDown, Sub(s, e)
                                         ' Enter commits the typed price and hands focus back to
                                         ' the grid.
                                         If e.KeyCode <> Keys.Enter Then Return
                                         e.Handled = True
                                         HideEditor()
                                         spdTnk.Focus()
                                     End Sub
        Me.pnl1.Controls.Add(spdTnk)
        Me.pnl1.Controls.Add(pnlJoken)
        ' Registration stays disabled until a list has been shown.
        SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
    End Sub

    ' 単価の列なら単価の入力欄をセルに重ねて出す
    Private Sub ShowEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        ' Any open editor is committed first, so moving between price cells never loses a typed
        ' value.
        HideEditor()
        ' Non-price columns and header rows (negative row) get no editor. An empty rectangle means
        ' the cell is not visible, so no editor is shown either.
        If Array.IndexOf(C_COL_TNK, PI_Col) < 0 OrElse PI_Row < 0 Then Return
        Dim rc As Rectangle = spdTnk.GetCellRectangle(0, 0, PI_Row, PI_Col)
        If rc.IsEmpty Then Return
        m_intRow = PI_Row
        m_intCol = PI_Col
        ' Up to 11 digits, with the same decimal places as the price columns.
        txtTanka.SetInputFields(11, gKetaTANKA_SYOSU_DISP, "")
        txtTanka.Value = CDec(spdTnk.ActiveSheet.Cells(PI_Row, PI_Col).Value)
        txtTanka.Bounds = rc
        txtTanka.Visible = True
        txtTanka.Focus()
    End Sub

    ' 入力した単価をセルへ (変わっていれば変更した行にする)
    Private Sub HideEditor()
        If m_intRow < 0 Then Return
        Dim sv As SheetView = spdTnk.ActiveSheet
        ' An empty box counts as 0.
        Dim decVal As Decimal = If(txtTanka.Value, 0D)
        ' The row is flagged only when the value really differs, e.g. retyping 1200 over 1200
        ' leaves the row unflagged. A real change colours the row header and enables F5.
        If decVal <> CDec(sv.Cells(m_intRow, m_intCol).Value) Then
            sv.Cells(m_intRow, m_intCol).Value = decVal
            m_lstChg(m_intRow) = True
            sv.RowHeader.Rows(m_intRow).BackColor = FK01.gcolorChangeRow
            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
        End If
        m_intRow = -1
        txtTanka.Visible = False
    End Sub

    ' 表示: 得意先の単価種類・掛率・端数区分で一覧を読む
    Protected Overrides Sub SubF10Syori()
        Dim strErrMsg As String = ""
        Try
            ' A half-edited price is committed before the grid is rebuilt.
            HideEditor()
            Dim clsToksk As New CLS_M32_Toksk(gcnnMain)
            Dim intRtn As Integer = clsToksk.GetOneToksk(txtTokskCd.Text.Trim, strErrMsg, MstDef.defFindSiyoKbn.All)
            ' Return 15 means the customer code was blank, so the lookup's message is replaced
            ' with a prompt. Any other nonzero return keeps the lookup's own message.
            If intRtn = 15 Then strErrMsg = "得意先を指定してください。"
            If intRtn <> 0 Then Return
            With clsToksk.myData
                lblTokskRm.Text = .RM
                lblTka.Text = "販売: " & MstDef.GetValListNm(m_listTkaSyurui, CInt(.TKA_SYURUI)) & " x " & .TKA_KAKE_RATE & "%　ﾚﾝﾀﾙ: " &
                              MstDef.GetValListNm(m_listTkaSyurui, CInt(.TKA_SYURUI_RENT)) & " x " & .TKA_KAKE_RATE_RENT & "%"
                ' The customer's price kinds, rates and rounding flag are copied into the price
                ' class before GetTokskTnk, which uses them to compute the list prices.
                m_clsTnk.m_tokTKA_SYURUI = .TKA_SYURUI
                m_clsTnk.m_tokTKA_KAKE_RATE = .TKA_KAKE_RATE
                m_clsTnk.m_tokTKA_SYURUI_RENT = .TKA_SYURUI_RENT
                m_clsTnk.m_tokTKA_KAKE_RATE_RENT = .TKA_KAKE_RATE_RENT
                m_clsTnk.m_tokKNG_HSU_FL = .KNG_HSU_FL
            End With
            With m_clsTnk.m_Joken
                .Initialize()
                .TokskCd = txtTokskCd.Text.Trim
                .HinCd1 = txtHinCd1.Text.Trim
                .HinCd2 = txtHinCd2.Text.Trim
                .AllHin = chkAllHin.Checked
                .UseKakeRate = chkUseKakeRate.Checked
                .Junjo = cboJunjo.SelectedIndex
            End With
            If m_clsTnk.GetTokskTnk(m_lstData, strErrMsg) < 0 Then Return
            Dim sv As SheetView = spdTnk.ActiveSheet
            sv.RowCount = 0
            ' Setting the row count to 0 first drops the old rows' values and locks before the new
            ' rows are added.
            sv.RowCount = m_lstData.Count
            m_lstChg = New List(Of Boolean)(New Boolean(m_lstData.Count - 1) {})
            For i As Integer = 0 To m_lstData.Count - 1
                With m_lstData(i)
                    sv.Cells(i, 1).Text = .HIN_CD
                    sv.Cells(i, 2).Text = .HIN_RM
                    sv.Cells(i, 3).Text = .HIN_BNR_NM1
                    ' Registered and list prices alternate, so registered prices land in columns
                    ' 4, 6, 8, 10, 12 and list prices in 5, 7, 9, 11, 13.
                    Dim decTnk As Decimal() = {.URI_TNK_NUKI, .HIN_TNK_NUKI, .URI_TNK_NUKI_RENT, .HIN_TNK_NUKI_RENT, .URI_TNK_NUKI_HI, .HIN_TNK_NUKI_HI,
                                               .URI_TNK_NUKI_TUKI, .HIN_TNK_NUKI_TUKI, .URI_TNK_NUKI_KIHON, .HIN_TNK_NUKI_KIHON}
                    For c As Integer = 0 To 9
                        sv.Cells(i, 4 + c).Value = decTnk(c)
                    Next
                    ' 単価の無い商品 (全商品で出た行、更新回数 -1) は削除できない
                    sv.Cells(i, C_COL_CNTER).Text = If(.CNTER = -1, "", CStr(.CNTER))
                    sv.Cells(i, C_COL_DEL).Value = False
                    sv.Cells(i, C_COL_DEL).Locked = (.CNTER = -1)
                End With
                For Each c As Integer In C_COL_TNK
                    ' Price cells are unlocked so they can take focus and open the editor.
                    sv.Cells(i, c).Locked = False
                Next
            Next
            ' F5 is enabled only when the list has rows.
            SyoriBtnChg(SyoriBtnIdxCom.F5, If(m_lstData.Count > 0, SyoriBtnState.CanUse, SyoriBtnState.OutOfUse))
        Catch ex As Exception
            strErrMsg = ex.Message
        Finally
            If strErrMsg <> "" Then MessageBox.Show(strErrMsg, "得意先別商品単価", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 登録: 単価の無かった行は追加、単価を変えた行は更新、削除にチェックした行は削除
    Protected Overrides Sub SubF5Syori()
        Dim strErrMsg As String = ""
        Dim blnTrn As Boolean = False
        Try
            ' A price still in the editor is committed before the rows are scanned.
            HideEditor()
            Dim sv As SheetView = spdTnk.ActiveSheet
            If gcnnMain.BeginTrans() <> Com01Def.Com01Err.Ok Then
                strErrMsg = "トランザクションの開始に失敗しました。"
                Return
            End If
            ' From here on, any Return or exception before Commit leaves blnTrn True, so the
            ' Finally rolls back every row already written.
            blnTrn = True
            For i As Integer = 0 To m_lstData.Count - 1
                Dim typ As CLS_M54_TokskTnk.gtypTokskTnk = m_lstData(i)
                ' A delete check wins over a price change. A delete check on a row with no
                ' registered price (count -1) is ignored, and the row falls through to the change
                ' test.
                If CBool(sv.Cells(i, C_COL_DEL).Value) AndAlso typ.CNTER <> -1 Then
                    typ.KousinSiji = MstDef.defKousin.Del
                ElseIf m_lstChg(i) Then
                    ' A changed row with no registered price is inserted; one that already has a
                    ' price is updated.
                    typ.KousinSiji = If(typ.CNTER = -1, MstDef.defKousin.Add, MstDef.defKousin.Upd)
                Else
                    Continue For
                End If
                ' All five registered prices are read back from the grid, for deletes as well as
                ' for inserts and updates.
                typ.URI_TNK_NUKI = CDec(sv.Cells(i, 4).Value)
                typ.URI_TNK_NUKI_RENT = CDec(sv.Cells(i, 6).Value)
                typ.URI_TNK_NUKI_HI = CDec(sv.Cells(i, 8).Value)
                typ.URI_TNK_NUKI_TUKI = CDec(sv.Cells(i, 10).Value)
                typ.URI_TNK_NUKI_KIHON = CDec(sv.Cells(i, 12).Value)
                typ.INPMAN = gstrInpMan
                Dim intRtn As Integer
                Select Case typ.KousinSiji
                    Case MstDef.defKousin.Add : intRtn = m_clsTnk.FncInsert(typ, False, strErrMsg)
                    Case MstDef.defKousin.Upd : intRtn = m_clsTnk.FncUpdate(typ, False, strErrMsg)
                    Case Else : intRtn = m_clsTnk.FncDelete(typ, False, strErrMsg)
                End Select
                ' The first failing row stops the loop. Its message comes from the insert, update
                ' or delete routine, and nothing is committed.
                If intRtn <> Com01Def.RTN_OK Then Return
            Next
            gcnnMain.Commit()
            blnTrn = False
            ' The list is re-read after the commit so it shows the new update counts, clears the
            ' change flags and picks up deleted rows.
            SubF10Syori()
        Catch ex As Exception
            strErrMsg = ex.Message
        Finally
            ' Runs for both an early Return and an exception while the transaction is still open.
            If blnTrn Then gcnnMain.RollBack()
            If strErrMsg <> "" Then MessageBox.Show(strErrMsg, "得意先別商品単価", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 単価種類の名称
    Private ReadOnly m_listTkaSyurui As New List(Of MstDef.gtypValNm) From {
        New MstDef.gtypValNm(0, "標準売上単価"), New MstDef.gtypValNm(1, "売上単価1"), New MstDef.gtypValNm(2, "売上単価2"),
        New MstDef.gtypValNm(3, "売上単価3"), New MstDef.gtypValNm(4, "売上単価4"), New MstDef.gtypValNm(5, "売上原単価")}

End Class
