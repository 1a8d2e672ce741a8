' Displays one entry of the history list m_Rireki, chosen by the index m_nRirekiPos, in the header
' labels and the spd1_Main grid, and lets four move buttons step through the list. SubMoveBtnSyori
' keeps m_nRirekiPos between 0 and m_Rireki.Count - 1 and then calls RefreshRireki. RefreshRireki
' fills the labels and passes the entry's detail list to SetSpdFromList. SetSpdFromList first has
' SpdResizeRowCount give the grid DanSuu rows per detail record, then writes each record's visible
' cells and collects the fields without a grid column in m_SpdHideFldLst, storing each record's
' list index in a grid cell. The functions return 0 on success and -255 otherwise, with the error
' text in their ByRef message argument.
Imports MiteRio.FK01
Imports MiteRio.SpdComm
Imports MiteRio.SpdComm2
Imports FarPoint.Win.Spread

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

#Region "履歴変更時(再設定)"
    ''' <summary>
    ''' Rebuilds the whole screen from m_Rireki(m_nRirekiPos), so m_nRirekiPos must already be a
    ''' valid index into m_Rireki. Returns 0 when everything is set, otherwise -255 with PO_ErrMsg
    ''' holding the reason.
    ''' </summary>
    Private Function RefreshRireki(ByRef PO_ErrMsg As String) As Integer

        ' Preset to the failure code so that an early Exit Function or a caught exception leaves
        ' -255 as the result.
        RefreshRireki = -255

        Try

            Dim blnCheck As Boolean
            Dim lngRow As Long
            Dim lngCol As Long

            ' Cleared first so a caller can treat an empty message as no error.
            PO_ErrMsg = vbNullString

            'ヘッダー切り替え
            With m_Rireki(m_nRirekiPos)

                lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)
                lblTokskCd.Text = .TOKSK_CD
                lblTokskNm1.Text = .TOKSK_NM1
                lblTokskNm2.Text = .TOKSK_NM2
                ' Only the Tudo value shows 都度; every other closing type, including unexpected
                ' values, shows 月締.
                lblSimeType.Text = If(.SIME_TYPE = FKDef.genmSimeType.Tudo, "都度", "月締")
                lblGenbaCd.Text = .GENBA_CD
                lblGenbaNm1.Text = .GENBA_NM1
                lblGenbaNm2.Text = .GENBA_NM2
                lblSoukoCd.Text = .SOUKO_CD
                lblSoukoRm.Text = .SOUKO_RM

                lblKensyuYmd.Text = Com06.ToYMDFormat(.KENSYU_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                lblLeaseEndYmd.Text = Com06.ToYMDFormat(.LEASE_END_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                lblTanCd.Text = .TAN_CD
                lblTanRm.Text = .TAN_RM
                lblJigyouRm.Text = .JIGYOU_RM
                lblHan1HinCd.Text = .HANBAI_1_HIN_CD
                lblHan1HinNm.Text = .HANBAI_1_HIN_NM1
                lblHan1Bikou.Text = .HANBAI_1_BIKOU
                lblHan1Sirsk.Text = .HANBAI_1_SIRSK_RM
                SetNumericLabelText_Sur(lblHan1Sur, .HANBAI_1_SUR)
                SetNumericLabelText_Tanka(lblHan1Tanka, .HANBAI_1_TANKA)
                SetNumericLabelText_Tanka(lblHan1GenTanka, .HANBAI_1_GENTANKA)
                lblHan2HinCd.Text = .HANBAI_2_HIN_CD
                lblHan2HinNm.Text = .HANBAI_2_HIN_NM1
                lblHan2Bikou.Text = .HANBAI_2_BIKOU
                lblHan2Sirsk.Text = .HANBAI_2_SIRSK_RM
                SetNumericLabelText_Sur(lblHan2Sur, .HANBAI_2_SUR)
                SetNumericLabelText_Tanka(lblHan2Tanka, .HANBAI_2_TANKA)
                SetNumericLabelText_Tanka(lblHan2GenTanka, .HANBAI_2_GENTANKA)
                lblHan3HinCd.Text = .HANBAI_3_HIN_CD
                lblHan3HinNm.Text = .HANBAI_3_HIN_NM1
                lblHan3Bikou.Text = .HANBAI_3_BIKOU
                lblHan3Sirsk.Text = .HANBAI_3_SIRSK_RM
                SetNumericLabelText_Sur(lblHan3Sur, .HANBAI_3_SUR)
                SetNumericLabelText_Tanka(lblHan3Tanka, .HANBAI_3_TANKA)
                SetNumericLabelText_Tanka(lblHan3GenTanka, .HANBAI_3_GENTANKA)
                ' ログには無いのでココでロード
                MDL_Main.g_sMemo = .MEMO
                ' A memo made only of spaces counts as empty, so the button reads メモ 無.
                If .MEMO.Trim() = "" Then
                    btnMemo.Text = "メモ 無"
                Else
                    btnMemo.Text = "メモ 有"
                End If

                lblMemo.Text = .MEMO

            End With

            'SPreadに設定
            If SetSpdFromList(m_Rireki(m_nRirekiPos).Bd, PO_ErrMsg) <> 0 Then Exit Function

            '履歴ポジション
            lblRirekiPos.Text = (m_nRirekiPos + 1)
            ' If the grid fill above fails, the function has already returned -255, and the
            ' position, log-kind and navigation labels keep the previous entry's values.
            ' lblRirekiPos shows a 1-based number, so index 0 appears as 1.
            lblInpManRm.Text = m_Rireki(m_nRirekiPos).INPMAN_RM
            lblMntYmd.Text = m_Rireki(m_nRirekiPos).MNT_YMD
            With lblLogFl
                ' Each of the three log kinds gets its own text and colour. A value of 0 is shown
                ' as 現在 in black, and any other unknown value shows (不明) in black.
                Select Case m_Rireki(m_nRirekiPos).LOG_FL
                    Case FKDef.genmLogKbn.Insert
                        .Text = "新規"
                        .ForeColor = Color.Green
                    Case FKDef.genmLogKbn.Update
                        .Text = "修正後"
                        .ForeColor = Color.Blue
                    Case FKDef.genmLogKbn.Delete
                        .Text = "削除前"
                        .ForeColor = Color.Red
                    Case 0
                        .Text = "現在"
                        .ForeColor = Color.Black
                    Case Else
                        .Text = "(不明)"
                        .ForeColor = Color.Black
                End Select
            End With

            ' Bold marks the buttons that can move. With 3 entries at index 2, First and Previous
            ' are bold while Next and Last are plain. A single-entry list leaves all four plain.
            If m_nRirekiPos > 0 Then
                btnMoveFirst.Font = m_fntBold
                btnMovePrevious.Font = m_fntBold
            Else
                btnMoveFirst.Font = m_fntUnBold
                btnMovePrevious.Font = m_fntUnBold
            End If
            If m_nRirekiPos < m_Rireki.Count - 1 Then
                btnMoveLast.Font = m_fntBold
                btnMoveNext.Font = m_fntBold
            Else
                btnMoveLast.Font = m_fntUnBold
                btnMoveNext.Font = m_fntUnBold
            End If

            lblMntPgId.Text = m_Rireki(m_nRirekiPos).MNT_PG_ID
            lblMntPcNm.Text = m_Rireki(m_nRirekiPos).MNT_PC_NM

            RefreshRireki = 0

        Catch ex As Exception
            ' GetFrame(0) of a new stack trace is this method, so the message names the class and
            ' the function that caught the exception.
            Dim AST_st As New StackTrace()
            Dim AST_sf As StackFrame = AST_st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
                        AST_sf.GetMethod.ReflectedType.ToString & vbNewLine & AST_sf.GetMethod.Name
        End Try

    End Function
#End Region

#Region "SPread表示"
    ''' <summary>
    ''' Writes every detail record of PI_Bd into spd1_Main and rebuilds m_SpdHideFldLst in the same
    ''' order. Row sizing reads m_Rireki(m_nRirekiPos).Bd rather than PI_Bd, so PI_Bd must be that
    ''' same list or the grid can end up with a different number of rows than the records written.
    ''' </summary>
    Private Function SetSpdFromList(PI_Bd As List(Of typBd), ByRef PO_ErrMsg As String) As Integer

        SetSpdFromList = -255

        Const MESSON_MSG As String = "詳細"
        Const ZENSON_MSG As String = "詳細"
        Const SEIBI_MSG As String = "詳細"
        Dim intRow As Integer
        Dim typSpdHideFld As New typSpdHideFld

        Try

            PO_ErrMsg = vbNullString

            'スプレッド関連

            'データリスト用のlist(Of typSpdHideFld)をクリア
            m_SpdHideFldLst.Clear()

            '行数再設定
            If SpdResizeRowCount(PO_ErrMsg) <> 0 Then Exit Function

            ' The hidden-field list was cleared before resizing, so its indices restart at 0 and
            ' match the record indices written below.
            With m_SpdInfo

                For intListRow As Integer = 0 To PI_Bd.Count - 1

                    ' Each record occupies DanSuu grid rows. With DanSuu 2, the record at index 3
                    ' starts at row 6, and each field then adds its own row offset Dan and uses
                    ' its column Retu.
                    intRow = intListRow * .DanSuu

                    ' The hidden-field holder is reset for each record so that no value from the
                    ' previous record carries over.
                    typSpdHideFld.Initialize()  '初期化

                    '隠し情報
                    spd1_Main.RowHeader.Cells(intRow, 0).Value = PI_Bd(intListRow).KENSYU_MEI_SEQ

                    ' Before this, the record key was also written to the row header cell of the
                    ' first row of the record's block.
                    With .Fld(0)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).HIN_CD)     '品ID
                    End With
                    With .Fld(1)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).HIN_NM)     '品名
                    End With
                    With .Fld(2)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).KIKAKU)     '規格
                    End With
                    With .Fld(3)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SIRSK_RM)   '仕入先
                    End With
                    With .Fld(4)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).JYU_NO)     '注文No
                    End With
                    With .Fld(5)
                        ' A line number of "0" is shown as a blank cell.
                        If PI_Bd(intListRow).JYU_LINE_NO = "0" Then
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")   '行No
                        Else
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).JYU_LINE_NO)   '行No
                        End If
                    End With
                    With .Fld(6)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, Com06.Com06_DayFmt(PI_Bd(intListRow).LEASE_END_YMD))   'リース
                    End With
                    With .Fld(7)
                        ' Any flag value other than None ticks the check cell.
                        If PI_Bd(intListRow).LEASE_END_AKA_FL = FKDef.genmAkaLastLease.None Then
                            SetCellValue_Boolean(spd1_Main, intRow + .Dan, .Retu, False)   'リース期限赤字
                        Else
                            SetCellValue_Boolean(spd1_Main, intRow + .Dan, .Retu, True)   'リース期限赤字
                        End If
                    End With
                    With .Fld(8)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SUR)      '発注数
                    End With
                    With .Fld(9)
                        SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).BIKOU)   '備考
                    End With

                    'メッソン
                    With .Fld(11)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).MESSON_SUR)
                    End With
                    With .Fld(10)
                        ' The unit price is shown only when the quantity is above zero: a
                        ' backslash followed by ToCurrency of ToEffectiveDigit_Zero with
                        ' FK01.gKetaSUR_SYOSU_DISP. A zero or negative quantity leaves the cell
                        ' blank.
                        If PI_Bd(intListRow).MESSON_SUR > 0 Then
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "\" & ToCurrency(ToEffectiveDigit_Zero(PI_Bd(intListRow).MESSON_TANKA, FK01.gKetaSUR_SYOSU_DISP)))
                        Else
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")
                        End If
                    End With

                    'ゼンソン
                    With .Fld(13)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).ZENSON_SUR)
                    End With
                    With .Fld(12)
                        ' The same rule applies to the ZENSON price, which is shown only for a
                        ' positive ZENSON_SUR.
                        If PI_Bd(intListRow).ZENSON_SUR > 0 Then
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "\" & ToCurrency(ToEffectiveDigit_Zero(PI_Bd(intListRow).ZENSON_TANKA, FK01.gKetaSUR_SYOSU_DISP)))
                        Else
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")
                        End If
                    End With

                    ' 在庫・整備
                    With .Fld(14)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SEIBI_SUMI_SUR)      '整備数量
                    End With
                    With .Fld(16)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SumSeibiSur)      '在庫数
                    End With
                    ' The 詳細 marker in Fld(15) depends on SumSeibiSur, the value shown in Fld(16),
                    ' and not on SEIBI_SUMI_SUR in Fld(14).
                    If PI_Bd(intListRow).SumSeibiSur > 0 Then
                        With .Fld(15)
                            ' 在庫明細の先頭に表示する
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, SEIBI_MSG)     '在庫ありマーク "詳細"
                        End With
                    Else
                        With .Fld(15)
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")     '在庫ありマーク "詳細"
                        End With
                    End If

                    ' 車内整備BOX1
                    With .Fld(18)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SYANAI_SEIBI_1_SUR)      '整備数量１
                    End With
                    ' Each of the three in-car boxes follows the same pattern. The quantity goes
                    ' in the higher field number, and the 詳細 marker goes in the field just before
                    ' it, only when that quantity is positive.
                    If PI_Bd(intListRow).SYANAI_SEIBI_1_SUR > 0 Then
                        With .Fld(17)
                            ' 車内整備箱①の先頭に表示する
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, SEIBI_MSG)     '在庫ありマーク １ "詳細"
                        End With
                    Else
                        With .Fld(17)
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")     '在庫ありマーク１ "詳細"
                        End With
                    End If
                    ' 車内整備BOX2
                    With .Fld(20)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SYANAI_SEIBI_2_SUR)      '整備数量２
                    End With
                    ' Box 2 follows the same rule, with its quantity in Fld(20) and its marker in
                    ' Fld(19).
                    If PI_Bd(intListRow).SYANAI_SEIBI_2_SUR > 0 Then
                        With .Fld(19)
                            ' 車内整備箱②の先頭に表示する
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, SEIBI_MSG)     '在庫ありマーク ２ "詳細"
                        End With
                    Else
                        With .Fld(19)
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")     '在庫ありマーク２ "詳細"
                        End With
                    End If

                    ' 車内整備BOX3
                    With .Fld(22)
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, PI_Bd(intListRow).SYANAI_SEIBI_3_SUR)      '整備数量３
                    End With
                    ' Box 3 follows the same rule, with its quantity in Fld(22) and its marker in
                    ' Fld(21).
                    If PI_Bd(intListRow).SYANAI_SEIBI_3_SUR > 0 Then
                        With .Fld(21)
                            ' 車内整備箱③の先頭に表示する
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, SEIBI_MSG)     '在庫ありマーク ３ "詳細"
                        End With
                    Else
                        With .Fld(21)
                            SetCellValue_String(spd1_Main, intRow + .Dan, .Retu, "")     '在庫ありマーク３ "詳細"
                        End With
                    End If

                    '非表示項目
                    typSpdHideFld.KENSYU_MEI_SEQ = PI_Bd(intListRow).KENSYU_MEI_SEQ
                    ' Fields that have no grid column travel with the record in the hidden-field
                    ' entry.
                    typSpdHideFld.SIRSK_CD = PI_Bd(intListRow).SIRSK_CD
                    typSpdHideFld.JDATA_NO = PI_Bd(intListRow).JDATA_NO
                    typSpdHideFld.JMEI_SEQ = PI_Bd(intListRow).JMEI_SEQ
                    ' Both the MESSON and the ZENSON item codes take the record's own HIN_CD,
                    ' while their names, prices, notes and suppliers come from their own fields.
                    typSpdHideFld.MESSON_HIN_CD = PI_Bd(intListRow).HIN_CD
                    typSpdHideFld.MESSON_HIN_NM = PI_Bd(intListRow).MESSON_HIN_NM
                    typSpdHideFld.MESSON_TANKA = PI_Bd(intListRow).MESSON_TANKA
                    typSpdHideFld.MESSON_GENTANKA = PI_Bd(intListRow).MESSON_GENTANKA
                    typSpdHideFld.MESSON_BIKOU = PI_Bd(intListRow).MESSON_BIKOU
                    typSpdHideFld.MESSON_SIRSK_CD = PI_Bd(intListRow).MESSON_SIRSK_CD
                    typSpdHideFld.MESSON_SIRSK_RM = PI_Bd(intListRow).MESSON_SIRSK_RM
                    typSpdHideFld.ZENSON_HIN_CD = PI_Bd(intListRow).HIN_CD
                    typSpdHideFld.ZENSON_HIN_NM = PI_Bd(intListRow).ZENSON_HIN_NM
                    typSpdHideFld.ZENSON_TANKA = PI_Bd(intListRow).ZENSON_TANKA
                    typSpdHideFld.ZENSON_GENTANKA = PI_Bd(intListRow).ZENSON_GENTANKA
                    typSpdHideFld.ZENSON_BIKOU = PI_Bd(intListRow).ZENSON_BIKOU
                    typSpdHideFld.ZENSON_SIRSK_CD = PI_Bd(intListRow).ZENSON_SIRSK_CD
                    typSpdHideFld.ZENSON_SIRSK_RM = PI_Bd(intListRow).ZENSON_SIRSK_RM
                    typSpdHideFld.lstSeibi = PI_Bd(intListRow).Bd_Seibi
                    typSpdHideFld.SYANAI_SEIBI_1_BIKOU = PI_Bd(intListRow).SYANAI_SEIBI_1_BIKOU
                    typSpdHideFld.SYANAI_SEIBI_2_BIKOU = PI_Bd(intListRow).SYANAI_SEIBI_2_BIKOU
                    typSpdHideFld.SYANAI_SEIBI_3_BIKOU = PI_Bd(intListRow).SYANAI_SEIBI_3_BIKOU

                    typSpdHideFld.Hin_SEIBI_BNR_CD = PI_Bd(intListRow).Hin_SEIBI_BNR_CD
                    typSpdHideFld.Hin_SEIBI_BNR_NM = PI_Bd(intListRow).Hin_SEIBI_BNR_NM

                    ' Adding right after filling keeps m_SpdHideFldLst in record order, so entry n
                    ' belongs to the record at index n.
                    m_SpdHideFldLst.Add(typSpdHideFld)

                    'データリストの行数
                    With .Fld(23)
                        ' Count - 1 is the index of the entry just added, so the cell in Fld(23)
                        ' links the grid block back to its hidden fields. The third record stores
                        ' 2.
                        SetCellValue_Decimal(spd1_Main, intRow + .Dan, .Retu, m_SpdHideFldLst.Count - 1)
                    End With

                Next intListRow

            End With

            SetSpdFromList = 0

        Catch ex As Exception
            Dim AST_st As New StackTrace()
            Dim AST_sf As StackFrame = AST_st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
                        AST_sf.GetMethod.ReflectedType.ToString & vbNewLine & AST_sf.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Makes spd1_Main hold exactly Bd.Count * DanSuu rows for the current history entry,
    ''' truncating or appending as needed. Equal counts leave the grid untouched. Returns 0 or -255
    ''' like the other functions.
    ''' </summary>
    Private Function SpdResizeRowCount(ByRef PO_ErrMsg As String) As Integer

        SpdResizeRowCount = -255

        Try

            PO_ErrMsg = vbNullString
            Dim intCurrentRow As Integer
            Dim intAddRow As Integer
            Dim cb As Model.CellRange
            Dim intLastRow As Integer

            '行数が同じならなにもせず選択セルのあるカラムへフォーカス
            intCurrentRow = spd1_Main.RowCount
            ' Target row count: 4 records with DanSuu 2 give 8 rows, and an empty detail list
            ' gives 0, which empties the grid.
            intLastRow = m_Rireki(m_nRirekiPos).Bd.Count * m_SpdInfo.DanSuu

            'SPreadの行数を増減
            If intCurrentRow > intLastRow Then
                'SPReadより少ない分を削除
                spd1_Main.RowCount = intLastRow
            ElseIf intCurrentRow < intLastRow Then
                'SPReadより多い行を追加
                Dim i As Integer = intCurrentRow
                ' Rows are appended through AddNewRow starting at the current end. The loop
                ' advances by re-reading RowCount, so it relies on each AddNewRow call making the
                ' grid longer.
                Do While i < intLastRow
                    AddNewRow(m_SpdInfo, spd1_Main, i, cellBorderType.None)
                    With spd1_Main
                        ' The first row of each new block gets the upper colour and the row below
                        ' it the lower colour.
                        .Cells(i, 0, i, m_SpdInfo.ColCnt_Dsp - 1).BackColor = m_SpdRowBakcColor_Upper
                        .Cells(i + 1, 0, i + 1, m_SpdInfo.ColCnt_Dsp - 1).BackColor = m_SpdRowBakcColor_Lower
                    End With
                    i = spd1_Main.RowCount
                Loop
            End If
            SpdResizeRowCount = 0

        Catch ex As Exception
            Dim AST_st As New StackTrace()
            Dim AST_sf As StackFrame = AST_st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
                        AST_sf.GetMethod.ReflectedType.ToString & vbNewLine & AST_sf.GetMethod.Name
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Handles the four move buttons by comparing the clicked button's Name with theirs, moves
    ''' m_nRirekiPos within 0 to m_Rireki.Count - 1, and redraws the screen. Any other button does
    ''' nothing.
    ''' </summary>
    Private Sub SubMoveBtnSyori(ByVal PI_Button As Button)

        Dim errMsg As String = ""

        Try

            Select Case PI_Button.Name

                Case btnMoveFirst.Name
                    '先頭へ
                    If m_nRirekiPos > 0 Then
                        m_nRirekiPos = 0
                    Else
                        ' When already at the first entry, the code beeps and leaves without
                        ' redrawing. The Finally block still runs but finds no message.
                        Beep()
                        Exit Sub
                    End If

                Case btnMovePrevious.Name
                    '前へ
                    If m_nRirekiPos > 0 Then
                        m_nRirekiPos -= 1
                    Else
                        Beep()
                        Exit Sub
                    End If

                Case btnMoveNext.Name
                    '次へ
                    If m_nRirekiPos < m_Rireki.Count - 1 Then
                        ' Next and Last check the upper bound the same way, so a list with one
                        ' entry beeps on all four buttons.
                        m_nRirekiPos += 1
                    Else
                        Beep()
                        Exit Sub
                    End If

                Case btnMoveLast.Name
                    '最後へ
                    If m_nRirekiPos < m_Rireki.Count - 1 Then
                        m_nRirekiPos = m_Rireki.Count - 1
                    Else
                        Beep()
                        Exit Sub
                    End If

                Case Else
                    Exit Sub

            End Select


            ' The return code is not checked. A failure shows up through errMsg, which the Finally
            ' block displays.
            RefreshRireki(errMsg)

            Exit Sub

        Catch ex As Exception
            Dim AST_st As New StackTrace()
            Dim AST_sf As StackFrame = AST_st.GetFrame(0)
            errMsg = ex.Message & vbNewLine & vbNewLine &
                        AST_sf.GetMethod.ReflectedType.ToString & vbNewLine & AST_sf.GetMethod.Name
        Finally
            ' An empty string compares equal to vbNullString in Visual Basic, so the warning box
            ' appears only when RefreshRireki or the catch block left text in errMsg.
            If Not errMsg = vbNullString Then
                MessageBox.Show(errMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

End Class
