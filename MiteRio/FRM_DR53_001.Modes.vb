' Places a floating editor control over the current cell of the spread sheet spd1_Main, and
' switches the form between its key-input, history-display and quick-display modes. SetEditor
' picks the editor for m_curRow/m_curCol into m_curEditor, ResizeEditor fits it to that cell, and
' HideEditor hides it and clears the reference. FncItiranKeyDown is reached through
' ProcessDialogKey; it moves between editable cells by hiding the editor, making the target cell
' active and calling ShowEditor. The mode routines clear screen state with
' HensuuClear_On_DataInput, run an error check, copy a record from m_Rireki into the header
' labels, fill the spread and then call SubChangeMode. Each routine with a Try turns a caught
' exception into text in wR_ErrInf and shows it in a message box from its Finally block, instead
' of letting it propagate.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  SetEditor
    '  [備考/Notes]現在セルに対応するエディタを設定する
    '----------------------------------------------------------------------
    Private Sub SetEditor()
        ' Error text collected in Catch; the Finally block shows a message only when it is
        ' non-empty, so a normal run shows nothing.
        Dim wR_ErrInf As String = ""

        ' Field number and record base row filled by GetSpdFldIdx; both stay 0 when the current
        ' cell is invalid.
        Dim PW_nSpdFldNo As Integer = Nothing
        Dim PW_nSpdRowNo As Integer = Nothing

        Try

            ' Cleared first so that every path that assigns nothing, including an invalid cell or
            ' an exception, ends with no editor selected.
            m_curEditor = Nothing

            ' A negative row or column means there is no current cell; the branch is empty, so
            ' m_curEditor stays Nothing.
            If m_curRow < 0 OrElse m_curCol < 0 Then

            Else

                ' Maps the sheet cell to the field number it shows and to the record's base row;
                ' each field in m_SpdInfo.Fld adds its own row offset (Dan) to that base and has
                ' its own column (Retu).
                Call SpdComm2.GetSpdFldIdx(m_SpdInfo, m_curRow, m_curCol, PW_nSpdFldNo, PW_nSpdRowNo)

                Dim wSpdEditable As Boolean = SpdComm.GetCellState_Editable(spd1_Main, m_curRow, m_curCol)

                ' Only button fields get an editor. For fields 10, 12, 17, 19 and 21 the button
                ' appears only when the paired field in the same record holds a value above zero.
                ' Field 15 always gets btnEditor_Seibi.
                Select Case PW_nSpdFldNo

                    Case 10  'セルタイプ ボタン 

                        With m_SpdInfo.Fld(11)
                            ' Reads field 11 of the same record. For example, base row 4 with Dan
                            ' 1 and Retu 6 reads cell (5, 6); a value of 0 or less leaves the cell
                            ' without an editor.
                            If SpdComm.GetCellValue_Decimal(spd1_Main, PW_nSpdRowNo + .Dan, .Retu) > 0 Then
                                m_curEditor = btnEditor
                            End If
                        End With

                    Case 12  'セルタイプ ボタン

                        With m_SpdInfo.Fld(13)
                            ' Same rule as field 10, with field 13 as the condition.
                            If SpdComm.GetCellValue_Decimal(spd1_Main, PW_nSpdRowNo + .Dan, .Retu) > 0 Then
                                m_curEditor = btnEditor
                            End If
                        End With

                    Case 15 'セルタイプ ボタン

                        ' No condition here, so field 15 gets its own button editor whenever it is
                        ' the current field.
                        m_curEditor = btnEditor_Seibi 'Entry設定

                    Case 17             'セルタイプ ボタン

                        With m_SpdInfo.Fld(18)
                            ' Same rule, with field 18 as the condition; fields 19 and 21 below
                            ' use fields 20 and 22.
                            If SpdComm.GetCellValue_Decimal(spd1_Main, PW_nSpdRowNo + .Dan, .Retu) > 0 Then
                                m_curEditor = btnEditor
                            End If
                        End With

                    Case 19 'セルタイプ ボタン

                        With m_SpdInfo.Fld(20)
                            If SpdComm.GetCellValue_Decimal(spd1_Main, PW_nSpdRowNo + .Dan, .Retu) > 0 Then
                                m_curEditor = btnEditor
                            End If
                        End With

                    Case 21 'セルタイプ ボタン

                        With m_SpdInfo.Fld(22)
                            If SpdComm.GetCellValue_Decimal(spd1_Main, PW_nSpdRowNo + .Dan, .Retu) > 0 Then
                                m_curEditor = btnEditor
                            End If
                        End With

                    ' These fields are listed but assign nothing, so they keep m_curEditor at
                    ' Nothing.
                    Case 16, 18, 20  '金額テキスト 

                End Select

            End If

            ' m_curEditor is Nothing for invalid cells, non-button fields and buttons whose
            ' condition failed; Tag is written only when an editor was chosen.
            If (m_curEditor IsNot Nothing) Then
                ' btnEditor is shared by several fields, so the field number kept in Tag is what
                ' tells them apart later.
                m_curEditor.Tag = PW_nSpdFldNo
            End If
            ' フォーカスを移し、取得する処理はコールしたところで行う

        Catch ex As Exception
            Dim st As New StackTrace
            ' The StackTrace is created inside this method, so frame 0 names this method and its
            ' type, not necessarily where the exception was thrown.
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  ResizeEditor
    '  [備考/Notes]エディタのサイズを変更する
    '----------------------------------------------------------------------
    Private Sub ResizeEditor()
        ' Unlike its neighbours, this method has no Try block, so an exception while resizing
        ' reaches the caller.
        Dim View As Rectangle = New Rectangle

        If (m_curEditor IsNot Nothing) Then
            ' Bounds of the current cell, as returned by GetCellRectangle for spd1/spd1_Main; the
            ' editor is placed in those same coordinates.
            View = SpdComm.GetCellRectangle(spd1, spd1_Main, m_curRow, m_curCol)

            ' Buttons cover the whole cell, while any other control is inset by 2 pixels on every
            ' side. For example, a 100x20 cell at (10, 40) gives a 96x16 editor at (12, 42).
            If TypeOf (m_curEditor) Is Button Then
                With DirectCast(m_curEditor, Button)
                    .Width = View.Width
                    .Height = View.Height
                    .Left = View.Left
                    .Top = View.Top
                End With
            Else
                With DirectCast(m_curEditor, Control)
                    .Width = View.Width - 4
                    .Height = View.Height - 4
                    .Left = View.Left + 2
                    .Top = View.Top + 2
                End With
            End If
        End If

    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  HideEditor
    '  [備考/Notes]エディタを非表示にし、メモリを開放する
    '----------------------------------------------------------------------
    Private Sub HideEditor(Optional ByVal PI_SpdFocus As Boolean = True)

        Dim wR_ErrInf As String = ""

        Try

            ' Nothing to hide. Leaving through Exit Sub still runs Finally, which shows nothing
            ' because wR_ErrInf is empty.
            If (m_curEditor Is Nothing) Then
                Exit Sub
            End If

            'エディタ非表示
            m_curEditor.Hide()
            ' With the default True, focus returns to the spread so that keyboard input keeps
            ' going to the sheet; passing False leaves focus where it is.
            If PI_SpdFocus Then
                spd1.Focus()
            End If

            ' Clearing the reference marks that no editor is open; SetEditor and ResizeEditor test
            ' it for Nothing.
            m_curEditor = Nothing

        Catch ex As Exception
            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  ProcessDialogKey
    '  [備考/Notes]Buttonのボタン操作
    '----------------------------------------------------------------------
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' True means the key was consumed here and the base class's dialog-key handling, such as
        ' Tab navigation, does not run.
        Dim wR_Ret As Boolean

        ' There are three cases: the shared btnEditor button, a non-Button control whose name has
        ' "Editor" at characters 4 to 9, and everything else, which goes straight to the base
        ' class.
        If TypeOf Me.ActiveControl Is Button Then
            '******  ボタン上の操作
            If DirectCast(Me.ActiveControl, Button).Name = "btnEditor" Then
                ' A KeyEventArgs is built from keyData, so the same handler used for KeyDown
                ' events can process the dialog key.
                Dim Ke As New KeyEventArgs(keyData)
                ' FncItiranKeyDown returns e.Handled, so True means it already moved to another
                ' cell. Arrows and Enter that found no new cell fall through to the Tab check and
                ' then to the base class.
                If FncItiranKeyDown(Me.ActiveControl, Ke) Then
                    '******  FncItiranKeyDown()でKeyDown時の処理も行っている
                    wR_Ret = True

                ElseIf keyData = Keys.Tab Then
                    '******  Tabなら、次に行く操作
                    SelectNextControl(spd1, True, True, True, True)
                    ' Tab is taken over: SelectNextControl starts from spd1 and moves forward
                    ' through tab-stop controls, nested ones included, wrapping at the end, rather
                    ' than starting from the button itself.
                    wR_Ret = True

                Else
                    wR_Ret = MyBase.ProcessDialogKey(keyData)

                End If
            Else
                ' Buttons other than btnEditor get default handling, Tab included.
                wR_Ret = MyBase.ProcessDialogKey(keyData)
            End If
        ElseIf Mid(Me.ActiveControl.Name, 4, 6) = "Editor" Then
            ' Mid is 1-based, so a name such as "txtEditor1" matches, because characters 4 to 9
            ' are "Editor". Here only Tab is intercepted.
            If keyData = Keys.Tab Then
                '******  Tabは、何を行っても有効
                SelectNextControl(spd1, True, True, True, True)
                wR_Ret = True
            Else
                wR_Ret = MyBase.ProcessDialogKey(keyData)
            End If
        Else
            wR_Ret = MyBase.ProcessDialogKey(keyData)
        End If

        Return wR_Ret

    End Function

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  FncItiranKeyDown
    '----------------------------------------------------------------------
    Private Function FncItiranKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) As Boolean
        Dim wR_ErrInf As String = ""

        ' Target cell returned by SearchNextCell; it is compared with m_curRow/m_curCol to tell
        ' whether a move is possible.
        Dim wRetRow, wRetCol As Integer

        Try

            ' While a custom drop-down on the sender is open, its list owns the keys. Exit Try
            ' skips all navigation and returns e.Handled unchanged.
            If CtlDef.GetCustomControlIsDroppedDown(sender) Then
                Exit Try
            End If

            Select Case e.KeyCode
                Case Keys.Enter
                    ' Only a bare Enter navigates; with Ctrl, Alt or Shift the key is left alone.
                    If Not e.Control AndAlso Not e.Alt AndAlso Not e.Shift Then
                        '******  現在の位置のリストに対するKey操作動作
                        '******  次のEntry可能セルを探す
                        SpdComm2.SearchNextCell(m_SpdInfo, spd1_Main, m_curRow, m_curCol, SpdComm2.SearchDirection.NextEditableNoSkip, wRetRow, wRetCol)
                        ' If the search returns the same cell there is nowhere to go, and
                        ' e.Handled stays False so the key continues to normal processing.
                        If (wRetRow <> m_curRow OrElse wRetCol <> m_curCol) Then
                            e.Handled = True

                            '編集エリアを非表示にする
                            HideEditor()

                            ' HideEditor runs before SetActiveCell. It hides the old editor,
                            ' focuses spd1 and clears m_curEditor, so ShowEditor starts with no
                            ' editor open for the new cell.
                            spd1_Main.SetActiveCell(wRetRow, wRetCol)
                            ' Enter passes True as the last ShowEditor argument, while the four
                            ' arrow keys below pass False.
                            ShowEditor(wRetRow, wRetCol, True, True)
                        End If
                    End If
                Case Keys.Up
                    If Not e.Control AndAlso Not e.Alt AndAlso Not e.Shift Then
                        ' Row 0 is the top edge, so Up does nothing there and the search is not
                        ' run.
                        If m_curRow <> 0 Then
                            '******  次のEntry可能セルを探す
                            SpdComm2.SearchNextCell(m_SpdInfo, spd1_Main, m_curRow, m_curCol, SpdComm2.SearchDirection.Up, wRetRow, wRetCol)
                            If (wRetRow <> m_curRow OrElse wRetCol <> m_curCol) Then
                                e.Handled = True

                                '編集エリアを非表示にする
                                HideEditor()

                                spd1_Main.SetActiveCell(wRetRow, wRetCol)
                                ShowEditor(wRetRow, wRetCol, True, False)
                            End If
                        End If
                    End If

                Case Keys.Down
                    If Not e.Control AndAlso Not e.Alt AndAlso Not e.Shift Then
                        ' Down stops at RowCount - 1; for example, with 12 rows the search is
                        ' skipped on row 11.
                        If m_curRow <> spd1_Main.RowCount - 1 Then
                            '******  次のEntry可能セルを探す
                            SpdComm2.SearchNextCell(m_SpdInfo, spd1_Main, m_curRow, m_curCol, SpdComm2.SearchDirection.Down, wRetRow, wRetCol)
                            If (wRetRow <> m_curRow OrElse wRetCol <> m_curCol) Then
                                e.Handled = True

                                '編集エリアを非表示にする
                                HideEditor()

                                spd1_Main.SetActiveCell(wRetRow, wRetCol)
                                ShowEditor(wRetRow, wRetCol, True, False)
                            End If
                        End If
                    End If
                Case Keys.Left
                    If Not e.Control AndAlso Not e.Alt AndAlso Not e.Shift Then
                        ' Left only leaves a cell that is not in column 0.
                        If (m_curCol <> 0) Then
                            '******  左端ではない
                            If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                                With DirectCast(sender, GrapeCity.Win.Editors.GcTextBox)
                                    If .ReadOnly _
                                        OrElse (.SelectionStart = 0 And .SelectionLength = 0) Then
                                    Else
                                        Exit Try
                                    End If
                                End With
                            ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                                With DirectCast(sender, GrapeCity.Win.Editors.GcNumber)
                                    If .ReadOnly _
                                        OrElse (.SelectionStart = 0 And .SelectionLength = 0) Then
                                    Else
                                        Exit Try
                                    End If
                                End With
                            End If
                            '******  次のEntry可能セルを探す
                            SpdComm2.SearchNextCell(m_SpdInfo, spd1_Main, m_curRow, m_curCol, SpdComm2.SearchDirection.Left, wRetRow, wRetCol)
                            ' Senders that are neither GcTextBox nor GcNumber, such as the button
                            ' editor, reach this search without any caret check.
                            If (wRetRow <> m_curRow OrElse wRetCol <> m_curCol) Then
                                e.Handled = True

                                '編集エリアを非表示にする
                                HideEditor()

                                spd1_Main.SetActiveCell(wRetRow, wRetCol)
                                ShowEditor(wRetRow, wRetCol, True, False)
                            End If
                        End If
                    End If

                Case Keys.Right
                    If Not e.Control AndAlso Not e.Alt AndAlso Not e.Shift Then
                        ' The right edge comes from ColCnt_Dsp - 1 in the field layout, not from
                        ' the sheet's column count; for example, with 8 displayed columns Right
                        ' stops at column 7.
                        If (m_curCol <> m_SpdInfo.ColCnt_Dsp - 1) Then
                            '******  右端ではない
                            If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                                With DirectCast(sender, GrapeCity.Win.Editors.GcTextBox)
                                    If .ReadOnly _
                                        OrElse (.SelectionStart = .Text.Length And .SelectionLength = 0) Then
                                    Else
                                        Exit Try
                                    End If
                                End With
                            ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                                With DirectCast(sender, GrapeCity.Win.Editors.GcNumber)
                                    If .ReadOnly _
                                        OrElse (.SelectionStart = .Text.Length And .SelectionLength = 0) Then
                                    Else
                                        Exit Try
                                    End If
                                End With
                            End If
                            '******  次のEntry可能セルを探す
                            SpdComm2.SearchNextCell(m_SpdInfo, spd1_Main, m_curRow, m_curCol, SpdComm2.SearchDirection.Right, wRetRow, wRetCol)
                            If (wRetRow <> m_curRow OrElse wRetCol <> m_curCol) Then
                                e.Handled = True

                                '編集エリアを非表示にする
                                HideEditor()

                                spd1_Main.SetActiveCell(wRetRow, wRetCol)
                                ShowEditor(wRetRow, wRetCol, True, False)
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' Returned on every path, including Exit Try and exceptions, so the caller sees whether a
        ' branch above set e.Handled while moving to another cell.
        Return e.Handled

    End Function

    ''' <summary>
    ''' 説明テキスト表示処理
    ''' </summary>
    Private Sub ShowSetumei(ByVal PI_CtrlName As String, Optional ByVal PI_Row As Integer = -1, Optional ByVal PI_Col As Integer = -1)

        ' Cleared first, so any control name not listed below, and the buttons marked as not run,
        ' leave the help label empty.
        lblSetumei.Text = ""    '変数初期化

        ' PI_CtrlName is matched against control Name values, so renaming a control in the
        ' designer drops its help text without any error.
        Select Case PI_CtrlName
            Case txtDenNo.Name                      '伝票No
                lblSetumei.Text = "【伝票No】対象の伝票Noを入力します"
            Case btnMemo.Name                       'メモ表示
                lblSetumei.Text = "【メモ表示】メモ入力の内容を表示します"
            Case spd1.Name                          '明細
                lblSetumei.Text = "【明細情報】明細の内容を表示しています。表示しきれていない列や行がある場合は、矢印キー等でスクロールします"

            Case btnMoveFirst.Name                  '先頭に移動ボタン
                lblSetumei.Text = "【先頭に移動】最初の履歴データに移動します。ショートカットキーは Ctrl＋↑ です"
            Case btnMovePrevious.Name               '前に移動ボタン
                lblSetumei.Text = "【前に移動】一つ前の履歴データに移動します。ショートカットキーは Ctrl＋← です"
            Case btnMoveNext.Name                   '次に移動ボタン
                lblSetumei.Text = "【次に移動】一つ後の履歴データに移動します。ショートカットキーは Ctrl＋→ です"
            Case btnMoveLast.Name                   '最終に移動ボタン
                lblSetumei.Text = "【最終に移動】最後の履歴データに移動します。ショートカットキーは Ctrl＋↓ です"

            Case btnF5.Name
                '実行はしない

            Case btnF6.Name 'F6 取消
                lblSetumei.Text = "【取消】伝票指定に戻ります"

            Case btnF7.Name '前頁
                '実行はしない
            Case btnF8.Name '次頁
                '実行はしない
            Case btnF9.Name
                '実行はしない
            Case btnF10.Name
                '実行はしない
            Case btnF11.Name
                '実行はしない
            Case btnF12.Name '終了

                lblSetumei.Text = "【終了】この画面を終了します"
        End Select
    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  SubModeKeyInp
    '  [備考/Notes] KeyInpモードに変更
    '----------------------------------------------------------------------
    Private Sub SubModeKeyInp()

        Dim wR_ErrInf As String = ""            'エラー情報

        Dim wCtrlToFocus As Control = Nothing   'フォーカス移動先のコントロール

        Try

            ' Resets the slip number and every header value shown from the previous record, so key
            ' input starts from an empty header.
            txtDenNo.Text = ""                  '伝票No
            ' Modified is reset after the text is cleared, so the empty box is not treated as a
            ' user change.
            txtDenNo.Modified = False
            ' Data number 0 is kept for the key-input state; SubModeQuickDsp sets it from its
            ' argument.
            m_nDataNo = 0                       'データNo
            lblHenkYmd.Text = ""                '変更日付
            '2011/10/21 取消時は得意先表示は全てクリアする
            lblTokskCd.Text = ""                '得意先コード
            lblTokskNm1.Text = ""               '得意先名1
            lblTokskNm2.Text = ""               '得意先名2
            ' The customer state held in m_Toksk is reset together with the customer labels.
            m_Toksk.Initialize(False)
            lblSimeType.Text = ""               '都度

            lblGenbaCd.Text = ""                '現場コード
            lblGenbaNm1.Text = ""               '現場名1
            lblGenbaNm2.Text = ""               '現場名2

            ' The focus target is only recorded here; it is applied in Finally, after the mode
            ' change.
            wCtrlToFocus = txtDenNo             'フォーカス
            SubChangeMode(MyMode.KeyInp)        'モード切り替え

        Catch ex As Exception

            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name

        Finally
            ' The inner Try swallows focus errors, so the error message below is still shown.
            Try
                ' Finally shows the form and sets focus even after an exception. If txtDenNo is
                ' disabled, focus goes to the next tab stop after pnlKey, and ActiveControl is
                ' then focused explicitly.
                Me.Show()
                If wCtrlToFocus IsNot Nothing AndAlso wCtrlToFocus.Enabled = True Then
                    wCtrlToFocus.Focus()
                Else
                    SelectNextControl(pnlKey, True, True, True, True)
                    Me.ActiveControl.Focus()
                End If
                wCtrlToFocus = Nothing
            Catch ex As Exception
            End Try

            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  SubModeRirekiDsp
    '  [備考/Notes] RirekiDspモードに変更
    '----------------------------------------------------------------------
    Private Sub SubModeRirekiDsp()

        Dim wR_ErrInf As String = ""            'エラー情報

        Dim wCtrlToFocus As Control = Nothing   'フォーカス移動先のコントロール

        Try
            ' The operation log is written before any check, using the slip number and customer
            ' code as they are on screen at that moment.
            FK01.FK01_WriteOpeLog("表示", "伝票No: " & txtDenNo.Text & ", " & "得意先コード: " & lblTokskCd.Text)
            ' The form is disabled during the load so no input arrives mid-update; Finally
            ' re-enables it on every path, including each Exit Sub.
            Me.Enabled = False

            '画面上の情報をクリアする
            HensuuClear_On_DataInput()

            'エラーチェック
            If ErrCheck_1(wCtrlToFocus, wR_ErrInf) <> 0 Then
                ' ErrCheck_1 supplies both the error text and the control to focus. Exiting here
                ' still runs Finally, which focuses that control and shows the message; the mode
                ' is not changed.
                Exit Sub
            End If

            'データを画面に設定する
            With m_Rireki(m_nRirekiPos)
                ' The header is read from m_Rireki at m_nRirekiPos, which HensuuClear_On_DataInput
                ' reset to 0 after clearing the list. The list must therefore hold that entry once
                ' ErrCheck_1 returns 0.
                lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)  '変更日付
                lblTokskCd.Text = .TOKSK_CD                      '取引先コード
                lblTokskNm1.Text = .TOKSK_NM1                    '取引先名1
                lblTokskNm2.Text = .TOKSK_NM2                    '取引先名2
                ' The Tudo closing type shows "都度"; any other value shows "月締".
                lblSimeType.Text = If(.SIME_TYPE = [FKDef].genmSimeType.Tudo, "都度", "月締") '都度

                lblGenbaCd.Text = .GENBA_CD                      '現場コード
                lblGenbaNm1.Text = .GENBA_NM1                    '現場名1
                lblGenbaNm2.Text = .GENBA_NM2                    '現場名2
            End With

            ' Shows the number of history records; lblNotice is hidden on every load.
            lblRirekiCnt.Text = m_Rireki.Count          '履歴件数
            lblNotice.Visible = False  '履歴注意点

            'スプレッドの更新＆中データの取得
            If RefreshRireki(wR_ErrInf) <> 0 Then
                ' RefreshRireki updates the spread. On a non-zero result the mode stays as it was,
                ' and Finally shows wR_ErrInf.
                Exit Sub
            End If

            'モード切り替え
            SubChangeMode(MyMode.RirekiDsp)

            ' On success focus goes to the previous-record button; the fallback is the next tab
            ' stop after pnlHd.
            wCtrlToFocus = btnMovePrevious

        Catch ex As Exception

            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name

        Finally
            Me.Enabled = True

            Try
                If wCtrlToFocus IsNot Nothing AndAlso wCtrlToFocus.Enabled = True Then
                    wCtrlToFocus.Focus()
                Else
                    SelectNextControl(pnlHd, True, True, True, True)
                    Me.ActiveControl.Focus()
                End If
                wCtrlToFocus = Nothing
            Catch ex As Exception
            End Try

            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  SubModeQuickDsp
    '  [備考/Notes] QuickDspモードに変更
    '----------------------------------------------------------------------
    Private Sub SubModeQuickDsp(ByVal PI_DataNo As Integer)

        Dim wR_ErrInf As String = ""            'エラー情報

        Dim wCtrlToFocus As Control = Nothing   'フォーカス移動先のコントロール
        ' Set only after SubChangeMode(QuickDsp) has run; Finally uses it to switch to InitErr
        ' after any early exit or exception.
        Dim wSubChg As Boolean = False          'モード移動のフラグ

        Try
            Me.Enabled = False

            '画面上の情報をクリアする
            HensuuClear_On_DataInput()

            ' Stored before ErrCheck_QuickDsp runs, so the number is already in place during the
            ' check.
            m_nDataNo = PI_DataNo               'データNo

            'エラーチェック
            If ErrCheck_QuickDsp(wR_ErrInf) <> 0 Then
                Exit Sub
            End If

            'データを画面に設定する
            With m_Rireki(0)
                ' Quick display always uses the first entry, m_Rireki(0), whereas SubModeRirekiDsp
                ' uses m_nRirekiPos. The slip number box is filled from the record's KENSYU_NO.
                txtDenNo.Text = .KENSYU_NO              '伝票No
                lblHenkYmd.Text = Com06.Com06_DayFmt(.HENK_YMD)  '変更日付
                lblTokskCd.Text = .TOKSK_CD             '取引先コード
                lblTokskNm1.Text = .TOKSK_NM1           '取引先名1
                lblTokskNm2.Text = .TOKSK_NM2           '取引先名2
                lblSimeType.Text = If(.SIME_TYPE = [FKDef].genmSimeType.Tudo, "都度", "月締") '都度

                lblGenbaCd.Text = .GENBA_CD             '現場コード
                lblGenbaNm1.Text = .GENBA_NM1           '現場名1
                lblGenbaNm2.Text = .GENBA_NM2           '現場名2
            End With
            With m_Rireki(0)

                ' Overwrites the text set a few lines above, so the date shown is the SLASH_YMD
                ' form from ToYMDFormat.
                lblHenkYmd.Text = Com06.ToYMDFormat(.HENK_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD)  '変更日付
                lblSoukoCd.Text = .SOUKO_CD             '倉庫コード
                lblSoukoRm.Text = .SOUKO_RM             '倉庫名（参照用）
                lblKensyuYmd.Text = Com06.ToYMDFormat(.KENSYU_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) '検収日付
                lblLeaseEndYmd.Text = Com06.ToYMDFormat(.LEASE_END_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) 'リース終了日付
                lblTanCd.Text = .TAN_CD                 '担当者コード
                lblTanRm.Text = .TAN_RM                 '担当者名（参照用）
                lblJigyouRm.Text = .JIGYOU_RM           '事業場名（参照用）

                lblHan1HinCd.Text = .HANBAI_1_HIN_CD    '汎用品番コード
                lblHan1HinNm.Text = .HANBAI_1_HIN_NM1   '汎用品番1（参照用）
                lblHan1Bikou.Text = .HANBAI_1_BIKOU     '備考
                lblHan1Sirsk.Text = .HANBAI_1_SIRSK_RM  '仕入先名（参照用）

                ' Quantities go through SetNumericLabelText_Sur; both the unit price and the cost
                ' unit price go through SetNumericLabelText_Tanka.
                SetNumericLabelText_Sur(lblHan1Sur, .HANBAI_1_SUR)  '汎用検収数量
                SetNumericLabelText_Tanka(lblHan1Tanka, .HANBAI_1_TANKA)    '単価
                SetNumericLabelText_Tanka(lblHan1GenTanka, .HANBAI_1_GENTANKA)  '原単価

                lblHan2HinCd.Text = .HANBAI_2_HIN_CD    '汎用品番コード
                lblHan2HinNm.Text = .HANBAI_2_HIN_NM1   '汎用品番1（参照用）
                lblHan2Bikou.Text = .HANBAI_2_BIKOU     '備考
                lblHan2Sirsk.Text = .HANBAI_2_SIRSK_RM  '仕入先名（参照用）

                SetNumericLabelText_Sur(lblHan2Sur, .HANBAI_2_SUR)  '汎用検収数量
                SetNumericLabelText_Tanka(lblHan2Tanka, .HANBAI_2_TANKA)    '単価
                SetNumericLabelText_Tanka(lblHan2GenTanka, .HANBAI_2_GENTANKA)  '原単価

                lblHan3HinCd.Text = .HANBAI_3_HIN_CD    '汎用品番コード
                lblHan3HinNm.Text = .HANBAI_3_HIN_NM1   '汎用品番1（参照用）
                lblHan3Bikou.Text = .HANBAI_3_BIKOU     '備考
                lblHan3Sirsk.Text = .HANBAI_3_SIRSK_RM  '仕入先名（参照用）

                SetNumericLabelText_Sur(lblHan3Sur, .HANBAI_3_SUR)  '汎用検収数量
                SetNumericLabelText_Tanka(lblHan3Tanka, .HANBAI_3_TANKA)    '単価
                SetNumericLabelText_Tanka(lblHan3GenTanka, .HANBAI_3_GENTANKA)  '原単価

                '2013/02/14 メモ項目追加 -- Start ----------------------------------
                g_sMemo = .MEMO     'メモ
                'メモのボタン表示の設定
                If .MEMO.Trim() = "" Then
                    ' A memo that is empty or only spaces counts as none; for example, "  " shows
                    ' "メモ 無".
                    btnMemo.Text = "メモ 無"
                Else
                    btnMemo.Text = "メモ 有"
                End If
                'メモのラベル表示
                lblMemo.Text = .MEMO
                '2013/02/14 メモ項目追加 --   End  ----------------------------------
            End With

            'スプレッドの更新＆中データの取得
            If SetSpdFromList(m_Rireki(0).Bd, wR_ErrInf) <> 0 Then
                ' The detail rows come from the Bd member of the same first record.
                Exit Sub
            End If

            'モード切り替え
            SubChangeMode(MyMode.QuickDsp)

            ' F12 gets focus after a successful load.
            wCtrlToFocus = btnF12
            wSubChg = True

        Catch ex As Exception

            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name

        Finally

            If wSubChg = False Then
                ' Any path that did not reach the mode switch, including a failed
                ' ErrCheck_QuickDsp or SetSpdFromList, leaves the form in InitErr mode.
                SubChangeMode(MyMode.InitErr)
            End If
            Me.Enabled = True
            ' Show runs after Enabled is restored, so the form is visible and usable before focus
            ' is set.
            Me.Show()
            Try
                If wCtrlToFocus IsNot Nothing AndAlso wCtrlToFocus.Enabled = True Then
                    wCtrlToFocus.Focus()
                Else
                    SelectNextControl(pnlHd, True, True, True, True)
                    Me.ActiveControl.Focus()
                End If
                wCtrlToFocus = Nothing
            Catch ex As Exception
            End Try

            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  SubModeInit
    '----------------------------------------------------------------------
    Private Sub SubModeInit()

        Dim wR_ErrInf As String = ""

        Try
            ' Only RirekiDsp has an action here: it returns to key input and focuses the slip
            ' number box. Every other mode does nothing.
            Select Case m_Mode

                Case MyMode.RirekiDsp
                    SubChangeMode(MyMode.KeyInp)
                    txtDenNo.Focus()
                    If m_bAutoDenpyoBox = True Then
                        ' When m_bAutoDenpyoBox is set, an F4 key press is simulated by calling
                        ' the txtDenNo KeyDown handler directly with a new KeyEventArgs.
                        txtDenNo_KeyDown(txtDenNo, New KeyEventArgs(Keys.F4))
                    End If

                Case Else
                    'なし
            End Select

        Catch ex As Exception
            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    '----------------------------------------------------------------------
    '  [処理概要/Process categories]  HensuuClear_On_DataInput
    '----------------------------------------------------------------------
    Private Sub HensuuClear_On_DataInput()

        Dim wR_ErrInf As String = ""       'エラー情報

        Try
            '表示の初期化
            spd1_Main.RowCount = 0          'スプレッド
            m_Rireki.Clear()                '履歴データ
            m_nRirekiPos = 0                '履歴位置
            lblRirekiPos.Text = ""          '履歴位置（表示用）
            lblRirekiCnt.Text = ""          '履歴件数
            lblInpManRm.Text = ""           '最終更新社員情報名
            lblMntYmd.Text = ""             '最終更新日付
            ' Each last-update label is emptied here and filled again only by a later successful
            ' load.
            lblLogFl.Text = ""              '管理者モードフラグ
            lblMntPgId.Text = ""            '最終更新プログラムID
            lblMntPcNm.Text = ""            '最終更新コンピュータ名

        Catch ex As Exception
            Dim st As New StackTrace
            wR_ErrInf = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If wR_ErrInf <> "" Then
                MessageBox.Show(wR_ErrInf, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

End Class
