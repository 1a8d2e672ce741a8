' Event handling for a form that looks up a record by the number typed into txtDenNo, shows its
' header data and change history, and opens detail dialogs for the current record of the spd1
' grid. Enter runs the same lookup as focus leaving, through txtDenNo_Validating. Space or F4
' opens the FK03Ken search dialog instead. Every path that finds a record fills the same header
' labels, sets m_nDataNo and then calls SubModeRirekiDsp. The grid handlers use m_curRow, m_curCol
' and m_curEditor to show, hide and move an editor over the current cell. The editor buttons use a
' row index stored in field 23 of the current record to read its entry in m_SpdHideFldLst.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Editors.Fields
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001


    '   定数宣言
    '------------------------------------------------------------------------------------


    '   変数宣言
    '------------------------------------------------------------------------------------


    Private Sub txtDenNo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDenNo.KeyDown

        ' After a zero return from the search dialog, only element 0 of this list is read.
        Dim aryFK03Ken As New List(Of FK03Ken.gtypFK03Ken)
        Dim nRtn As Integer

        ' Enter falls through to the code after End Select, which validates and may open the
        ' dialog. Space and F4 open the dialog here and exit. Any other key exits without setting
        ' Handled, so normal typing still reaches the textbox.
        Select Case e.KeyCode
            Case Keys.Enter
            Case Keys.Space, Keys.F4
                ' When the field is read-only, Space and F4 are not marked handled, so the textbox
                ' receives them as usual.
                If txtDenNo.ReadOnly = True Then
                    Exit Sub
                End If

                ' Handled is set before the dialog opens so that the Space keystroke is not typed
                ' into the field.
                e.Handled = True
                ' ShowSansyo returns 0 when a row was chosen. The arguments match those on the
                ' Enter path below, so both ways of opening the dialog behave alike.
                nRtn = FK03Ken.ShowSansyo(Me,
                                          aryFK03Ken,
                                          False,
                                          False,
                                          FK03Ken.genmFK03KenInitialCond_LogData.Include,
                                          False,
                                          False
                                         )

                ' Called after the dialog closes whether or not a row was chosen, passing this
                ' form's window handle.
                Call FK01.FK01_FncToTopGamen(Me.Handle, "")

                If nRtn = 0 Then                             '指定有り
                    txtDenNo.Text = aryFK03Ken(0).KENSYU_NO        '検収№
                    ' With Modified cleared, the Validating handler that runs when focus leaves
                    ' sees no edit. It does not look the number up again, so it cannot reopen a
                    ' selection or overwrite m_nDataNo.
                    txtDenNo.Modified = False                         '更新フラグクリア
                    m_nDataNo = aryFK03Ken(0).KENSYU_DATA_NO     '検収データ№

                    With aryFK03Ken(0)
                        lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)    '変換日付
                        lblTokskCd.Text = .TOKSK_CD                  '得意先コード
                        lblTokskNm1.Text = .TOKSK_NM1                '得意先名1
                        lblTokskNm2.Text = .TOKSK_NM2                '得意先名2
                        ' Only the Tudo value shows "都度"; every other SIME_TYPE value shows "月締".
                        lblSimeType.Text = If(.SIME_TYPE = FKDef.genmSimeType.Tudo, "都度", "月締")
                        lblGenbaCd.Text = .GENBA_CD                  '現場コード
                        lblGenbaNm1.Text = .GENBA_NM1                '現場名1
                        lblGenbaNm2.Text = .GENBA_NM2                '現場名2

                    End With

                    ' m_bAutoDenpyoBox records whether the last dialog produced a pick: True on a
                    ' pick, False on any non-zero return.
                    m_bAutoDenpyoBox = True
                    Call SubModeRirekiDsp()       '変更履歴を表示

                Else
                    ' On a non-zero return, txtDenNo and the labels keep their previous contents;
                    ' only the flag changes.
                    m_bAutoDenpyoBox = False

                End If

                ' Leaves before the Enter path below, so a dialog pick is not validated again.
                Exit Sub

            Case Else
                Exit Sub
        End Select

        ' Enter path. Validating is called directly with Nothing for its CancelEventArgs. This
        ' works because that handler never reads e, but any use of e.Cancel added there must check
        ' for Nothing first.
        e.Handled = True
        txtDenNo_Validating(sender, Nothing)

        ' Validation blanks the field when the number is empty or not found, so Enter on such a
        ' field acts like F4 and opens the search dialog.
        If Trim(txtDenNo.Text) = "" Then
            'なにもはいってきていなければ、検収№指定画面を起動

            nRtn = FK03Ken.ShowSansyo(Me,
                                      aryFK03Ken,
                                      False,
                                      False,
                                      FK03Ken.genmFK03KenInitialCond_LogData.Include,
                                      False,
                                      False
                                     )

            Call FK01.FK01_FncToTopGamen(Me.Handle, "")

            ' Unlike the Space/F4 path, history is not shown inside this branch. It is shown once
            ' below for any non-empty number, which covers both a direct hit and a dialog pick.
            If nRtn = 0 Then                             '指定有り

                With aryFK03Ken(0)

                    txtDenNo.Text = .KENSYU_NO       '検収№
                    txtDenNo.Modified = False                         '更新フラグクリア
                    m_nDataNo = .KENSYU_DATA_NO     '検収データ№

                    lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)    '変換日付
                    lblTokskCd.Text = .TOKSK_CD                  '得意先コード
                    lblTokskNm1.Text = .TOKSK_NM1                '得意先名1
                    lblTokskNm2.Text = .TOKSK_NM2                '得意先名2
                    lblSimeType.Text = If(.SIME_TYPE = FKDef.genmSimeType.Tudo, "都度", "月締")
                    lblGenbaCd.Text = .GENBA_CD                  '現場コード
                    lblGenbaNm1.Text = .GENBA_NM1                '現場名1
                    lblGenbaNm2.Text = .GENBA_NM2                '現場名2

                End With

                m_bAutoDenpyoBox = True

            Else
                ' Cancelling here leaves txtDenNo empty, so the history call below is skipped.
                m_bAutoDenpyoBox = False

            End If

        End If

        ' If validation found a record, or the dialog supplied one, the field is non-empty and the
        ' history for m_nDataNo is displayed.
        If Trim(txtDenNo.Text) <> "" Then
            Call SubModeRirekiDsp()       '変更履歴を表示
        End If

    End Sub

    ''' <summary>
    ''' Runs when focus leaves the field and directly from the Enter key. It acts only when Modified
    ''' is True, so text that was not edited, or that was set by the dialog with Modified cleared,
    ''' is not queried again.
    ''' </summary>
    Private Sub txtDenNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDenNo.Validating
        Dim strMsg As String = ""
        Dim sts As Integer
        Dim aryFK03Ken As New List(Of FK03Ken.gtypFK03Ken)

        If txtDenNo.Modified = True Then
            If txtDenNo.Text <> "" Then
                ' Fills aryFK03Ken with the records for the typed number. A return of 0 means
                ' success; other codes come back with a message in strMsg.
                sts = FK03Ken.GetDenpyoLstWithLog(txtDenNo.Text, aryFK03Ken, strMsg)
                If sts = 0 Then
                    ' nIdx stays 0 for a single match. With more than one match,
                    ' ShowSansyoForDenNo is given the list and nIdx to choose a row.
                    Dim nIdx As Integer = 0

                    '対象が複数の場合、選択画面へ
                    If aryFK03Ken.Count > 1 Then
                        ShowSansyoForDenNo(aryFK03Ken, nIdx)
                    End If

                    '一覧より検収№にエラーなくデータが取得できれば押下した検収へ移動する
                    txtDenNo.Text = aryFK03Ken(nIdx).KENSYU_NO
                    ' m_nDataNo follows the chosen row. The later history display and other
                    ' handlers work from this value rather than from the text.
                    m_nDataNo = aryFK03Ken(nIdx).KENSYU_DATA_NO

                    With aryFK03Ken(nIdx)
                        lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)    '変換日付
                        lblTokskCd.Text = .TOKSK_CD                  '得意先コード
                        lblTokskNm1.Text = .TOKSK_NM1                '得意先名1
                        lblTokskNm2.Text = .TOKSK_NM2                '得意先名2
                        lblSimeType.Text = If(.SIME_TYPE = FKDef.genmSimeType.Tudo, "都度", "月締")
                        lblGenbaCd.Text = .GENBA_CD                  '現場コード
                        lblGenbaNm1.Text = .GENBA_NM1                '現場名1
                        lblGenbaNm2.Text = .GENBA_NM2                '現場名2

                    End With
                Else
                    ' Any failed lookup blanks the number, sets m_nDataNo to 0, clears every
                    ' header label and resets m_Toksk, so no data from a previous record stays on
                    ' screen.
                    txtDenNo.Text = ""
                    m_nDataNo = 0
                    lblHenkYmd.Text = ""
                    lblTokskCd.Text = ""
                    lblTokskNm1.Text = ""
                    lblTokskNm2.Text = ""
                    m_Toksk.Initialize(False) '得意先情報をクリア
                    lblSimeType.Text = ""
                    lblGenbaCd.Text = ""
                    lblGenbaNm1.Text = ""
                    lblGenbaNm2.Text = ""
                    ' For any other non-zero code the message from strMsg is shown as a warning.
                    ' The field is cleared in either case.
                    If sts <> 15 Then '15はデータなしでエラーメッセージ不要
                        Call MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Else
                ' An emptied field clears the same state as a failed lookup, without a query or a
                ' message.
                txtDenNo.Text = ""
                m_nDataNo = 0
                lblHenkYmd.Text = ""
                lblTokskCd.Text = ""
                lblTokskNm1.Text = ""
                lblTokskNm2.Text = ""
                m_Toksk.Initialize(False) '得意先情報をクリア
                lblSimeType.Text = ""
                lblGenbaCd.Text = ""
                lblGenbaNm1.Text = ""
                lblGenbaNm2.Text = ""
            End If

            ' Clearing Modified here stops the Validating that follows an Enter-triggered call
            ' from querying the same text a second time.
            txtDenNo.Modified = False
        End If

    End Sub

    ''' <summary>
    ''' Opens FRM_DR53_002 modally with this form as owner, then moves focus on past btnMemo. Errors
    ''' are turned into a warning message that is shown in Finally.
    ''' </summary>
    Private Sub btnMemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMemo.Click
        Dim strMsg As String = ""
        Dim frmBody As FRM_DR53_002 = Nothing

        Try
            '画面インスタンス生成
            frmBody = New FRM_DR53_002

            'メモ表示 
            frmBody.ShowDialog(Me)

            '破棄
            frmBody.Dispose()
            ' Setting the variable to Nothing after Dispose keeps the Finally block from disposing
            ' the dialog a second time.
            frmBody = Nothing

            ' Moves forward to the next tab-stop control, searching nested controls and wrapping
            ' around at the end.
            Call Me.SelectNextControl(btnMemo, True, True, True, True)

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this handler itself, so the message shows the
            ' exception text followed by this form's type and method name.
            Dim sTrace As New System.Diagnostics.StackTrace
            Dim sFrame As System.Diagnostics.StackFrame = sTrace.GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine _
                   & sFrame.GetMethod.ReflectedType.ToString & vbNewLine _
                   & sFrame.GetMethod.Name

        Finally
            If frmBody IsNot Nothing Then
                ' Dispose in Finally has its own Try so a failure there cannot stop the warning
                ' below from being shown.
                Try
                    frmBody.Dispose()
                    frmBody = Nothing
                Catch ex As Exception
                End Try
            End If

            If strMsg <> "" Then
                Call MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the sender is a Ctl_GcColorDate holding a value. It then selects the two
    ''' characters at positions 5 and 6 of its text, so typing replaces just that part.
    ''' </summary>
    Private Sub txtEditor_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditor.GotFocus
        If TypeOf sender Is Ctl_GcColorDate Then
            With CType(sender, Ctl_GcColorDate)
                If Not IsNothing(.Value) Then
                    .SelectionStart = 4
                    .SelectionLength = 2
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Keys go to FncItiranKeyDown only while GetCustomControlIsDroppedDown reports False and no
    ''' earlier handler has set Handled, so an open drop-down keeps its own keys.
    ''' </summary>
    Private Sub txtEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnEditor.KeyDown
        If GetCustomControlIsDroppedDown(sender) = False Then

            If e.Handled = False Then
                FncItiranKeyDown(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens FRM_DR53_003 with values for the current record taken from its hidden-field entry.
    ''' btnEditor.Tag selects which group of values is shown.
    ''' </summary>
    Private Sub btnEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditor.Click
        Dim strMsg As String = ""
        Dim nRow As Integer
        Dim nListRow As Integer
        Dim spedtl As New typSpdHideFld
        Dim strHinCd As String = ""
        Dim strHinNm As String = ""
        Dim decTanka As Decimal = 0
        Dim decGentanka As Decimal = 0
        Dim strBikou As String = ""
        Dim strSirskCd As String = ""
        Dim strSirskRm As String = ""
        Dim bSyanaiSeibi As Boolean = False

        Dim frmBody As FRM_DR53_003 = Nothing

        Try
            '第1列目の行数を取得
            nRow = m_curRow - (m_curRow Mod m_SpdInfo.DanSuu)     '１列目の１行目を取得
            ' Each record spans DanSuu grid rows, and the line above finds the first of them. For
            ' example, with DanSuu 3 and m_curRow 7, nRow = 7 - (7 Mod 3) = 6. Field 23 of that
            ' record holds the index into m_SpdHideFldLst.
            nListRow = SpdComm.GetCellValue_Integer(spd1_Main, nRow + m_SpdInfo.Fld(23).Dan, m_SpdInfo.Fld(23).Retu)
            spedtl = m_SpdHideFldLst(nListRow)

            ' Tag 10 uses the MESSON values and Tag 12 the ZENSON values. Tags 17, 19 and 21 take
            ' only the matching SYANAI_SEIBI remark. Tags 18, 20 and any other value leave
            ' everything blank, and the dialog still opens with empty labels.
            Select Case CInt(btnEditor.Tag)

                Case 10
                    ' The With blocks on m_SpdInfo are not used by their bodies; every value comes
                    ' from spedtl.
                    With m_SpdInfo
                        strHinCd = spedtl.MESSON_HIN_CD
                        strHinNm = spedtl.MESSON_HIN_NM
                        decTanka = spedtl.MESSON_TANKA
                        decGentanka = spedtl.MESSON_GENTANKA
                        strBikou = spedtl.MESSON_BIKOU
                        strSirskCd = spedtl.MESSON_SIRSK_CD
                        strSirskRm = spedtl.MESSON_SIRSK_RM
                    End With
                Case 12
                    With m_SpdInfo
                        strHinCd = spedtl.ZENSON_HIN_CD
                        strHinNm = spedtl.ZENSON_HIN_NM
                        decTanka = spedtl.ZENSON_TANKA
                        decGentanka = spedtl.ZENSON_GENTANKA
                        strBikou = spedtl.ZENSON_BIKOU
                        strSirskCd = spedtl.ZENSON_SIRSK_CD
                        strSirskRm = spedtl.ZENSON_SIRSK_RM
                    End With

                Case 17
                    With m_SpdInfo
                        strBikou = spedtl.SYANAI_SEIBI_1_BIKOU
                        bSyanaiSeibi = True
                    End With
                Case 19
                    With m_SpdInfo
                        strBikou = spedtl.SYANAI_SEIBI_2_BIKOU
                        bSyanaiSeibi = True
                    End With
                Case 21
                    With m_SpdInfo
                        strBikou = spedtl.SYANAI_SEIBI_3_BIKOU
                        bSyanaiSeibi = True
                    End With
                Case 18
                Case 20
            End Select

            frmBody = New FRM_DR53_003
            With frmBody

                .lblHinCd.Text = strHinCd
                .lblHinNm.Text = strHinNm
                ' For the SYANAI_SEIBI tags both prices stay 0, but their labels are hidden below.
                SetNumericLabelText_Tanka(.lblTanka, decTanka)
                SetNumericLabelText_Tanka(.lblGenTanka, decGentanka)
                .lblBikou.Text = strBikou
                .lblSirskCd.Text = strSirskCd
                .lblSirskRm.Text = strSirskRm
                ' For Tags 17, 19 and 21 only the remark label stays visible.
                If bSyanaiSeibi = True Then
                    'ラベル類を非表示に'
                    .lblHinCd_Title.Visible = False
                    .lblHinCd.Visible = False
                    .lblHinNm_Title.Visible = False
                    .lblHinNm.Visible = False
                    .lblTanka_Title.Visible = False
                    .lblTanka.Visible = False
                    .lblGenTanka_Title.Visible = False
                    .lblGenTanka.Visible = False
                    .lblSirsk_Title.Visible = False
                    .lblSirskCd.Visible = False
                    .lblSirskRm.Visible = False
                End If

            End With
            frmBody.ShowDialog(Me)

            ' Exit Sub still runs Finally, which disposes the dialog; strMsg is empty there, so no
            ' message appears.
            Exit Sub

        Catch ex As Exception
            Dim sTrace As New System.Diagnostics.StackTrace
            Dim sFrame As System.Diagnostics.StackFrame = sTrace.GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine _
                   & sFrame.GetMethod.ReflectedType.ToString & vbNewLine _
                   & sFrame.GetMethod.Name

        Finally
            ' The warning is shown before the dialog is disposed. Disposal happens whether or not
            ' an error occurred.
            If strMsg <> "" Then
                Call MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            '後始末..
            If frmBody IsNot Nothing Then
                frmBody.Dispose()
                frmBody = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Opens FRM_DR53_004 for the current record. Code, name and spec come from grid fields 0, 1
    ''' and 2 of the record's first row; the classification and list come from its hidden-field
    ''' entry.
    ''' </summary>
    Private Sub btnEditor_Seibi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditor_Seibi.Click
        Dim strMsg As String = ""
        Dim nRow As Integer
        Dim nListRow As Integer
        Dim spedtl As New typSpdHideFld

        Dim strHinCd As String = ""
        Dim strHinNm As String = ""
        Dim strSikaku As String = ""

        Dim frmBody As FRM_DR53_004 = Nothing

        Try
            '第1列目の行数を取得
            nRow = m_curRow - (m_curRow Mod m_SpdInfo.DanSuu)     '１列目の１行目を取得
            ' Unlike btnEditor_Click, these three values are read from the visible grid cells
            ' rather than from m_SpdHideFldLst.
            strHinCd = SpdComm.GetCellValue_String(spd1_Main, nRow + m_SpdInfo.Fld(0).Dan, m_SpdInfo.Fld(0).Retu)
            strHinNm = SpdComm.GetCellValue_String(spd1_Main, nRow + m_SpdInfo.Fld(1).Dan, m_SpdInfo.Fld(1).Retu)
            strSikaku = SpdComm.GetCellValue_String(spd1_Main, nRow + m_SpdInfo.Fld(2).Dan, m_SpdInfo.Fld(2).Retu)

            nListRow = SpdComm.GetCellValue_Integer(spd1_Main, nRow + m_SpdInfo.Fld(23).Dan, m_SpdInfo.Fld(23).Retu)
            spedtl = m_SpdHideFldLst(nListRow)
            frmBody = New FRM_DR53_004


            With frmBody.m_SeibiInfo
                ' Initialize runs before the assignments so that members not set here start from
                ' their initial values.
                .Initialize()


                .HinCd = strHinCd
                .HinNm = strHinNm
                .Kikaku = strSikaku
                .SeibiBnrCd = spedtl.Hin_SEIBI_BNR_CD
                .SeibiBnrNm = spedtl.Hin_SEIBI_BNR_NM
                .lstSeibi = spedtl.lstSeibi

            End With

            ' The dialog is shown modally. Exit Sub below still passes through Finally, which
            ' disposes it.
            frmBody.ShowDialog(Me)

            Exit Sub

        Catch ex As Exception
            Dim sTrace As New System.Diagnostics.StackTrace
            Dim sFrame As System.Diagnostics.StackFrame = sTrace.GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine _
                   & sFrame.GetMethod.ReflectedType.ToString & vbNewLine _
                   & sFrame.GetMethod.Name

        Finally
            If strMsg <> "" Then
                Call MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            '後始末..
            If frmBody IsNot Nothing Then
                frmBody.Dispose()
                frmBody = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Passing -1 for both the row and the column gives ShowSetumei the control name with no cell
    ''' position.
    ''' </summary>
    Private Sub spd1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles spd1.GotFocus

        ShowSetumei(CType(sender, System.Windows.Forms.Control).Name, -1, -1)

    End Sub

    Private Sub spd1_EnterCell(ByVal sender As Object, ByVal e As EnterCellEventArgs) Handles spd1.EnterCell
        ' m_SpdMouseDownFlg is set by MouseDown and cleared on every cell entry and exit, so it
        ' stays True only until the next cell change.
        m_SpdMouseDownFlg = False
        ' Pairs with LeaveCell, which hides the editor before the next EnterCell shows one at the
        ' new cell.
        ShowEditor(e.Row, e.Column, True, False)
    End Sub

    Private Sub spd1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles spd1.KeyDown

        FncItiranKeyDown(sender, e)

    End Sub

    Private Sub spd1_LeaveCell(ByVal sender As Object, ByVal e As LeaveCellEventArgs) Handles spd1.LeaveCell
        m_SpdMouseDownFlg = False
        ' Hides the editor for the cell being left; the following EnterCell shows the next one.
        HideEditor(True)
    End Sub

    Private Sub spd1_LeftChange(ByVal sender As Object, ByVal e As LeftChangeEventArgs) Handles spd1.LeftChange

        ' The editor is moved only when one is shown and the current column is in the part that
        ' scrolls. Columns before FrozenColumnCount do not move, so an editor over them needs no
        ' resize.
        If m_curEditor IsNot Nothing AndAlso m_curCol >= spd1_Main.FrozenColumnCount Then
            ResizeEditor()
        End If

    End Sub

    Private Sub spd1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles spd1.MouseDown
        m_SpdMouseDownFlg = True
    End Sub

    Private Sub spd1_TopChange(ByVal sender As Object, ByVal e As TopChangeEventArgs) Handles spd1.TopChange

        ' Same rule for vertical scrolling: rows before FrozenRowCount stay in place.
        If m_curEditor IsNot Nothing AndAlso m_curRow >= spd1_Main.FrozenRowCount Then
            ResizeEditor()
        End If

    End Sub


    ''' <summary>
    ''' When focus enters the grid panel, ShowSetumei is given the current cell position instead of
    ''' a control name.
    ''' </summary>
    Private Sub pnlBd_Spd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBd_Spd.Enter

        ShowSetumei("", m_curRow, m_curCol)

    End Sub

    Private Sub pnlBd_Spd_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBd_Spd.Leave

    End Sub

    ''' <summary>
    ''' One handler for all four navigation buttons. SubMoveBtnSyori receives the button that was
    ''' clicked and works out the direction from it.
    ''' </summary>
    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveFirst.Click, btnMovePrevious.Click, btnMoveLast.Click, btnMoveNext.Click
        SubMoveBtnSyori(CType(sender, System.Windows.Forms.Button))
    End Sub

    ''' <summary>
    ''' Of the function-key overrides here, only F6 does anything, calling SubModeInit. F5 and F7 to
    ''' F11 have empty bodies.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()

    End Sub

    Protected Overrides Sub SubF6Syori()
        Call SubModeInit()
    End Sub
    Protected Overrides Sub SubF7Syori()

    End Sub

    Protected Overrides Sub SubF8Syori()

    End Sub

    Protected Overrides Sub SubF9Syori()

    End Sub
    Protected Overrides Sub SubF10Syori()

    End Sub
    Protected Overrides Sub SubF11Syori()

    End Sub
    ''' <summary>
    ''' InitChildCtrlAllowDrop is called once for grpKey and once for grpHd, each with a one-element
    ''' array.
    ''' </summary>
    Private Sub SetNrmCtlProperty()

        Call InitChildCtrlAllowDrop(New Control() {grpKey})
        Call InitChildCtrlAllowDrop(New Control() {grpHd})

    End Sub

#Region "名前付きスタイル生成処理"
    ''' <summary>
    ''' Registers the named cell styles on spd1 in a fixed order. It returns 0 only when every
    ''' AddNamedStyle call returns 0. The first non-zero return leaves the Try with iRtn still at
    ''' -255 and PO_ErrMsg holding that call's message. An exception also leaves -255, with the
    ''' exception text as the message.
    ''' </summary>
    Private Function SpdMakeNamedStyle(ByRef PO_ErrMsg As String) As Integer
        Dim iRtn As Integer = -255

        Try
            ' Cleared first so that the caller finds a message only after a failure.
            PO_ErrMsg = ""

            If SpdComm.AddNamedStyle_CheckBox(spd1, C_STYLENAME_CHK, PO_ErrMsg, True, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then Exit Try                                                                            'チェック
            If SpdComm.AddNamedStyle_Text(spd1, C_STYLENAME_TEXT, PO_ErrMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center, "") <> 0 Then Exit Try                                                                                        '文字
            If SpdComm.AddNamedStyle_Text(spd1, C_STYLENAME_TEXT_MID, PO_ErrMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center, "") <> 0 Then Exit Try                                                                           '文字(中央)
            If SpdComm.AddNamedStyle_Text(spd1, C_STYLENAME_TEXT_RIGHT, PO_ErrMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, "") <> 0 Then Exit Try                                                                         '文字(右)
            If SpdComm.AddNamedStyle_DateTime(spd1, C_STYLENAME_YMD, PO_ErrMsg, FarPoint.Win.Spread.CellType.DateTimeFormat.LongDate, True, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then Exit Try                                                '年月日
            ' The KIN style allows values up to ±99999999999 with 0 decimals, while INTEGER on the
            ' next line allows ±999999999.
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, True, PO_ErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try                                  '金額
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_INTEGER, 0, -999999999.0, 999999999.0, False, PO_ErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try                                '数量,添付№,頁№
            ' This style differs from C_STYLENAME_INTEGER in two places: the Boolean right after
            ' PO_ErrMsg is False instead of True, and LeadingZero is Yes instead of No.
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_INTEGER_HIDE_ZERO, 0, -999999999.0, 999999999.0, False, PO_ErrMsg, False, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes) <> 0 Then Exit Try  '数量,添付№,頁№

            ' The decimal places for the quantity, weight and unit-price styles come from FK01
            ' settings, not fixed values; their ranges are ±9999999, ±9999999 and ±999999999.
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, True, PO_ErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try      '数量
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_JUR, FK01.gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, True, PO_ErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try      '重量
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, True, PO_ErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try             '単価

            ' Reached only when all styles were added; any earlier Exit Try skips it.
            iRtn = 0
        Catch ex As Exception
            Dim sTrace As New System.Diagnostics.StackTrace
            Dim sFrame As System.Diagnostics.StackFrame = sTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine _
                      & sFrame.GetMethod.ReflectedType.ToString & vbNewLine _
                      & sFrame.GetMethod.Name
        Finally
        End Try

        ' A return of -255 means one of the styles was not added, and PO_ErrMsg says why.
        Return iRtn

    End Function
#End Region

End Class
