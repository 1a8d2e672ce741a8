' Runs a single form for entering and printing a pickup document (引取書). The constructor restores
' the window size and position and the preview setting from the program's ini file, clears the
' input fields and hides pnl1. Load then shows the panel through SubChangeMode. The customer code
' and site code boxes fill their name and address labels from the shared records gusrFK02_Toksk
' and gusrFK02_Genba, either by validation or by a picker opened with Enter, Space, a full-width
' space, F4 or the dropdown button. F10 checks the inputs, copies them into MDL_DL13_001.m_Joken
' and calls MDL_DL13_001.PrintJikko_DL13. FormClosing writes the window and print settings back to
' the ini file.
Imports System.Windows.Forms
Imports MiteRio.Com07
Imports MiteRio.Ctl_GcColor
Imports MiteRio.Ctl_GcColor.ColorKbn
Imports MiteRio.CtlDef
Imports MiteRio.FK02
Imports MiteRio.FKDef
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Public Class FRM_DL13_001
    '***********************************************************************
    '* システム名    : Ｆ＠COMPASS 
    '* サブシステム名: 引取書画面
    '* プログラム名  : FRM_DL13_001
    '* 作成日付      : 2021/11/10
    '* 変更履歴      : 
    '***********************************************************************
    Private Enum MyMode As Integer
        ''' <summary>
        ''' Set by Load when the active-program update reports an error or an exception occurs;
        ''' SubChangeMode then hides pnl1 and disables every function button.
        ''' </summary>
        InitErr                 '0:初期起動エラー時モード
        Init                    '1:初期画面起動時用モード
    End Enum
    '
    ' 変数宣言
    '
    Private m_mode As MyMode                          '画面モード
    ''' <summary>
    ''' Copy of gusrFK02_Toksk taken after each customer lookup. txtGenbaCd_Validating reads its
    ''' GOTANTOU to refill lblGotantou when no site is selected.
    ''' </summary>
    Private m_usrToksk As gtypToksk_Rec
    ''' <summary>
    ''' Passed to the picker-style customer searches. It is set in the constructor only when
    ''' FK01.gunyKNSK_INIT_JIGYOU equals LoginJigyou; otherwise it stays "".
    ''' </summary>
    Private m_sKnskInitJigyouCd As String = ""

    'Spreadのスタイル名称
    Private Const C_STYLENAME_TEXT = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT = "styTextRight"
    Private Const C_STYLENAME_TEXT_CENTER = "styTextCenter"
    Private Const C_STYLENAME_CURRENCY = "styCurrencyTextCnter"

    '''********************************************************************************
    ''' <summary>
    ''' 機能      : 初期処理
    ''' </summary>
    '''--------------------------------------------------------------------------------
    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' strYYYYMMDD is reused as the output buffer for every ini read below, not only for dates,
        ' so each read overwrites the previous value.
        Dim strMain As String = ""
        Dim strYYYYMMDD As String = ""

        Try

            '画面タイトルの取得
            Me.Text = lblFrmTitle.Text                           'タイトル設定

            ' Hidden until Load calls SubChangeMode(Init), so the fields are not drawn before the
            ' form has its restored size.
            pnl1.Visible = False                                    '初始表示時应用此方法画面会闪烁
            pnl1.Dock = DockStyle.Fill

            '画面位置とサイズの復元
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", strYYYYMMDD) = 0 And strYYYYMMDD <> "" Then
                ' WindowState is saved by FormClosing as CInt of the enum, and CStr of the enum
                ' gives the same number, so the two can be compared as strings. A saved Minimized
                ' state skips the size and position restore, and the form opens with its designer
                ' size.
                If strYYYYMMDD = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf strYYYYMMDD <> CStr(FormWindowState.Minimized) Then
                    ' Each key is applied on its own, so a missing key leaves only that property
                    ' at its default. A non-numeric value makes CInt throw, which lands in the
                    ' Catch and sets DialogResult to Abort.
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", strYYYYMMDD) = 0 And strYYYYMMDD <> "" Then
                        Me.Width = CInt(strYYYYMMDD)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", strYYYYMMDD) = 0 And strYYYYMMDD <> "" Then
                        Me.Height = CInt(strYYYYMMDD)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", strYYYYMMDD) = 0 And strYYYYMMDD <> "" Then
                        Me.Top = CInt(strYYYYMMDD)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", strYYYYMMDD) = 0 And strYYYYMMDD <> "" Then
                        Me.Left = CInt(strYYYYMMDD)
                    End If
                End If
            End If

            '************************************************************************************
            '===印刷プレビュー
            chkPreview.Checked = True
            ' The return value is ignored. Preview stays checked unless the stored value is
            ' exactly "0", so a missing key or any other text keeps it on.
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strYYYYMMDD)
            If strYYYYMMDD = "0" Then chkPreview.Checked = False


            '************************************************************************************
            MDL_DL13_001.m_chkInsatuOn(0) = m_chkInsatuSei
            ' Slots 0 and 1 of m_chkInsatuOn now point at the two output check boxes. SubF10Syori
            ' refuses to print when neither of them is checked.
            MDL_DL13_001.m_chkInsatuOn(1) = m_chkInsatuHikae

            ''検索条件の初期化
            MDL_DL13_001.m_Joken.Initialize()

            ''印刷設定の取得
            MDL_DL13_001.ReadIni_DL13()

            '初期起動時は入力フィールドを全て非表示にし、システムボタンも非表示にする
            pnl1.SendToBack()                                       'パネルを最背面へ
            ' Docked controls are laid out from the back of the z-order forward. Sending pnlFoot
            ' and pnlTitle behind pnl1 lets them take their edges first, and the Fill panel pnl1
            ' gets the space left between them.
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            '検索条件画面が起動した条件画面の事業所が一番上に来る
            If FK01.gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                ' Only under the login-office setting does the picker start from the office in
                ' FK01.gstrInpJigyou.
                m_sKnskInitJigyouCd = FK01.gstrInpJigyou
            End If

            txtTokskCd.Format = FK01.gusrEditerCharSet_MstCd.Format
            ' txtTokskCd and txtGenbaCd share the master-code format but have different lengths:
            ' 14 here and 6 for the site code.
            txtTokskCd.MaxLength = 14
            txtTokskCd.Text = ""
            lblTokskNm1_2.Text = ""
            txtTokskNm1.Text = ""
            txtTokskNm1.MaxLength = 100
            txtTokskNm2.Text = ""
            txtTokskNm2.MaxLength = 100

            txtGenbaCd.Format = FK01.gusrEditerCharSet_MstCd.Format
            ' Matches the PadLeft(6, "0"c) applied to numeric site codes, so a padded code always
            ' fits the box.
            txtGenbaCd.MaxLength = 6
            txtGenbaCd.Text = ""
            lblGenbaRm.Text = ""
            lblGenbaNm1.Text = ""
            lblGenbaNm2.Text = ""
            lblGenbaPostNo.Text = ""
            lblGenbaAdr1.Text = ""
            lblGenbaAdr2.Text = ""
            lblGenbaTel.Text = ""

            lblGotantou.Text = ""

            txtTanCd.Text = ""
            lblTanRm.Text = ""

            ' Defaults the pickup date to today, for example "20240315". InvariantInfo keeps the
            ' Gregorian year and ASCII digits whatever the user's culture or calendar is.
            txtHiktoriYmd.Text = Now.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            txtKibouTime.Text = ""
            txtMemo1.Text = ""
            txtMemo2.Text = ""
            txtMemo3.Text = ""
            txtMemo4.Text = ""

        Catch ex As Exception
            ' Frame 0 of a fresh StackTrace is the constructor itself, so the message names this
            ' class and method rather than the place where the exception was raised.
            Dim objTrace As New StackTrace()
            strMain = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name

        Finally
            If strMain <> "" Then
                MessageBox.Show(strMain, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort marks a failed construction for the caller. Nothing below the failing step
                ' has run, so fields may be only partly cleared.
                Me.DialogResult = DialogResult.Abort
            End If
        End Try

    End Sub
    '''********************************************************************************
    ''' <summary>
    ''' 機能      : 画面ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '''--------------------------------------------------------------------------------
    Private Sub FRM_DL13_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Filled either by FK01_UpdateActivePG or by the Catch; a non-empty value at Finally shows
        ' it and switches to InitErr.
        Dim strMsg As String = ""

        Try
            'アクティブPG更新
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strMsg) < 0 Then
                ' If the call returns a negative value but leaves strMsg empty, the Finally does
                ' nothing: no mode is set and pnl1 stays hidden.
                Exit Sub
            End If

            'AllowDrop設定
            InitChildCtrlAllowDrop(Panel1)

            ''フォームイベント、コントロールのDropDownButtonのイベントをキャンセルするためショートカットキーイベント
            'foucusを合わせてるか合わせてないか区別できない為、CtlDef.SetShortcuts（）を用いて作成する
            SetShortcuts(Me, GcShortcut1, New String() {"txtTokskCd", "txtGenbaCd"}, True)

            ' Must run after SetShortcuts so that the initial focus on txtTokskCd is set once the
            ' shortcut handling is in place.
            SubChangeMode(MyMode.Init)

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Any error during load leaves pnl1 hidden and all function buttons OutOfUse,
                ' including F10.
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

    End Sub

    '''********************************************************************************
    ''' <summary>
    ''' 機能      : 終了前処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub FRM_DL13_001_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '画面位置とサイズの退避
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CInt(Me.WindowState))
        ' Width, Height, Top and Left are saved even when maximized. The constructor ignores them
        ' in that case and restores only the maximized state.
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)

        '===印刷プレビュー
        If chkPreview.Checked = True Then
            ' "1" and "0" are the only values written. The constructor treats only "0" as
            ' unchecked.
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If

        ''印刷設定の退避
        MDL_DL13_001.WriteIni_DL13()

    End Sub

    '''********************************************************************************
    ''' <summary>
    ''' 機能      : ショートカットキーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub FRM_DL13_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        '================================================================
        'フォームイベント、コントロールのDropDownButtonのイベントをキャンセルする場合
        'http://www.grapecity.com/tools/support/powernews/column/windowsform/118/page02.htm

        'キー操作等でドロップダウンリストを表示中の場合、UIELEMNETの参照が取得できないため
        'ドロップダウンリストが表示されているかどうか、の判定を別途行う
        If Not GetCustomControlIsDroppedDown(Me.ActiveControl) Then
            ' Only runs when no custom control dropdown is open. The early exit for a disabled
            ' form covers logic that has just disabled the form.
            If Me.Enabled = False Then Exit Sub                    '直前にロジック等でフォームがdisableされている
        End If

    End Sub

    '＜詳細設定の制御＞
    '''********************************************************************************
    ''' <summary>
    ''' 機能      : 詳細設定の制御
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub btnSyosai_Click(sender As System.Object, e As System.EventArgs) Handles btnSyosai.Click
        Dim sMsg As String = ""
        ' Declared outside the Try so that the Finally can dispose the dialog whether ShowDialog
        ' returned normally or threw.
        Dim frmSyosai As FRM_DL13_002 = Nothing

        Try


            frmSyosai = New FRM_DL13_002()

            frmSyosai.ShowDialog(Me)


        Catch ex As Exception
            Dim objTrace As New StackTrace()
            sMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
            ' Restores the enabled state and the cursor in case the detail dialog failed while the
            ' form was in a busy state.
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Finally
            If sMsg <> "" Then
                MessageBox.Show(sMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If frmSyosai IsNot Nothing Then
                frmSyosai.Dispose()
                frmSyosai = Nothing
            End If

        End Try
    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* エラーチェック
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Private Function FncErrCheck() As Integer

        Dim strMsg As String = ""

        ' Starts at -255 so that every early Exit Function and every caught exception return a
        ' negative value. Only a full pass through the checks and the copy into m_Joken reaches 0.
        FncErrCheck = -255

        Try

            ' Runs before any check exits early. The usrTanto record of txtTanCd is read further
            ' down for TanNm.
            txtTanCd.CdCheck()

            '【得意先】が未入力の場合
            If txtTokskCd.Text = "" Then
                '「得意先を指定してください」を表示
                MessageBox.Show("得意先を指定してください", "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ActiveControl = txtTokskCd
                Exit Function
            End If

            ' Unlike the code check above, the name is trimmed, so a name made only of spaces is
            ' rejected.
            If txtTokskNm1.Text.Trim = "" Then
                MessageBox.Show("得意先名を指定してください", "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ActiveControl = txtTokskNm1
                Exit Function
            End If

            '引取書種類≠不要
            FK02_Search_Toksk(txtTokskCd.Text, False, FK02Siyokbn.SiyoAll, "")
            ' The return value of the search is not checked; the flag is read from whatever
            ' gusrFK02_Toksk holds afterwards. A flag of 0 asks for confirmation, and any answer
            ' other than Yes stops and refocuses the customer code.
            If gusrFK02_Toksk.HIKITORI_PRN_FL = 0 Then
                If MessageBox.Show("指定された得意先は引取書種類が「不要」に設定されていますがよろしいですか？", "引取書", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Me.ActiveControl = txtTokskCd
                    Exit Function
                End If
            End If

            '【引取日】の入力チェック 
            If txtHiktoriYmd.Text.Trim = "" Then
                '「引取日を指定してください」を表示
                MessageBox.Show("引取日を指定してください", "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ActiveControl = txtHiktoriYmd
                Exit Function
            End If

            '【引取担当者】未入力の場合
            If txtTanCd.Text = "" Then
                '「引取担当者を指定してください」を表示
                MessageBox.Show("引取担当者を指定してください", "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ActiveControl = txtTanCd
                Exit Function
            End If

            '===画面項目→構造体
            With MDL_DL13_001.m_Joken
                ' All values are trimmed before storing. The site fields come from the labels
                ' filled by the site lookup, not from free input.
                .TokskCd = txtTokskCd.Text.Trim
                .TokskNm1 = txtTokskNm1.Text.Trim
                .TokskNm2 = txtTokskNm2.Text.Trim

                .GenbaCd = txtGenbaCd.Text.Trim
                .GenbaNm1 = lblGenbaNm1.Text.Trim
                .GenbaNm2 = lblGenbaNm2.Text.Trim
                .PostNo = lblGenbaPostNo.Text.Trim
                .Adr1 = lblGenbaAdr1.Text.Trim
                .Adr2 = lblGenbaAdr2.Text.Trim
                .TelNo = lblGenbaTel.Text.Trim
                .Gotantou = lblGotantou.Text.Trim

                .HikitoriYmd = txtHiktoriYmd.Text.Trim
                .KibouTime = txtKibouTime.Text.Trim
                .TanCd = txtTanCd.Text.Trim
                ' Taken from the record held by txtTanCd rather than from a label, so it reflects
                ' that control's last lookup.
                .TanNm = txtTanCd.usrTanto.TAN_NM.Trim
                .Memo1 = txtMemo1.Text.Trim
                .Memo2 = txtMemo2.Text.Trim
                .Memo3 = txtMemo3.Text.Trim
                .Memo4 = txtMemo4.Text.Trim
                ' Called after every field is assigned, so SetStruct sees the complete set of
                ' search conditions.
                .SetStruct()
            End With

            ' Reached only when all five checks pass; SubF10Syori prints only on this value.
            FncErrCheck = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Function
    '''*********************************************************************
    '''* <summary>
    '''* 画面モード制御
    '''* </summary>
    '''* <param name="PI_Mode">処理モード</param>
    '''* <remarks></remarks>
    '''*********************************************************************
    Private Sub SubChangeMode(PI_Mode As MyMode)
        Dim strMsg As String = ""
        Try
            ' Both modes set the same F5 to F11 buttons. Init differs only in showing pnl1,
            ' enabling F10, hiding Panel2 and spdBody and focusing txtTokskCd.
            Select Case PI_Mode
                '初期起動エラー時
                Case MyMode.InitErr
                    pnl1.Visible = False
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)         '「F5」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)         '「F6」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)         '「F7」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)         '「F8」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)         '「F9」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)        '「F10」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)        '「F11」ボタン

                Case MyMode.Init
                    pnl1.Visible = True
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)         '「F5」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)         '「F6」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)         '「F7」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)         '「F8」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)         '「F9」ボタン
                    ' F10 (print) is the only function button usable in Init mode; F5, F6, F8, F9
                    ' and F11 stay OutOfUse.
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)          '「F10」ボタン
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)        '「F11」ボタン
                    Panel2.Visible = False                                             '真ん中パネル非表示
                    spdBody.Visible = False

                    Me.ActiveControl = txtTokskCd
                Case Else
                    ' A value outside the two enum members is reported, yet m_mode below still
                    ' takes it.
                    strMsg = "入力パラメータが不正です。" & vbCrLf & "PI_Mode = " & PI_Mode & "  SubChangeModeプロシージャ"
            End Select
            ' Skipped when a button or panel call throws, so m_mode then keeps its previous value.
            m_mode = PI_Mode

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
  
    '''*********************************************************************
    '''* <summary>
    '''* F5キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF5Syori()

    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* F6キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF6Syori()

    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* F8キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF8Syori()

    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* F9キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF9Syori()

    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* F10キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF10Syori()

        Dim strMsg As String = ""

        Try
            ' The Exit Sub inside the Try still runs the Finally, which resets the printer,
            ' re-enables the form and shows this message.
            If MDL_DL13_001.m_chkInsatuOn(0).Checked = False AndAlso MDL_DL13_001.m_chkInsatuOn(1).Checked = False Then
                strMsg = "出力チェックのいずれかをONにしてください"
                Exit Sub
            End If


            ' FncErrCheck shows its own messages and leaves strMsg empty, so nothing more is shown
            ' here on an input error.
            If FncErrCheck() < 0 Then
                Exit Sub                                                                '入力エラー
            End If

            ' Disabled during printing so that keys and clicks cannot start a second run. The
            ' Finally always re-enables the form.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' A negative result leaves any message from the print routine in strMsg for the
            ' Finally, and returns focus to the customer code.
            If MDL_DL13_001.PrintJikko_DL13(Me, chkPreview.Checked, strMsg) < 0 Then
                Me.ActiveControl = txtTokskCd
                Exit Sub
            End If


        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            'プリンタの設定を戻しておく
            FK01.FK01_SetDefaultPrinter(FK01.gstrDefaultPrinterNm)

            Try
                ' Closes a processing window left open by the print routine. Errors here are
                ' swallowed so that the form is still re-enabled and the message still shown.
                If MDL_DL13_001.m_frmSyori IsNot Nothing Then
                    FK01.FK01_FncToTopGamen(Me.Handle, "")
                    MDL_DL13_001.m_frmSyori.Close()
                    MDL_DL13_001.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '''*********************************************************************
    '''* <summary>
    '''* F11キー押下処理
    '''* </summary>
    '''* <remarks></remarks>
    '''*********************************************************************
    Protected Overrides Sub SubF11Syori()

    End Sub

    'F4処理
    Private Sub NrmCtrl_DropDownOpening(sender As Object, e As DropDownOpeningEventArgs) Handles txtTokskCd.DropDownOpening, txtGenbaCd.DropDownOpening
        ' Cancelling stops the built-in dropdown. The same F4 path as the keyboard opens the
        ' search picker instead.
        e.Cancel = True

        Dim kyEvent As KeyEventArgs = New KeyEventArgs(System.Windows.Forms.Keys.F4)

        Select Case CType(sender, Control).Name
            Case txtTokskCd.Name
                Call txtTokskCd_KeyDown(sender, kyEvent)
            Case txtGenbaCd.Name
                Call txtGenbaCd_KeyDown(sender, kyEvent)
        End Select
    End Sub
    '''********************************************************************************
    ''' <summary>
    ''' 機能      : ショートカットキーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub txtNrmCtrl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTokskCd.KeyPress, txtGenbaCd.KeyPress
        ' A full-width space is swallowed so it does not enter the code, and is forwarded as
        ' Keys.Space, which opens the picker like F4.
        If e.KeyChar = "　" Then
            e.Handled = True

            Dim kyEvent As KeyEventArgs = New KeyEventArgs(System.Windows.Forms.Keys.Space)

            Select Case CType(sender, Control).Name
                Case txtTokskCd.Name
                    Call txtTokskCd_KeyDown(sender, kyEvent)
                Case txtGenbaCd.Name
                    Call txtGenbaCd_KeyDown(sender, kyEvent)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' 機能      : 得意先ｺｰﾄﾞテキスト変更時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub txtTokskCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTokskCd.KeyDown
        Dim strMsg As String = ""
        ' Captured before validation can change or clear the text. It becomes the picker's
        ' starting position and the basis for detecting a changed customer.
        Dim before As String = txtTokskCd.Text

        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True
                    ' Validating is called directly with Nothing. It ignores its event argument
                    ' and clears txtTokskCd when the code is not found.
                    Call txtTokskCd_Validating(sender, Nothing)

                    ' The picker opens on Enter only when the box is blank after validation.
                    ' Example: an unknown code "XYZ" is cleared by validation, and the picker
                    ' opens with gusrFK02_TokskCdTop = "XYZ".
                    If Trim(txtTokskCd.Text) = "" Then
                        FK02.gusrFK02_TokskCdTop = before

                        Dim ret As Integer = FK02_Search_Toksk(txtTokskCd.Text, True, FK02Siyokbn.SiyoOn, m_sKnskInitJigyouCd)
                        m_usrToksk = FK02.gusrFK02_Toksk
                        If ret = 0 Then
                            With gusrFK02_Toksk
                                txtTokskCd.Text = .TOKSK_CD
                                lblTokskNm1_2.Text = .TOKSK_NM1 & " " & .TOKSK_NM2
                                txtTokskNm1.Text = .TOKSK_NM1.Trim
                                txtTokskNm2.Text = .TOKSK_NM2.Trim
                                txtTanCd.Text = .EIG_TNT_CD.Trim
                                txtTanCd.CdCheck()
                                lblGotantou.Text = .GOTANTOU.Trim
                            End With
                        End If
                    End If

                    e.Handled = True
                    ' Not e.Shift makes Shift+Enter move focus backwards.
                    Call Com09.SetFocusToNextControl(Me, CType(sender, Control), Not e.Shift, CType(sender, Control).TabStop, True)

                Case Keys.Space, Keys.F4
                    ' Space and F4 do nothing on a read-only code box; the key is then not marked
                    ' handled.
                    If txtTokskCd.ReadOnly Then Exit Sub

                    e.Handled = True

                    FK02.gusrFK02_TokskCdTop = before

                    Dim ret As Integer = FK02_Search_Toksk(txtTokskCd.Text, True, FK02Siyokbn.SiyoOn, m_sKnskInitJigyouCd)
                    m_usrToksk = FK02.gusrFK02_Toksk

                    ' Fields change only when the picker returns a different code. Example: before
                    ' "000123" and the picker returns "000123" again, so the site fields are kept.
                    ' Any other code clears the site, which belongs to the previous customer.
                    If ret = 0 AndAlso before.Trim <> FK02.gusrFK02_Toksk.TOKSK_CD.Trim Then
                        txtGenbaCd.Text = ""
                        lblGenbaRm.Text = ""
                        lblGenbaNm1.Text = ""
                        lblGenbaNm2.Text = ""
                        lblGenbaPostNo.Text = ""
                        lblGenbaAdr1.Text = ""
                        lblGenbaAdr2.Text = ""
                        lblGenbaTel.Text = ""

                        With gusrFK02_Toksk
                            txtTokskCd.Text = .TOKSK_CD
                            lblTokskNm1_2.Text = .TOKSK_NM1.Trim & " " & .TOKSK_NM2.Trim
                            txtTokskNm1.Text = .TOKSK_NM1.Trim
                            txtTokskNm2.Text = .TOKSK_NM2.Trim
                            txtTanCd.Text = .EIG_TNT_CD.Trim
                            txtTanCd.CdCheck()
                            lblGotantou.Text = .GOTANTOU.Trim
                        End With
                    End If
            End Select

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 機能      : '[得意先ｺｰﾄﾞ]存在チェック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub txtTokskCd_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTokskCd.Validating
        Dim strMsg As String = ""

        Try
            '値が変更されている場合にのみチェック処理をおこなう
            If txtTokskCd.Modified = True Then
                '=======================================
                '[現場]クリア
                txtGenbaCd.Text = ""
                lblGenbaRm.Text = ""
                lblGenbaNm1.Text = ""
                lblGenbaNm2.Text = ""
                lblGenbaPostNo.Text = ""
                lblGenbaAdr1.Text = ""
                lblGenbaAdr2.Text = ""
                lblGenbaTel.Text = ""

                '[得意先]存在チェック
                If txtTokskCd.Text <> "" Then
                    ' Unlike the picker paths, this lookup passes False and SiyoAll with no office
                    ' code.
                    Dim kekka As Integer = FK02_Search_Toksk(txtTokskCd.Text, False, FK02Siyokbn.SiyoAll, "")

                    '得意先が存在する場合
                    m_usrToksk = gusrFK02_Toksk
                    If kekka = 0 Then
                        With gusrFK02_Toksk
                            txtTokskCd.Text = .TOKSK_CD
                            lblTokskNm1_2.Text = .TOKSK_NM1 & " " & .TOKSK_NM2
                            txtTokskNm1.Text = .TOKSK_NM1.Trim
                            txtTokskNm2.Text = .TOKSK_NM2.Trim
                            txtTanCd.Text = .EIG_TNT_CD.Trim
                            txtTanCd.CdCheck()
                            lblGotantou.Text = .GOTANTOU.Trim

                        End With
                    Else
                        '得意先が存在しない場合
                        txtTokskCd.Text = ""
                        lblTokskNm1_2.Text = ""
                        txtTokskNm1.Text = ""
                        txtTokskNm2.Text = ""
                        txtTanCd.Text = ""
                        lblTanRm.Text = ""
                        lblGotantou.Text = ""
                    End If
                Else
                    '得意先が空文字の場合
                    txtTokskCd.Text = ""
                    lblTokskNm1_2.Text = ""
                    txtTokskNm1.Text = ""
                    txtTokskNm2.Text = ""
                    txtTanCd.Text = ""
                    lblTanRm.Text = ""
                    lblGotantou.Text = ""
                End If
            End If
            ' Reset in every case. Enter calls this method directly and focus leaving calls it
            ' again, and the reset keeps the second call from repeating the clearing.
            txtTokskCd.Modified = False
        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' 機能      : 現場ｺｰﾄﾞﾃｷｽﾄ変更時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub txtGenbaCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGenbaCd.KeyDown
        Dim strMsg As String = ""

        Try

            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True

                    '[現場コード]存在チェック（入力された値が数字の場合、ゼロ詰めに配慮する）
                    If IsNumeric(txtGenbaCd.Text) = True Then
                        ' Numeric input is zero-padded to the six-character width, for example
                        ' "12" becomes "000012", before the lookup sees it.
                        txtGenbaCd.Text = txtGenbaCd.Text.PadLeft(6, "0"c)
                    End If

                    ' Validation pads again; this does nothing because the text already has six
                    ' characters. It clears the box when the site is not found.
                    Call txtGenbaCd_Validating(sender, Nothing)

                    If Trim(txtGenbaCd.Text) = "" Then

                        ' The site search is scoped by txtTokskCd.Text, so sites are looked up
                        ' under the current customer only.
                        If FK02_Search_Genba(txtTokskCd.Text, txtGenbaCd.Text, True, FK02Siyokbn.SiyoOn) = 0 Then

                            With gusrFK02_Genba
                                txtGenbaCd.Text = .GENBA_CD
                                lblGenbaRm.Text = .GENBA_RM
                                lblGenbaNm1.Text = .GENBA_NM1.Trim
                                lblGenbaNm2.Text = .GENBA_NM2.Trim
                                lblGenbaPostNo.Text = .POST_NO.Trim
                                lblGenbaAdr1.Text = .ADR1.Trim
                                lblGenbaAdr2.Text = .ADR2.Trim
                                lblGenbaTel.Text = .TELNO.Trim
                                lblGotantou.Text = .GOTANTOU.Trim
                            End With
                        End If
                    End If

                    e.Handled = True
                    Call Com09.SetFocusToNextControl(Me, CType(sender, Control), Not e.Shift, CType(sender, Control).TabStop, True)

                Case Keys.Space, Keys.F4
                    e.Handled = True

                    ' The site picker needs a customer, since sites are searched under
                    ' txtTokskCd.Text.
                    If txtTokskCd.Text.Trim = "" Then
                        MessageBox.Show("得意先を指定してください", "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub                                  '処理終了
                    End If

                    ' Space and F4 open the picker whatever the box holds; the current text is
                    ' passed as the starting code.
                    If FK02_Search_Genba(txtTokskCd.Text, txtGenbaCd.Text, True, FK02Siyokbn.SiyoOn) = 0 Then
                        With gusrFK02_Genba
                            txtGenbaCd.Text = .GENBA_CD
                            lblGenbaRm.Text = .GENBA_RM
                            lblGenbaNm1.Text = .GENBA_NM1.Trim
                            lblGenbaNm2.Text = .GENBA_NM2.Trim
                            lblGenbaPostNo.Text = .POST_NO.Trim
                            lblGenbaAdr1.Text = .ADR1.Trim
                            lblGenbaAdr2.Text = .ADR2.Trim
                            lblGenbaTel.Text = .TELNO.Trim
                            lblGotantou.Text = .GOTANTOU.Trim
                        End With
                    End If
            End Select

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 機能      :  [現場ｺｰﾄﾞ]存在チェック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub txtGenbaCd_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtGenbaCd.Validating

        ' Runs on every call, with no Modified check as the customer box has, so each focus change
        ' repeats the lookup.
        Dim strMsg As String = ""
        Try
            '[現場コード]存在チェック（入力された値が数字の場合、ゼロ詰めに配慮する）
            If IsNumeric(txtGenbaCd.Text) = True Then
                txtGenbaCd.Text = txtGenbaCd.Text.PadLeft(6, "0"c)
            End If

            If txtGenbaCd.Text <> "" Then
                ' Passes False and SiyoAll, the same combination as the customer validation, while
                ' the pickers pass True and SiyoOn.
                Dim kekka As Integer = FK02_Search_Genba(txtTokskCd.Text, txtGenbaCd.Text, False, FK02Siyokbn.SiyoAll)
                '現場が存在する場合

                If kekka = 0 Then
                    With gusrFK02_Genba
                        txtGenbaCd.Text = .GENBA_CD
                        lblGenbaRm.Text = .GENBA_RM
                        lblGenbaNm1.Text = .GENBA_NM1.Trim
                        lblGenbaNm2.Text = .GENBA_NM2.Trim
                        lblGenbaPostNo.Text = .POST_NO.Trim
                        lblGenbaAdr1.Text = .ADR1.Trim
                        lblGenbaAdr2.Text = .ADR2.Trim
                        lblGenbaTel.Text = .TELNO.Trim
                        lblGotantou.Text = .GOTANTOU.Trim
                    End With
                Else
                    '現場が存在しない場合
                    txtGenbaCd.Text = ""
                    lblGenbaRm.Text = ""
                    lblGenbaNm1.Text = ""
                    lblGenbaNm2.Text = ""
                    lblGenbaPostNo.Text = ""
                    lblGenbaAdr1.Text = ""
                    lblGenbaAdr2.Text = ""
                    lblGenbaTel.Text = ""
                    ' With no valid site, lblGotantou falls back to the person in charge from the
                    ' last customer lookup, untrimmed.
                    lblGotantou.Text = m_usrToksk.GOTANTOU
                End If
            Else
                '文字列が空文字の場合
                txtGenbaCd.Text = ""
                lblGenbaRm.Text = ""
                lblGenbaNm1.Text = ""
                lblGenbaNm2.Text = ""
                lblGenbaPostNo.Text = ""
                lblGenbaAdr1.Text = ""
                lblGenbaAdr2.Text = ""
                lblGenbaTel.Text = ""
                ' An empty site code also restores the customer's person in charge, so clearing
                ' the site undoes a site-specific value.
                lblGotantou.Text = m_usrToksk.GOTANTOU
            End If

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            strMsg = ex.Message & vbCrLf & vbCrLf & objTrace.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & objTrace.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "引取書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
    '''*********************************************************************
    '''* <summary>
    '''* 子コントロールの全てについてAllowDropを設定する
    '''* </summary>
    '''* <param name="PI_Container">コントロール(type:Control)</param>
    '''* <remarks>
    '''* 設定したいコントロールの親のフォームからCALLする
    '''*</remarks>
    '''*********************************************************************
    Private Sub InitChildCtrlAllowDrop(ParamArray PI_Container() As Control)

        Dim ii As Integer

        ' Load passes only Panel1. Nested Panel and GroupBox children are reached through
        ' recursion.
        For ii = 0 To PI_Container.Length - 1

            For Each Obj As Control In PI_Container(ii).Controls

                Select Case True
                    Case TypeOf Obj Is Ctl_GcColorText
                        ' The count is checked before index 0 is read. Only a color text box whose
                        ' first side button is shown gets AllowDrop on its dropdown.
                        If CType(Obj, Ctl_GcColorText).SideButtons.Count > 0 Then
                            If CType(Obj, Ctl_GcColorText).SideButtons(0).Visible <> ButtonVisibility.NotShown Then
                                CType(Obj, Ctl_GcColorText).DropDown.AllowDrop = True
                            End If
                        End If
                    ' Only Panel and GroupBox are descended; controls inside other container types
                    ' are not visited.
                    Case TypeOf Obj Is Panel, TypeOf Obj Is GroupBox
                        If Obj.HasChildren Then
                            InitChildCtrlAllowDrop(Obj)
                        End If
                End Select
            Next
        Next

    End Sub

End Class
