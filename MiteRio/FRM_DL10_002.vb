' Dialog that edits the print conditions held in MDL_DL10_001.m_Joken and picks four printers
' whose names are kept in the program ini file. The constructor copies m_Joken into the controls,
' fills the printer combos from the ini, then collapses the first condition group. OK validates
' the input, copies the controls back into m_Joken, saves the printers under a section named after
' the form with 002 replaced by 001, calls WriteUnyo_Kyoyu and closes with DialogResult OK. Each
' helper function returns 0 on success and -255 otherwise, and places any exception text in its
' ByRef message for the caller to show.
Imports GrapeCity.Win.Editors

Public Class FRM_DL10_002
    ''' <summary>
    ''' Full designed height of grpJoken1. It is captured before the first collapse, and DispJoken1
    ''' uses it both to restore the group and to size the shift of everything below it.
    ''' </summary>
    Dim m_Height_Joken1 As Integer
    ''' <summary>
    ''' Whether grpJoken1 is currently expanded. It starts False so that the constructor's call
    ''' collapses the group, and every later toggle passes its negation.
    ''' </summary>
    Dim m_IsDispJoken1 As Boolean = False

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim msgText As String = ""                    'MsgBoxメッセージ

        Try

            'ショートカットキー設定 
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            'コンボボックス設定
            Call FK04.FK04_SetCombo_Jigyou(True, msgText, cboJigyou)

            ' Each init step returns a negative value on failure. Exit Try then skips the
            ' remaining setup, including the collapse, and Finally shows msgText and sets
            ' DialogResult to Abort.
            If (InitControl(msgText) < 0) Then
                Exit Try
            End If

            If (InitPrinter(msgText) < 0) Then
                Exit Try
            End If

            '現在の高さを保存
            m_Height_Joken1 = grpJoken1.Height
            '共有設定は常に最小で開く
            Call DispJoken1(m_IsDispJoken1)

            Me.ActiveControl = txtJyuNoFr

        Catch ex As Exception
            ' Frame 0 is the current method, so the message is the exception text, a blank line,
            ' then the declaring type and method name. Every handler in this form builds its
            ' message the same way.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            msgText = ex.Message _
                        & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                        & vbNewLine & sf.GetMethod().Name
        Finally
            'エラーメッセージ表示
            If (msgText <> "") Then
                MessageBox.Show(msgText, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Esc and F5 act as the Cancel and OK buttons, calling their handlers with Nothing arguments.
    ''' Keys are ignored while a custom combo is dropped down or the form is disabled, so the form
    ''' neither closes nor submits while a list is open.
    ''' </summary>
    Private Sub FRM_DL10_002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '開いているコンボボックスがある場合
        If (CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True) Then
            Exit Sub
        End If

        '使用不可な場合
        If Me.Enabled = False Then
            Exit Sub
        End If

        Select Case (e.KeyCode)

            Case Keys.Escape    'ESC
                e.Handled = True
                Call Me.btnCancel_Click(Nothing, Nothing)
                Exit Sub

            Case Keys.F5        'F5
                e.Handled = True
                Call Me.btnOk_Click(Nothing, Nothing)
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' The order of steps is validation, then the m_Joken update, then the ini writes and
    ''' WriteUnyo_Kyoyu. A failure at any step keeps the dialog open, but steps already done, such
    ''' as the m_Joken update, are not undone.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim msgText As String = ""                    'MsgBoxメッセージ

        Try

            ' For a reversed range, ErrCheck shows its own message box and leaves msgText empty,
            ' so here it only stops the save without a second message.
            If (ErrCheck(msgText) < 0) Then
                Exit Try
            End If

            If (SetJoken(msgText) < 0) Then
                Exit Try
            End If

            '//起動プリンタの設定を保存
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, _
                                    Replace(Me.Name, "002", "001"), _
                                    MDL_DL10_001.m_iniKeyPrinterNm(0), _
                                    cboPrinter_Nouhin.SelectedItem.Text)
            ' Key indexes 0 to 3 pair with the same combo order that InitPrinter reads. The
            ' section name swaps 002 for 001, so a form named FRM_DL10_002 stores under
            ' FRM_DL10_001. A combo with no SelectedItem throws here; the Catch reports it, and
            ' any keys written before that point stay written.
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, _
                                    Replace(Me.Name, "002", "001"), _
                                    MDL_DL10_001.m_iniKeyPrinterNm(1), _
                                    cboPrinter_NouhinHikae.SelectedItem.Text)
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, _
                                    Replace(Me.Name, "002", "001"), _
                                    MDL_DL10_001.m_iniKeyPrinterNm(2), _
                                    cboPrinter_Syukka.SelectedItem.Text)
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, _
                                    Replace(Me.Name, "002", "001"), _
                                    MDL_DL10_001.m_iniKeyPrinterNm(3), _
                                    cboPrinter_Juryo.SelectedItem.Text)

            Call MDL_DL10_001.WriteUnyo_Kyoyu()

            ' OK is set only after every save has finished without an exception.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            msgText = ex.Message _
                        & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                        & vbNewLine & sf.GetMethod().Name
        Finally
            'エラーメッセージ表示
            If (msgText <> "") Then
                MessageBox.Show(msgText, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching m_Joken or the ini file.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Trims the free-text fields in place and reruns CdCheck on the code boxes, then checks that
    ''' each from-to range is ordered. A range is checked only when both ends are non-blank, so an
    ''' open end always passes. On a reversed range it focuses the To box, shows the message itself
    ''' and returns -255.
    ''' </summary>
    Private Function ErrCheck(ByRef PO_ErrMsg As String) As Integer
        Dim RtnInt As Integer = -255 'リターン値

        Try
            PO_ErrMsg = ""

            txtTokskTno.Text = Trim(txtTokskTno.Text)
            txtHinNm.Text = Trim(txtHinNm.Text)
            txtTekiyo.Text = Trim(txtTekiyo.Text)
            txtKenmei.Text = Trim(txtKenmei.Text)
            txtBikou.Text = Trim(txtBikou.Text)

            txtBukaCd.CdCheck()
            txtTantoCd.CdCheck()
            txtHinCd.CdCheck()
            txtInpman.CdCheck()

            '指定範囲のチェック
            If Trim(txtJyuNoFr.Text) <> "" And Trim(txtJyuNoTo.Text) <> "" Then
                ' This string comparison depends on the Validated handlers padding both numbers to
                ' width 9. Padded, "       99" sorts before "      100" because a space precedes
                ' any digit, whereas unpadded "99" would compare greater than "100".
                If txtJyuNoFr.Text > txtJyuNoTo.Text Then
                    Me.ActiveControl = txtJyuNoTo
                    MessageBox.Show("受注Noの範囲指定が不正です", "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If
            If Trim(txtDenYmdFr.Text) <> "" And Trim(txtDenYmdTo.Text) <> "" Then
                If txtDenYmdFr.Text > txtDenYmdTo.Text Then
                    Me.ActiveControl = txtDenYmdTo
                    MessageBox.Show("受注日の範囲指定が不正です", "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            RtnInt = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message _
                            & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                            & vbNewLine & sf.GetMethod().Name
        End Try

        Return RtnInt
    End Function

    ''' <summary>
    ''' プリンター初期設定
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns></returns>
    Private Function InitPrinter(ByRef PO_ErrMsg As String) As Integer
        Dim intRtn As Integer = -255 'リターン値

        Dim strBuf As String = ""

        Try

            ' Index i selects both the combo and the ini key, in the same order that btnOk writes
            ' them back.
            For i = 0 To 3

                Dim cbo As Ctl_GcColorCombo

                Select Case (i)
                    Case 0
                        cbo = cboPrinter_Nouhin
                    Case 1
                        cbo = cboPrinter_NouhinHikae
                    Case 2
                        cbo = cboPrinter_Syukka
                    Case Else
                        cbo = cboPrinter_Juryo
                End Select

                Dim strIniboxPrinter As String = ""
                Dim strSetPrinter As String = ""

                '当該機能で起動したとき設定されているか
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, _
                                        Replace(Me.Name, "002", "001"), _
                                        MDL_DL10_001.m_iniKeyPrinterNm(i), _
                                        strBuf) = 0 And strBuf <> "" Then
                    ' A stored name is used only when the read returns 0 and the buffer is
                    ' non-empty; otherwise strIniboxPrinter stays empty.
                    strIniboxPrinter = Trim(strBuf)
                End If

                'Wanプリンターが設定されていた場合にそのプリンター名を取得
                Dim wanPrinter As String = Com02_CheckWanPrinter(strIniboxPrinter, "", False)

                'コンボボックスにプリンターを設定
                Dim strPrinter() As String = FK04_GetPrinter(strSetPrinter)
                ' The printer list is fetched again for each combo. strSetPrinter, passed to
                ' FK04_GetPrinter, is the name the fallback branch selects.
                For p = 0 To strPrinter.Length - 1
                    cbo.AddList(strPrinter(p), strPrinter(p))
                Next

                'プリンターを選択する
                If (wanPrinter <> "") Then
                    ' A name returned by Com02_CheckWanPrinter takes precedence. This branch has
                    ' no first-item fallback.
                    FK04_GetComboSelectIndex(cbo, wanPrinter, True, 0, 1)
                Else
                    '違ったらデフォルトプリンター
                    Call FK04_GetComboSelectIndex(cbo, strSetPrinter, True, 0, 1)
                    '未選択だった場合
                    If cbo.SelectedIndex = -1 And cbo.Items.Count > 0 Then
                        '1個めのプリンターを選択する
                        cbo.SelectedIndex = 0
                    End If
                End If

            Next

            intRtn = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message _
                            & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                            & vbNewLine & sf.GetMethod().Name
        End Try

        Return intRtn
    End Function

    ''' <summary>
    ''' Copies m_Joken into the controls, the reverse of SetJoken. Any decimal-zero value other than
    ''' Zero or Space checks the Nasi radio, which SetJoken later stores as Nasi. CdCheck runs right
    ''' after each code text is assigned, so it acts on the loaded value.
    ''' </summary>
    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer
        Dim RtnInt As Integer = -255 'リターン値

        Try
            With MDL_DL10_001.m_Joken

                Select Case .SurInjiDecZero
                    Case MDL_DL10_001.enmInjiDecimalZero.Zero
                        radSurDecInjiZero.Checked = True
                    Case MDL_DL10_001.enmInjiDecimalZero.Space
                        radSurDecInjiSpace.Checked = True
                    Case Else
                        radSurDecInjiNasi.Checked = True
                End Select

                Select Case .TankaInjiDecZero
                    Case MDL_DL10_001.enmInjiDecimalZero.Zero
                        radTankaDecInjiZero.Checked = True
                    Case MDL_DL10_001.enmInjiDecimalZero.Space
                        radTankaDecInjiSpace.Checked = True
                    Case Else
                        radTankaDecInjiNasi.Checked = True
                End Select
                chkInji_Tanka.Checked = .Inji_Tanka
                chkInji_Kihon.Checked = .Inji_Kihon

                txtJyuNoFr.Text = .JyuNoFr
                txtJyuNoTo.Text = .JyuNoTo
                txtDenYmdFr.Text = .DenYmdFr.Trim
                txtDenYmdTo.Text = .DenYmdTo.Trim
                FK04_GetComboSelectIndex(cboJigyou, .JigyouCd, True, -1, 0)
                txtBukaCd.Text = .BukaCd : txtBukaCd.CdCheck()
                txtTantoCd.Text = .TanCd : txtTantoCd.CdCheck()
                txtTekiyo.Text = .Tekiyou_Like
                txtTokskTno.Text = .TokskTno
                txtHinCd.Text = .HinCd.Trim : txtHinCd.CdCheck()
                txtHinNm.Text = .HinNm_Like
                txtKenmei.Text = .Kenmei_Like
                txtBikou.Text = .Bikou_Like
                txtInpman.Text = .Inpman : txtInpman.CdCheck()
                chkSortTokskCd.Checked = .SortTokskCd
                chkSokudenPreviewOn.Checked = .SokudenPreviewOn

            End With

            RtnInt = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message _
                            & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                            & vbNewLine & sf.GetMethod().Name
        End Try

        Return RtnInt
    End Function

    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        Dim RtnInt As Integer = -255 'リターン値

        Try
            With MDL_DL10_001.m_Joken
                ' Select Case True takes the first checked radio in each group. It falls back to
                ' Nasi when neither Zero nor Space is checked.
                Select Case True
                    Case radSurDecInjiZero.Checked
                        .SurInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Zero
                    Case radSurDecInjiSpace.Checked
                        .SurInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Space
                    Case Else
                        .SurInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Nasi
                End Select

                Select Case True
                    Case radTankaDecInjiZero.Checked
                        .TankaInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Zero
                    Case radTankaDecInjiSpace.Checked
                        .TankaInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Space
                    Case Else
                        .TankaInjiDecZero = MDL_DL10_001.enmInjiDecimalZero.Nasi
                End Select

                .Inji_Tanka = chkInji_Tanka.Checked
                .Inji_Kihon = chkInji_Kihon.Checked

                ' The order numbers are stored untrimmed, keeping the width-9 padding from
                ' Validated, while every other text is trimmed.
                .JyuNoFr = txtJyuNoFr.Text
                .JyuNoTo = txtJyuNoTo.Text
                .DenYmdFr = txtDenYmdFr.Text.Trim
                .DenYmdTo = txtDenYmdTo.Text.Trim
                ' The Tag of the selected business combo item becomes JigyouCd. With no selected
                ' item this throws, and SetJoken returns -255 with the message.
                .JigyouCd = CStr(cboJigyou.SelectedItem.Tag).Trim
                .BukaCd = txtBukaCd.Text.Trim
                .TanCd = txtTantoCd.Text.Trim
                .Tekiyou_Like = txtTekiyo.Text.Trim
                .TokskTno = txtTokskTno.Text.Trim
                .HinCd = txtHinCd.Text.Trim
                .HinNm_Like = txtHinNm.Text.Trim
                .Kenmei_Like = txtKenmei.Text.Trim
                .Bikou_Like = txtBikou.Text.Trim
                .Inpman = txtInpman.Text.Trim
                .SortTokskCd = chkSortTokskCd.Checked
                .SokudenPreviewOn = chkSokudenPreviewOn.Checked

            End With

            RtnInt = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message _
                            & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString _
                            & vbNewLine & sf.GetMethod().Name
        End Try

        Return RtnInt
    End Function

    ''' <summary>
    ''' Right-aligns the trimmed number to width 9 so that text comparisons follow numeric order. It
    ''' then raises the To number to match when To sorts lower. An empty To is overwritten, even by
    ''' a blank From padded to nine spaces, and ErrCheck later trims such a value back to empty.
    ''' </summary>
    Private Sub txtJyuNoFr_Validated(sender As Object, e As EventArgs) Handles txtJyuNoFr.Validated
        txtJyuNoFr.Text = Trim(txtJyuNoFr.Text)
        txtJyuNoFr.Text = String.Format("{0, " & 9 & "}", txtJyuNoFr.Text)

        If txtJyuNoTo.Text < txtJyuNoFr.Text Then
            txtJyuNoTo.Text = txtJyuNoFr.Text
        End If
    End Sub

    ''' <summary>
    ''' Only pads the number. Unlike the From handler, it leaves the From box alone, so a To lower
    ''' than From is caught later by ErrCheck.
    ''' </summary>
    Private Sub txtJyuNoTo_Validated(sender As Object, e As EventArgs) Handles txtJyuNoTo.Validated
        txtJyuNoTo.Text = Trim(txtJyuNoTo.Text)
        txtJyuNoTo.Text = String.Format("{0, " & 9 & "}", txtJyuNoTo.Text)

    End Sub

    ''' <summary>
    ''' Copies From into To when the trimmed To text sorts lower than From, which includes an empty
    ''' To.
    ''' </summary>
    Private Sub txtDenYmdFr_Validated(sender As Object, e As EventArgs) Handles txtDenYmdFr.Validated
        Dim txtFr As Ctl_GcColorDate = txtDenYmdFr
        Dim txtTo As Ctl_GcColorDate = txtDenYmdTo

        If Trim(txtTo.Text) < Trim(txtFr.Text) Then
            txtTo.Text = txtFr.Text
        End If
    End Sub

    Private Sub btnKyouyu_Click(sender As Object, e As EventArgs) Handles btnKyouyu.Click
        '押下でパネルの表示非表示を切り替える
        Call DispJoken1(Not m_IsDispJoken1)
    End Sub

    ''' <summary>
    ''' 条件1の表示
    ''' </summary>
    ''' <param name="PI_IsDisp">表示/非表示</param>
    Private Sub DispJoken1(ByVal PI_IsDisp As Boolean)

        ' The shift is the full height minus the 20-high collapsed height. For example, a group
        ' 120 high moves grpJoken2 to grpJoken4 and Panel1 by 100 and resizes the form by the same
        ' amount. The moves are relative, so calls must alternate between True and False, which
        ' the constructor's initial False and the Not toggle ensure.
        Dim intJoken1Height As Integer = m_Height_Joken1 - 20
        If PI_IsDisp = True Then
            grpJoken1.Height = m_Height_Joken1
            btnKyouyu.Text = "非表示"
            Me.Height = Me.Height + intJoken1Height
            grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y + intJoken1Height)
            grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y + intJoken1Height)
            grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y + intJoken1Height)
            Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y + intJoken1Height)
            m_IsDispJoken1 = True
        Else
            grpJoken1.Height = 20
            btnKyouyu.Text = "表示"
            Me.Height = Me.Height - intJoken1Height
            grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y - intJoken1Height)
            grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y - intJoken1Height)
            grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y - intJoken1Height)
            Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y - intJoken1Height)
            m_IsDispJoken1 = False
        End If
    End Sub
End Class
