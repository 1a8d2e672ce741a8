' A form that displays a document's update history read-only, with a grid for the rows and header
' labels for the document and customer. The constructor and the Load handler each run setup steps
' in a fixed order. Every step returns nonzero and fills strMsg on failure. The Finally block then
' shows that text in a warning box: the constructor also sets DialogResult to Abort, and Load puts
' the form into InitErr mode. On close the form saves its window position and size to an ini file,
' and the next Load reads them back.
Option Explicit On
Option Strict On

Imports MiteRio.FKKON
Imports MiteRio.CLS_M32_Toksk
Imports MiteRio.FKKONKANRI.FKCOMMON

Partial Public Class FRM_DR53_001
    Inherits MiteRio.FRM_COM01_001

    ''' <summary>
    ''' Both start at -1, the same row and column values that ShowSetumei receives when focus is on
    ''' an ordinary control rather than a grid cell.
    ''' </summary>
    Private m_curRow As Integer = -1
    Private m_curCol As Integer = -1

    '共通：SPREAD上のマウスをクリックしている間True
    Private m_SpdMouseDownFlg As Boolean = False
    '共通：スプレッドの更新行の背景色（上段）
    Private m_SpdRowBakcColor_Upper As Color = FK01.gcolorLightBlue
    '共通：スプレッドの更新行の背景色（下段）
    Private m_SpdRowBakcColor_Lower As Color = Color.White

    'Auto伝票ボックス表示中か否か
    Private m_bAutoDenpyoBox As Boolean = False
    'Auto伝票ボックス選択　伝票番号
    Private m_nDataNo As Integer = 0

    '呼出元画面のウィンドウハンドル
    Private m_Yobidasimoto_Handle As Integer = 0
    '画面表示中のデータに関する得意先情報
    '画面表示中のデータに関する得意先情報
    '表示中の伝票の変更履歴
    Private m_Rireki As New List(Of typHd)
    '表示専用Spread　非表示フィールド一覧
    Private m_SpdHideFldLst As New List(Of typSpdHideFld)

    'フォント（太字）
    'フォント（太字解除）

    Public Sub RaiseEvent_AfterBgwKick()
        ' Visual Basic lets only the declaring class raise an event, so this public method lets
        ' outside code fire AfterBgwKick with this form as the argument.
        RaiseEvent AfterBgwKick(Me)
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim strMsg As String = ""
        ' An Exit Sub inside this Try still runs Finally, so a failing setup step's message is
        ' shown and the dialog result becomes Abort.
        Try
            Me.Text = lblFrmTitle.Text
            lblSetumei.Text = ""

            'テキストボックス共通設定（リードオンリー、文字色、文字寄せ）
            SetNrmCtlProperty()

            'スプレッド　名前付きスタイル設定
            If SpdMakeNamedStyle(strMsg) <> 0 Then Exit Sub

            'スプレッド初期表示
            If SetSpdInfo(strMsg) <> 0 Then Exit Sub

            ' The customer helper is built on the main connection only after the grid setup
            ' succeeds; an early exit leaves it unset.
            m_clsToksk = New CLS_M32_Toksk(FK01.gcnnMain)
        Catch ex As Exception
            ' Frame 0 of a fresh StackTrace is the current method, so the message ends with this
            ' class's type name and the method name.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & st.GetMethod().Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_DR53_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strMsg As String = ""
        Dim wRtn As String = ""
        Dim IsInitComplete As Boolean = False

        ' IsInitComplete becomes True only as the last statement of this Try, so both an early
        ' Exit Sub and an exception lead to InitErr mode in Finally.
        Try
            '操作履歴書き込み＆現在アクティブフォームの記憶
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strMsg) < 0 Then Exit Sub

            'ショートカットキーアサイン（一部対応）
            If SetShortcutsAll(strMsg) <> 0 Then Exit Sub

            'モード設定（検収登録から呼び出された場合、登録業務の伝票区分を見て決定）
            '0:検収登録とのつながり無し 1:入荷起点2:出荷起点
            'ただしこの検収更新画面は、入荷起点の更新を想定しているので、2はない？？
            If DispSetting_By_DenpyoKinou(strMsg) <> 0 Then Exit Sub

            'ヘッダー類縮小
            If ShrinkHeaderPanel(strMsg) <> 0 Then Exit Sub

            '画面の初期化
            If SpdInitialize(strMsg) <> 0 Then Exit Sub

            'ウィンドウサイズを反映（"1"は最小化なので戻し対象ではなく）
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", wRtn) = 0 AndAlso IsNumeric(wRtn) Then
                ' WindowState is written on close as CStr of the enum. For example, "0" (normal)
                ' applies the four saved coordinates, "2" maximizes, and "1" (minimized) restores
                ' nothing, so the form opens at its designer bounds. Each coordinate is applied
                ' only if its key reads successfully and is numeric.
                Select Case CInt(wRtn)
                    Case 1  '最小化は戻さない
                    Case 2  '最大化
                        Me.WindowState = FormWindowState.Maximized
                    Case Else  '通常は座標による
                        If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", wRtn) = 0 AndAlso IsNumeric(wRtn) Then
                            Me.Left = CInt(wRtn)
                        End If
                        If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", wRtn) = 0 AndAlso IsNumeric(wRtn) Then
                            Me.Top = CInt(wRtn)
                        End If
                        If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", wRtn) = 0 AndAlso IsNumeric(wRtn) Then
                            Me.Width = CInt(wRtn)
                        End If
                        If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", wRtn) = 0 AndAlso IsNumeric(wRtn) Then
                            Me.Height = CInt(wRtn)
                        End If
                End Select
            End If

            'フォント準備
            m_fntBold = New Font(btnMoveFirst.Font, btnMoveFirst.Font.Style Or FontStyle.Bold)
            ' And Not clears just the bold bit and keeps the other style bits, so Bold plus Italic
            ' becomes Italic.
            m_fntUnBold = New Font(btnMoveFirst.Font, btnMoveFirst.Font.Style And Not FontStyle.Bold)

            '画面の初期化
            m_nDataNo = 0
            txtDenNo.Text = ""
            lblHenkYmd.Text = ""
            lblTokskCd.Text = ""
            lblTokskNm1.Text = ""
            lblTokskNm2.Text = ""
            m_Toksk.Initialize(False)
            lblSimeType.Text = ""
            lblGenbaCd.Text = ""
            lblGenbaNm1.Text = ""
            lblGenbaNm2.Text = ""
            ' Key-input mode is entered only after every header field has been blanked.
            SubModeKeyInp()

            IsInitComplete = True
        Catch ex As Exception
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & st.GetMethod().Name
        Finally
            ' Finally runs even when Load exits early, so the error mode is always set for an
            ' incomplete start.
            If Not IsInitComplete Then
                SubChangeMode(MyMode.InitErr)
            End If

            If strMsg <> "" Then
                Me.Show()   '表示を通してからでないとメッセージが裏に隠れる
                MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Because this keys on the Enabled property, any code that disables the form gets the wait
    ''' cursor and progress animation without calling them directly.
    ''' </summary>
    Private Sub FRM_DR53_001_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        ' FALSE になった場合プログレスバー表示スタート、ダイアログ操作なし、その逆は反対
        If Me.Enabled = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Ani_ProgressRev1.EndDsp()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Ani_ProgressRev1.StartDsp()
        End If
    End Sub

    ''' <summary>
    ''' Ctrl with Up, Left, Right or Down acts like the first, previous, next and last buttons, but
    ''' only while that button is enabled. Focus moves to the button first, so its GotFocus
    ''' description is shown before the move runs. Arrows without Ctrl pass through untouched.
    ''' </summary>
    Private Sub FRM_DR53_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles MyBase.KeyDown
        '時には上のほうに書かれている制御が優先される場合があるので
        'キーを上書きするコマンドは書かない方がよいかも？
        '(ファンクションキーをクリックに反映させる処理は親FRMに記載あり）
        Select Case e.KeyCode
            Case Keys.Up
                If e.Control = True And btnMoveFirst.Enabled Then
                    e.Handled = True
                    btnMoveFirst.Focus()
                    SubMoveBtnSyori(btnMoveFirst)
                End If
            Case Keys.Left
                If e.Control = True And btnMovePrevious.Enabled Then
                    e.Handled = True
                    btnMovePrevious.Focus()
                    SubMoveBtnSyori(btnMovePrevious)
                End If
            Case Keys.Right
                If e.Control = True And btnMoveNext.Enabled Then
                    e.Handled = True
                    btnMoveNext.Focus()
                    SubMoveBtnSyori(btnMoveNext)
                End If
            Case Keys.Down
                If e.Control = True And btnMoveLast.Enabled Then
                    e.Handled = True
                    btnMoveLast.Focus()
                    SubMoveBtnSyori(btnMoveLast)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Every step sits in one Try whose Catch is empty, so an error never blocks the close, though
    ''' the steps after the failing one are skipped.
    ''' </summary>
    Private Sub FRM_DR53_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            '操作履歴書き込み※スタックで管理はしない（戻らない）
            FK01.FK01_WriteOpeLog("終了", "")

            'ポップアップ状態の照会FRMが開いていたら強制的に閉じる
            FK03Ken.EndSansyo()

            'ウィンドウサイズを記録
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))

            'もし呼び出し元があるなら最前面に持ってくる
            If m_Yobidasimoto_Handle <> 0 Then
                ' The caller's handle is stored as an Integer and converted to IntPtr here; 0
                ' means there is no caller to bring forward.
                Dim Yobidasimoto_Handle As IntPtr = CType(m_Yobidasimoto_Handle, IntPtr)
                Dim wRtn As String = ""
                FK01.FK01_FncToTopGamenEx(Yobidasimoto_Handle, wRtn)
            End If

        Catch ex As Exception
            'エラーが起きようが、閉じる
        End Try
    End Sub


#Region "共通ファンクション"
    Private Sub NrmCtrl_DropDownOpening(ByVal sender As Object, ByVal e As GrapeCity.Win.Editors.DropDownOpeningEventArgs) _
        Handles txtDenNo.DropDownOpening
        ' The real dropdown is cancelled and a synthetic F4 is passed to txtDenNo_KeyDown instead,
        ' so the dropdown button and the F4 key take the same path.
        e.Cancel = True
        Dim newKeyArgs As New System.Windows.Forms.KeyEventArgs(Keys.F4)
        If CType(sender, Control).Name = txtDenNo.Name Then
            txtDenNo_KeyDown(sender, newKeyArgs)
        End If
    End Sub

    Private Sub NrmCtl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtDenNo.GotFocus, _
        btnMemo.GotFocus, _
        btnMoveFirst.GotFocus, _
        btnMovePrevious.GotFocus, _
        btnMoveLast.GotFocus, _
        btnMoveNext.GotFocus, _
        btnF5.GotFocus, _
        btnF6.GotFocus, _
        btnF7.GotFocus, _
        btnF8.GotFocus, _
        btnF9.GotFocus, _
        btnF10.GotFocus, _
        btnF11.GotFocus, _
        btnF12.GotFocus

        ' Row and column are -1 here because these are ordinary controls, not grid cells.
        ShowSetumei(CType(sender, Control).Name, -1, -1)
    End Sub

    '通常のコントロールでのKeyDown（カスタムコントロールでない場合のSendKeys抑止）
    Private Sub NrmCtl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles btnMemo.KeyDown
        ' Enter moves focus only while no custom dropdown is open, so Enter inside an open list is
        ' left to the control. Shift+Enter moves backward, tab-stop-only follows the sender's
        ' TabStop, and focus wraps at the ends.
        If Not CtlDef.GetCustomControlIsDroppedDown(sender) Then
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True
                    Me.SelectNextControl(CType(sender, Control), Not e.Shift, CType(sender, Control).TabStop, True, True)
            End Select
        End If
    End Sub

    Private Sub txtNrmCtrl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtDenNo.KeyPress
        ' A full-width space typed through the IME is swallowed and replayed as a Space key to
        ' txtDenNo_KeyDown, so it behaves like the half-width Space key.
        If CStr(e.KeyChar) = "　" Then
            e.Handled = True
            Dim newKeyArgs As New System.Windows.Forms.KeyEventArgs(Keys.Space)
            If CType(sender, Control).Name = txtDenNo.Name Then
                txtDenNo_KeyDown(sender, newKeyArgs)
            End If
        End If
    End Sub


#End Region
End Class
