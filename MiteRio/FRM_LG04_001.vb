' Lists order records for a chosen period as a grid, with one row per record under a header row
' for each supplier and one column per day, where the days a record covers are shaded in the
' colour of its record type. The grid can also be exported to an Excel file built from a template.
' The constructor restores the window layout and the preview flag from the per-program ini file,
' prepares the spreadsheet, checks the user's rights to the order-entry program and fills in
' default conditions; FormClosing writes the layout back. A search copies the screen conditions
' into the shared MDL_LG04_Main.m_Joken, lets MDL_LG04_001.GetData fill m_dtJyu and m_kikanList,
' and has ShowData rebuild the grid, while the shared progress form m_frmSyori shows progress and
' offers a cancel button. Most helpers return 0 on success and a negative value on failure, and
' show their own message boxes.
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.Globalization
Imports AdvanceSoftware.VBReport8
Imports FarPoint.Win

''' <summary>
''' Builds on FRM_COM01_001, whose function-key hooks (SubF5Syori to SubF11Syori) this form
''' overrides and whose SyoriBtnChg it calls to enable or disable those buttons.
''' </summary>
Public Class FRM_LG04_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' The steps run in a fixed order: restore the layout, set up the spreadsheet, check rights,
    ''' set the default conditions, and then switch to Init mode. Each early Exit Sub leaves the
    ''' form without Init mode applied.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' When the Finally block finds a non-empty strErrMsg, it shows the message and marks the
        ' form's DialogResult as Abort. This happens whether the text came from a helper such as
        ' FK01_GetKengen or from the Catch block.
        Dim strErrMsg As String = ""
        ' One buffer serves every ini read below, so each Com05_IniGet call overwrites it. Each
        ' check therefore reads the value from the call just made.
        Dim strBuf As String = ""

        Try
            ' The window caption is copied from the designer's title label so the two always
            ' match.
            Me.Text = lblFrmTitle.Text

            '画面上の基本コントロールを制御
            pnl1.Visible = False
            ' pnl1 fills the client area but stays hidden until SubChangeMode(MyMode.Init) makes
            ' it visible at the end of the constructor.
            pnl1.Dock = DockStyle.Fill

            'デフォルトのウィンドウサイズを決定する
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", strBuf) = 0 And strBuf <> "" Then
                ' FormClosing stores WindowState as the integer value of the enum, so it is
                ' compared here with CStr of the enum member. Size and position are restored only
                ' when the stored state is neither Maximized nor Minimized, so a form closed while
                ' minimized reopens at its designer size.
                If strBuf = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf strBuf <> CStr(FormWindowState.Minimized) Then
                    ' A non-numeric ini value makes CInt throw. The Catch block then reports it
                    ' and the form is marked as aborted.
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", strBuf) = 0 And strBuf <> "" Then Me.Width = CInt(strBuf)
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", strBuf) = 0 And strBuf <> "" Then Me.Height = CInt(strBuf)
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", strBuf) = 0 And strBuf <> "" Then Me.Top = CInt(strBuf)
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", strBuf) = 0 And strBuf <> "" Then Me.Left = CInt(strBuf)
                End If
            End If

            ' Preview stays checked unless the ini read succeeds and returns exactly "0". A
            ' missing key or a failed read therefore leaves it on.
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strBuf) = 0 And
                strBuf = "0" Then
                chkPreview.Checked = False
            Else
                chkPreview.Checked = True
            End If

            ' The template name combines the program ID and program name. F10 checks that this
            ' file exists in gstrXlsDirNm, and ExcelOut opens it from there.
            m_ExcelTemplateNm = "FkHb_ListFmt" & FK01.gstrPgID & "_" & FK01.gstrPgNm & ".xlsx"

            '抽出条件領域の初期化
            MDL_LG04_Main.m_Joken.Initialize()

            '個別iniファイル情報を読み込む
            ReadIni()

            '各パネルの前後関係を指定する
            pnl1.SendToBack()
            ' pnl1, then pnlFoot, then pnlTitle are sent to the back, which leaves pnlTitle
            ' rearmost. WinForms docks the rearmost controls first, so the title and footer panels
            ' claim their edges before the Fill-docked pnl1 takes the remaining space.
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            'スプレッドを初期化する
            If SetSpdDefine() <> 0 Then Exit Sub

            '指定された画面名が使用可能かどうかを確認します。
            If FK01.FK01_GetKengen(C_JYU_PGID, FK01.gstrInpMan, m_nKyokaKbn_Jyu, strErrMsg) <> 0 Then Exit Sub

            '期間自に、現在日付を設定
            txtKikanFr.Text = Now.ToString("yyyyMMdd", DateTimeFormatInfo.InvariantInfo)
            '期間至に、現在日付の翌月同日を設定
            txtKikanTo.Text = Now.AddMonths(1).ToString("yyyyMMdd", DateTimeFormatInfo.InvariantInfo)

            ' The label for the item classification field takes its caption from the shared
            ' setting. The code field and the name field both start empty.
            lblHinBnr1Title.Text = FK01.gstrHIN_BNR1
            txtHinBnrCd1.Text = ""
            lblHinBnrNm1.Text = ""

            '伝票の事業所コンボボックスの設定
            Call FK04.FK04_SetCombo_Jigyou(True, strErrMsg, cboDenJigyou)
            ' Selects the office entry in the combo that matches the code held in the newly
            ' initialized m_Joken. GetHinYoteiData later reads the selected item's Tag back into
            ' m_Joken.
            Call FK04.FK04_GetComboSelectIndex(cboDenJigyou, MDL_LG04_Main.m_Joken.denJigyouCd, True, -1, 0)

            'モード設定（初期状態）
            Call SubChangeMode(MyMode.Init)

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the method running the Catch. The message therefore
            ' names this class and method under the exception text. The same pattern is used in
            ' every handler below.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Marks the form as aborted so the failure is visible to whoever opened it.
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs once the window handle exists, because FK01_UpdateActivePG records Me.Handle in the
    ''' active-program table. Any failure here puts the form into InitErr mode.
    ''' </summary>
    Private Sub FRM_LG04_001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strErrMsg As String = ""

        ' A negative return from FK01_UpdateActivePG leaves through Exit Sub, but the Finally
        ' block still runs. It shows the message that FK01 placed in strErrMsg and switches to
        ' InitErr.
        Try

            '起動中プログラム制御テーブルを更新する
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strErrMsg) < 0 Then Exit Sub

            'コマンドボタン(ファンクションボタン含む)に対するショートカットキーを設定する
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Saves the values the constructor reads back on the next start. When the form closes
    ''' maximized, the saved Width and Height are the maximized size, but the constructor ignores
    ''' them in that case because it restores only the Maximized state.
    ''' </summary>
    Private Sub FRM_LG04_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '画面位置を記録する
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(CInt(Me.WindowState)))
        ' Width, Height, Top and Left are written as plain integers so that CInt in the
        ' constructor can parse them back.
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))

        ' Writes "1" or "0", matching the constructor, which unchecks Preview only for "0".
        If chkPreview.Checked = True Then
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If

        '個別の情報を記録する
        WriteIni()

    End Sub

    ''' <summary>
    ''' Maps F1 to the search. The checks below keep the key from firing while a dropdown has it or
    ''' while a search is running.
    ''' </summary>
    Private Sub FRM_LG04_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' When a custom control's dropdown is open, the key is left for that dropdown instead of
        ' starting a search.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) Then Exit Sub
        ' The form is disabled while a search, launch or export is running, so a repeated F1
        ' cannot start a second pass.
        If Me.Enabled = False Then Exit Sub

        Select Case e.KeyCode
            Case Keys.F1
                ' Marks the key as handled so F1 does nothing further once the search has been
                ' started here.
                e.Handled = True
                ' Calls the button handler directly with Nothing for both arguments; the handler
                ' uses neither.
                btnSearch_Click(Nothing, Nothing)

        End Select

    End Sub


#Region "スプレッドに関する処理"

    ''' <summary>
    ''' Configures spdMain once for the life of the form and registers the named styles that
    ''' ShowData assigns to cells. It returns 0 only when every style was added. Any other result
    ''' makes the constructor exit before the rights check and the defaults.
    ''' </summary>
    Private Function SetSpdDefine() As Integer

        Dim strErrMsg As String = ""

        Dim intCol As Integer
        ' Stays at -255 whenever an AddNamedStyle call fails and Exit Try skips the success
        ' assignment.
        Dim intRtn As Integer = -255

        Try

            '-----------------------------------------------------
            'アクティブシートの設定
            '-----------------------------------------------------
            m_shtMain = spdMain.ActiveSheet

            '-----------------------------------------------------
            '全体の設定
            '-----------------------------------------------------
            spdMain.SetCursor(CursorType.Normal, Windows.Forms.Cursors.Default)
            ' Sets the default height for every row that ShowData adds later with AddRows.
            m_shtMain.Rows.Default.Height = 17

            '-----------------------------------------------------
            'タブ表示位置指定
            '-----------------------------------------------------
            spdMain.TabStripPlacement = TabStripPlacement.Top

            '-----------------------------------------------------
            'フォーカスインジケータ変更
            '-----------------------------------------------------
            SpdComm.SetFocusIndicator(spdMain)

            '-----------------------------------------------------
            'タブ,改行キーを制御
            '-----------------------------------------------------
            SpdComm.ChangeInputmap(spdMain)

            ' Uses R1C1 referencing for the sheet.
            m_shtMain.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1

            ' Cell-level selection in Normal operation mode allows single cells to be activated.
            ' The search handler relies on this when it sets the active cell to (0,0).
            m_shtMain.Models.Selection.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
            'スプレッドのOperationModeプロパティをNormalに設定する
            m_shtMain.OperationMode = FarPoint.Win.Spread.OperationMode.Normal
            '元祖シート　Ｒ/Ｃヘッダー非表示
            m_shtMain.RowHeader.Visible = False

            'スプレッドに名前の付いたスタイルを追加する
            If SpdComm.AddNamedStyle_Text(
                                                 spdMain,
                                                 C_STYLENAME_TEXT,
                                                 strErrMsg,
                                                 255,
                                                 True,
                                                 FarPoint.Win.Spread.CellHorizontalAlignment.Left,
                                                 FarPoint.Win.Spread.CellVerticalAlignment.Center,
                                                 "") <> 0 Then Exit Try

            ' The plain, right-aligned and centred text styles differ only in horizontal
            ' alignment. ShowData applies plain to the label columns, right to the order-number
            ' column and centred to the day columns.
            If SpdComm.AddNamedStyle_Text(
                                                 spdMain,
                                                 C_STYLENAME_TEXT_RIGHT,
                                                 strErrMsg,
                                                 255,
                                                 True,
                                                 FarPoint.Win.Spread.CellHorizontalAlignment.Right,
                                                 FarPoint.Win.Spread.CellVerticalAlignment.Center,
                                                 "") <> 0 Then Exit Try

            ' A failure in any of these calls leaves its message in strErrMsg, and the Finally
            ' block shows it.
            If SpdComm.AddNamedStyle_Text(
                                                 spdMain,
                                                 C_STYLENAME_TEXT_CENTER,
                                                 strErrMsg,
                                                 255,
                                                 True,
                                                 FarPoint.Win.Spread.CellHorizontalAlignment.Center,
                                                 FarPoint.Win.Spread.CellVerticalAlignment.Center,
                                                 "") <> 0 Then Exit Try

            '数量セルスタイル
            If SpdComm.AddNamedStyle_Currency(
                    spdMain,
                    C_STYLENAME_SUR,
                    FK01.gKetaSUR_SYOSU_DISP,
                    -9999999.0,
                    9999999.0,
                    True,
                    strErrMsg,
                    True,
                    True,
                    True,
                    FarPoint.Win.Spread.CellHorizontalAlignment.Right,
                    FarPoint.Win.Spread.CellVerticalAlignment.Center,
                    FarPoint.Win.Spread.CellType.LeadingZero.No) <> 0 Then Exit Try

            ' The hidden DataNo column holds each detail row's record number. It stays empty on
            ' supplier header rows, which is how the double-click handler and ExcelOut tell the
            ' two row kinds apart.
            m_shtMain.Columns(enmCol.DataNo).Visible = False

            ' This line is reached only when every style registration returned 0.
            intRtn = 0
        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' 0 lets the constructor continue; -255 makes it stop.
        Return intRtn

    End Function

#End Region

#Region "検索処理"

    Private Sub btnSyosai_Click(sender As Object, e As EventArgs) Handles btnSyosai.Click

        Exit Sub

    End Sub

    ''' <summary>
    ''' 検索ボタンClick処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click

        ' Besides errors, this variable carries the zero-result and cancel notices, which the
        ' Finally block shows with the same exclamation box.
        Dim strErrMsg As String = ""

        Dim frmWk As Form
        Dim pWnd As IntPtr

        Try
            ' The Finally block re-enables the form and restores the cursor on every exit path,
            ' including each Exit Sub below.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'チェック処理
            If FncErrCheck() < 0 Then Exit Sub

            'スプレッドクリア
            pnl2.Visible = False

            ' The progress form is created with this form as its owner and has two stages, data
            ' fetch and data display.
            frmWk = Me
            '集計中画面を表示する。
            MDL_LG04_Main.m_frmSyori = New FRM_COM09_001(frmWk, True, {"データ取得中", "データ表示中"})
            MDL_LG04_Main.m_frmSyori.SetBarValue(1, 0, 0)

            '集計データを取得する
            If GetHinYoteiData() < 0 Then Exit Sub

            '件数０件の場合、その旨表示して終了
            If MDL_LG04_001.m_dtJyu.Rows.Count < 1 Then
                ' An empty result is reported as a notice rather than a failure. Init mode then
                ' hides the result panel and returns focus to the condition fields.
                strErrMsg = "集計結果は０件でした。"
                Call SubChangeMode(MyMode.Init)
                Exit Sub
            End If

            ' ShowData calls CountUp(1) once for each record, and one more CountUp(1) follows
            ' below. For example, with 120 records the second stage is given 120 here.
            MDL_LG04_Main.m_frmSyori.SetBarValue(MDL_LG04_001.m_dtJyu.Rows.Count, 0, 0)

            '一覧表にデータを表示する
            If ShowData() < 0 Then Exit Sub

            pnl2.Visible = False

            '集計中画面へ終了通知
            MDL_LG04_Main.m_frmSyori.CountUp(1)

            ' Lets the progress form process a pending click on its cancel button before
            ' CancelClicked is read.
            Application.DoEvents()

            '中止ボタンがクリックされた場合
            If MDL_LG04_Main.m_frmSyori.CancelClicked() Then
                ' If cancel is clicked after the grid is built, the grid stays filled, but Exit
                ' Sub skips the switch to Hyoji, so the result panel stays hidden.
                strErrMsg = "処理を中止しました。"
                Exit Sub
            End If


            ' Activating (0,1) and scrolling it to the top-left first moves the view to the first
            ' row. Activating (0,0) with Nearest then leaves the view there and puts the active
            ' cell in the first column.
            spdMain.ActiveSheet.SetActiveCell(0, 1)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

            spdMain.ActiveSheet.SetActiveCell(0, 0)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            '前面に移動する
            pWnd = Me.Handle
            ' This form is brought to the front before the progress form closes, so focus returns
            ' here and not to another window.
            FK01.FK01_FncToTopGamen(pWnd, strErrMsg)

            '集計中画面を閉じる
            MDL_LG04_Main.m_frmSyori.Close()
            ' Clearing the shared reference stops the Finally block from closing the progress form
            ' a second time.
            MDL_LG04_Main.m_frmSyori = Nothing

            Me.Enabled = True

            Me.Cursor = Cursors.Default

            'モード設定(表示)
            Call SubChangeMode(MyMode.Hyoji)


        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            ' The Finally block closes the progress form on every path that left it open, such as
            ' errors, zero results and cancels. The inner Try swallows any close error so that
            ' re-enabling the form always runs.
            Try
                '集計中画面を閉じる
                If MDL_LG04_Main.m_frmSyori IsNot Nothing Then
                    pWnd = Me.Handle
                    FK01.FK01_FncToTopGamen(pWnd, "")
                    MDL_LG04_Main.m_frmSyori.Close()
                    MDL_LG04_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            ' A single box shows whichever message is set, whether an error, the zero-result
            ' notice or the cancel notice.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' チェック処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncErrCheck() As Integer

        ' Errors from this check are shown inside the method at Err_F. The Finally block shows
        ' only messages raised by exceptions.
        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            ' The range is checked only when both bounds are filled; a blank bound always passes.
            ' The fields hold fixed-width eight-digit yyyyMMdd strings, so comparing them as
            ' strings gives the same order as comparing the dates.
            If Trim(txtKikanFr.Text) <> "" And Trim(txtKikanTo.Text) <> "" Then
                If txtKikanFr.Text > txtKikanTo.Text Then
                    ' Focus moves to the end field, which is the one the user is expected to
                    ' correct.
                    Me.ActiveControl = txtKikanTo
                    strErrMsg = "期間の範囲指定が不正です"
                    ' GoTo jumps past the success assignment, so intRtn stays -255 and
                    ' btnSearch_Click stops.
                    GoTo Err_F
                End If
            End If

            intRtn = 0
            ' Exit Try skips the Err_F block on success.
            Exit Try


            '------------------------------
            '   画面へエラーメッセージを表示する 
            '------------------------------
Err_F:
            '入力を可能にする
            Me.Enabled = True

            ' The form is re-enabled here before the message box, because the caller disabled it
            ' and the box needs the form usable.
            Me.Cursor = Cursors.Default

            MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Clearing the text keeps the Finally block from showing the same message twice.
            strErrMsg = ""

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        ' Returns 0 when the range is valid and -255 when the check fails or throws.
        Return intRtn

    End Function

    ''' <summary>
    ''' 発注データ読込処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHinYoteiData() As Integer

        ' Fills the shared m_Joken from the screen and then calls MDL_LG04_001.GetData. GetData
        ' leaves its result in the module's m_dtJyu and m_kikanList, which ShowData reads next.
        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            ' The condition setters run before GetData because GetData reads its filters from
            ' m_Joken and not from the controls.
            MDL_LG04_Main.m_Joken.SetKikanFr(txtKikanFr.Text)
            MDL_LG04_Main.m_Joken.SetKikanTo(Trim(txtKikanTo.Text))
            MDL_LG04_Main.m_Joken.HinBnrCd1 = Trim(txtHinBnrCd1.Text)
            ' If no office is selected, SelectedItem is Nothing and the exception path reports the
            ' failure.
            MDL_LG04_Main.m_Joken.denJigyouCd = CStr(cboDenJigyou.SelectedItem.Tag)

            'データ取得中 / データ表示中
            MDL_LG04_Main.m_frmSyori.SetBarValue(1, 0, 0)

            'データ読込処理
            If MDL_LG04_001.GetData(strErrMsg) < 0 Then Exit Try

            '集計中画面へ終了通知
            MDL_LG04_Main.m_frmSyori.CountUp(0)

            ' Lets a cancel click on the progress form be seen once the fetch has finished.
            Application.DoEvents()

            '中止ボタンがクリックされた場合
            If MDL_LG04_Main.m_frmSyori.CancelClicked() Then
                ' A cancel after the fetch returns -255, so btnSearch_Click stops and its Finally
                ' block closes the progress form.
                strErrMsg = "処理を中止しました。"
                Exit Try
            End If

            ' Success is reported only after GetData returned a non-negative value and no cancel
            ' was seen.
            intRtn = 0
            Exit Try

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' データを画面表示する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShowData() As Integer

        ' Rebuilds the grid from scratch on each call. It adds one column per m_kikanList entry
        ' after the fixed columns and then writes one header row for each supplier and one detail
        ' row for each record. It returns 0 only when every record was written and no cancel was
        ' seen.
        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Dim drArr() As DataRow
        Dim intRow As Integer

        'LG04
        Dim YoubiColR As New List(Of Integer)
        ' These lists collect the sheet column indexes of the Sunday (red) and Saturday (blue)
        ' days. After the rows are written, they are used to draw a coloured left border down
        ' those columns.
        Dim YoubiColB As New List(Of Integer)

        Try

            ' Despite its name, this is the index of the last day column. For example, with
            ' ListEnd = 6 and 10 period entries it is 6 - 1 + 10 = 15, so the day columns are 6
            ' through 15.
            Dim KIKAN_LISTED_START_COL As Integer =
                CInt(enmCol.ListEnd) - 1 + MDL_LG04_001.m_kikanList.Count

            '---------------------------------------------------------------
            '画面クリア
            '---------------------------------------------------------------
            m_shtMain.RowCount = 0
            ' Day columns from a previous search are removed before new ones are added. Otherwise
            ' the column count would grow with each search.
            If m_shtMain.Columns.Count > enmCol.ListEnd Then
                m_shtMain.Columns.Remove(enmCol.ListEnd, m_shtMain.Columns.Count - enmCol.ListEnd)
            End If
            ' Inserts exactly one column at ListEnd for each period entry, so the entry at index i
            ' sits in column ListEnd + i.
            m_shtMain.Columns.Add(CInt(enmCol.ListEnd), MDL_LG04_001.m_kikanList.Count)
            ' Sets the width of all day columns, from ListEnd up to the last day column computed
            ' above, to 30 in one call.
            m_shtMain.Columns(CInt(enmCol.ListEnd), KIKAN_LISTED_START_COL).Width = 30

            For intCount As Integer = 0 To MDL_LG04_001.m_kikanList.Count - 1
                ' Only entries whose ColSpan is not -1 start a month label in header row 0, and
                ' that label spans ColSpan columns. A span above 1 shows year and month; a span of
                ' 1 shows only the month, to fit one column.
                If MDL_LG04_001.m_kikanList(intCount).ColSpan <> -1 Then
                    m_shtMain.ColumnHeader.Cells(0, (intCount + CInt(enmCol.ListEnd))).ColumnSpan =
                        CInt(MDL_LG04_001.m_kikanList(intCount).ColSpan)
                    If MDL_LG04_001.m_kikanList(intCount).ColSpan > 1 Then
                        m_shtMain.ColumnHeader.Cells(0, intCount + CInt(enmCol.ListEnd)).Text =
                            MDL_LG04_001.m_kikanList(intCount).dateYmd.ToString(
                                "yyyy年MM月", DateTimeFormatInfo.InvariantInfo)
                    Else
                        m_shtMain.ColumnHeader.Cells(0, intCount + CInt(enmCol.ListEnd)).Text =
                            MDL_LG04_001.m_kikanList(intCount).dateYmd.ToString(
                                "MM月", DateTimeFormatInfo.InvariantInfo)
                    End If
                End If

                ' Header row 1 holds the day of the month, and row 2 holds the weekday text from
                ' the period entry.
                m_shtMain.ColumnHeader.Cells(
                        1, intCount + CInt(enmCol.ListEnd)).Text =
                            MDL_LG04_001.m_kikanList(intCount).dateYmd.ToString("dd")

                m_shtMain.ColumnHeader.Cells(2, intCount + CInt(enmCol.ListEnd)).Text =
                        MDL_LG04_001.m_kikanList(intCount).Youbi

                ' Sunday ("日") is shown in red and Saturday ("土") in blue. The matching column
                ' indexes are saved for the borders below, and ExcelOut applies the same colours.
                Select Case MDL_LG04_001.m_kikanList(intCount).Youbi
                    Case "日"
                        m_shtMain.ColumnHeader.Cells(2, intCount + CInt(enmCol.ListEnd)).ForeColor =
                            Color.Red
                        YoubiColR.Add(intCount + CInt(enmCol.ListEnd))
                    Case "土"
                        m_shtMain.ColumnHeader.Cells(2, intCount + CInt(enmCol.ListEnd)).ForeColor =
                            Color.Blue
                        YoubiColB.Add(intCount + CInt(enmCol.ListEnd))
                End Select
            Next

            ' The row header stays hidden, matching SetSpdDefine.
            m_shtMain.RowHeader.Visible = False

            '---------------------------------------------------------------
            'Data行セット
            '---------------------------------------------------------------
            drArr = MDL_LG04_001.m_dtJyu.Select("", "SIRSK_CD ASC, HIN_CD ASC, HAIT_YMD ASC, HAIT_TIME ASC")

            For ary As Integer = 0 To drArr.Length - 1
                Dim dr As DataRow = drArr(ary)

                'SirCd Group Header Row
                If (ary = 0 OrElse CStr(drArr(ary - 1).Item("SIRSK_CD")) <> CStr(drArr(ary).Item("SIRSK_CD"))) Then
                    intRow = m_shtMain.RowCount
                    m_shtMain.AddRows(m_shtMain.RowCount, 1)
                    ' The Khaki back colour marks supplier header rows. ExcelOut copies each row's
                    ' back colour onto the header rows of the sheet.
                    m_shtMain.Rows(intRow).BackColor = System.Drawing.Color.Khaki
                    m_shtMain.Cells(intRow, 0, intRow, CInt(enmCol.TokskRm)).StyleName = C_STYLENAME_TEXT
                    m_shtMain.Cells(intRow, CInt(enmCol.JyuNo), intRow, CInt(enmCol.JyuNo)).StyleName =
                        C_STYLENAME_TEXT_RIGHT
                    m_shtMain.Cells(intRow, CInt(enmCol.ListEnd),
                        intRow, CInt(enmCol.ListEnd) + MDL_LG04_001.m_kikanList.Count - 1).StyleName =
                            C_STYLENAME_TEXT_CENTER
                    ' The supplier code and short name go into the DenpyoSyurui cell, which spans
                    ' ListEnd columns. DataNo stays empty on this row.
                    m_shtMain.Cells(intRow, CInt(enmCol.DenpyoSyurui)).ColumnSpan =
                        CInt(enmCol.ListEnd)
                    m_shtMain.Cells(intRow, CInt(enmCol.DenpyoSyurui)).Text =
                        CStr(dr.Item("SIRSK_CD")) & " " & CStr(dr.Item("SIRSK_RM"))
                End If

                ' Each detail row gets the same three styles as a header row before
                ' ShowData_SirRow fills its cells.
                intRow = m_shtMain.RowCount
                m_shtMain.AddRows(m_shtMain.RowCount, 1)
                m_shtMain.Cells(intRow, 0, intRow, CInt(enmCol.TokskRm)).StyleName = C_STYLENAME_TEXT
                m_shtMain.Cells(intRow, CInt(enmCol.JyuNo), intRow, CInt(enmCol.JyuNo)).StyleName =
                    C_STYLENAME_TEXT_RIGHT
                m_shtMain.Cells(intRow, CInt(enmCol.ListEnd),
                    intRow, CInt(enmCol.ListEnd) + MDL_LG04_001.m_kikanList.Count - 1).StyleName =
                        C_STYLENAME_TEXT_CENTER

                '発注明細行セット処理
                If ShowData_SirRow(intRow, dr) < 0 Then Exit Try

                'スプレッド(表示)へ進捗通知
                MDL_LG04_Main.m_frmSyori.CountUp(1)

                ' Processing pending messages on every record keeps the progress bar moving and
                ' lets a cancel click stop the loop.
                Application.DoEvents()

                '中止ボタンがクリックされた場合
                If MDL_LG04_Main.m_frmSyori.CancelClicked() Then
                    ' Cancelling leaves a partly filled grid and returns -255.
                    strErrMsg = "処理を中止しました。"
                    Exit Try
                End If

            Next
            ' Each range starts at row 0 and covers RowCount rows and one column. Because the
            ' border sets only the left side, the result is a single red vertical line down each
            ' Sunday column.
            For each1 As Integer = 0 To YoubiColR.Count - 1
                Dim b As New FarPoint.Win.Spread.Model.CellRange(
                    0, YoubiColR.Item(each1), m_shtMain.RowCount, 1)
                Dim leftLine As New FarPoint.Win.ComplexBorderSide(
                    FarPoint.Win.ComplexBorderSideStyle.ThinLine, Color.Red)
                m_shtMain.SetOutlineBorder(
                    b, New ComplexBorder(leftLine, Nothing, Nothing, Nothing))
            Next

            ' Draws the same single-line left border in blue down each Saturday column.
            For each1 As Integer = 0 To YoubiColB.Count - 1
                Dim b As New FarPoint.Win.Spread.Model.CellRange(
                    0, YoubiColB.Item(each1), m_shtMain.RowCount, 1)
                Dim leftLine As New FarPoint.Win.ComplexBorderSide(
                    FarPoint.Win.ComplexBorderSideStyle.ThinLine, Color.Blue)
                m_shtMain.SetOutlineBorder(
                    b, New ComplexBorder(leftLine, Nothing, Nothing, Nothing))
            Next

            ' Success is returned only after every record row and every weekend border has been
            ' written.
            intRtn = 0
            Exit Try

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Fills the detail row at sheet index PI_SpdIdx from one record, including its type label and
    ''' colour, its item and order fields, and the shading of its day columns. It returns 0 on
    ''' success and -255 if any field access throws.
    ''' </summary>
    Private Function ShowData_SirRow(ByVal PI_SpdIdx As Integer,
                                     ByRef PI_dr As DataRow) _
                                        As Integer

        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            ' Day column i of the period is sheet column myDataCol + i.
            Dim myDataCol As Integer = CInt(enmCol.ListEnd)
            Dim myDataColendIdx As Integer = CInt(enmCol.ListEnd) + MDL_LG04_001.m_kikanList.Count - 1

            ' The record number goes into the hidden DataNo column, where the double-click handler
            ' reads it to launch order entry.
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DataNo)).Text = CStr(PI_dr.Item("DATA_NO"))
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).Text = CStr(PI_dr.Item("DATA_SYU"))
            ' The type cell is coloured by record type: estimate, reservation, open order, shipped
            ' or returned. Any other type keeps the default colour.
            Select Case CStr(PI_dr.Item("DATA_SYU"))
                Case "見積"
                    m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).BackColor = m_colorMitumori
                Case "予約"
                    m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).BackColor = m_colorJyuYoyaku
                Case "受注残"
                    m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).BackColor = m_colorJyuZan
                Case "出荷済"
                    m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).BackColor = m_colorJyuSumi
                Case "返却済"
                    m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.DenpyoSyurui)).BackColor = m_colorJyuHenSumi
            End Select
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.HinCd)).Text = CStr(PI_dr.Item("HIN_CD"))
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.HinNm1)).Text = CStr(PI_dr.Item("HIN_NM1"))
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.JyuNo)).Text = CStr(PI_dr.Item("JYU_NO"))
            m_shtMain.Cells(PI_SpdIdx, CInt(enmCol.TokskRm)).Text = CStr(PI_dr.Item("TOKSK_RM"))

            ' A day is shaded when its Ymd string falls between HAIT_YMD and HENK_YMD inclusive,
            ' or when HENK_YMD is blank and the day is on or after HAIT_YMD. The values are
            ' compared as strings. For example, if HAIT_YMD equals entry 2's Ymd and HENK_YMD
            ' equals entry 4's, columns ListEnd+2 to ListEnd+4 are shaded.
            For each1 As Integer = 0 To MDL_LG04_001.m_kikanList.Count - 1
                If (MDL_LG04_001.m_kikanList.Item(each1).Ymd >= CStr(PI_dr.Item("HAIT_YMD")) _
                    And MDL_LG04_001.m_kikanList.Item(each1).Ymd <=
                        CStr(PI_dr.Item("HENK_YMD"))) _
                Or (CStr(PI_dr.Item("HENK_YMD")).Trim() = "" _
                    And MDL_LG04_001.m_kikanList.Item(each1).Ymd >= CStr(PI_dr.Item("HAIT_YMD"))) Then

                    ' Day cells get the same colour as the type cell. They get no text, so the
                    ' colour alone carries the meaning.
                    Select Case CStr(PI_dr.Item("DATA_SYU"))
                        Case "見積"
                            m_shtMain.Cells(PI_SpdIdx, myDataCol + each1).BackColor = m_colorMitumori
                        Case "予約"
                            m_shtMain.Cells(PI_SpdIdx, myDataCol + each1).BackColor = m_colorJyuYoyaku
                        Case "受注残"
                            m_shtMain.Cells(PI_SpdIdx, myDataCol + each1).BackColor = m_colorJyuZan
                        Case "出荷済"
                            m_shtMain.Cells(PI_SpdIdx, myDataCol + each1).BackColor = m_colorJyuSumi
                        Case "返却済"
                            m_shtMain.Cells(PI_SpdIdx, myDataCol + each1).BackColor = m_colorJyuHenSumi
                    End Select

                End If
            Next

            ' Returns 0 once the row's cells and its shaded days are written.
            intRtn = 0
            Exit Try

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

#End Region

#Region "画面制御モード"


    ''' <summary>
    ''' 画面モードの定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode As Integer
        ''' <summary>
        ''' InitErr is set after a failed Load and disables the conditions. Init is the
        ''' condition-entry state. Hyoji is the state in which the result grid is shown.
        ''' </summary>
        InitErr = 0
        Init
        Hyoji
    End Enum

    ''' <summary>
    ''' モードセット処理
    ''' </summary>
    ''' <param name="PI_Mode">画面モード</param>
    ''' <remarks></remarks>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

        ' Maps each mode to panel visibility, focus and function-button states, and stores the
        ' mode in m_mode.
        Dim strErrMsg As String = ""

        Try

            '----------------------------------------------------------------
            'ボタン使用可不可定義
            '----------------------------------------------------------------

            Select Case PI_Mode

                ' InitErr hides the condition panel and sets every function button from F5 to F11
                ' out of use, so the screen cannot be operated.
                Case MyMode.InitErr
                    pnl1.Visible = False
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)
                ' Init shows the condition panel, hides the result panel and puts focus on the
                ' classification code field. All function buttons stay out of use because there is
                ' nothing to export.
                Case MyMode.Init
                    pnl1.Visible = True
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)

                    Me.ActiveControl = txtHinBnrCd1
                    pnl2.Visible = False

                ' Hyoji enables only F10, the Excel export, which works from the grid shown here,
                ' and moves focus to the grid.
                Case MyMode.Hyoji
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.CanUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    pnl2.Visible = True
                    Me.ActiveControl = spdMain

                ' Reached only when an integer outside the enum's values is cast to MyMode. The
                ' invalid value is reported in the message.
                Case Else

                    strErrMsg = "入力パラメータが不正です。" & vbCrLf & "PI_Mode = " & CStr(CInt(PI_Mode)) & "  SubChangeModeプロシージャ"

            End Select

            '----------------------------------------------------------------
            'モード変更
            '----------------------------------------------------------------
            m_mode = PI_Mode


        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' セルのダブルクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub spdMain_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles spdMain.CellDoubleClick

        ' Opens the order-entry program for the double-clicked detail row. Before starting the
        ' executable, it checks the user's rights, checks that the program is not already shown
        ' here, and registers it so it cannot run on another terminal. It then waits for the new
        ' window to appear in the active-program table.
        Dim strErrMsg As String = ""
        Dim lngRet As Integer

        Dim Cmd As String
        Dim iBuf As Integer

        Dim strWork As String
        Dim strPG As String
        Dim strEXE As String

        Try

            iBuf = e.Row
            ' Double-clicks on column headers are ignored.
            If e.ColumnHeader Then Exit Try

            '操作権限をチェック
            If FK01.FK01_Kengen_CanUse(m_nKyokaKbn_Jyu) = False Then
                Exit Try
            End If

            ' The order-entry program ID is used for the table checks and the executable name for
            ' the launch. strWork is the program's display name, used in messages.
            strPG = C_JYU_PGID
            strEXE = C_JYU_EXENAME
            strWork = "受注入力"

            ' Header rows have an empty DataNo cell, and CInt of an empty value gives 0. The check
            ' below therefore ignores double-clicks on supplier header rows.
            iBuf = CInt(m_shtMain.Cells(iBuf, CInt(enmCol.DataNo)).Value)
            If iBuf = 0 Then
                Exit Try
            End If

            ' The Finally block re-enables the form and restores the cursor on every exit path.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' The command line is space-separated: company code, input user, terminal ID, terminal
            ' name, a literal 0, the immediate-edit keyword and the record number.
            Cmd = FK01.gstrKaiCd & " " & FK01.gstrInpMan & " " & _
                  FK01.gstrTanmatu & " " & FK01.gstrTanmatuName & " 0 " & _
                  "即時修正 " & CStr(iBuf)

            '新たに起動する画面が既に表示されているかチェック
            lngRet = FK01.FK01_FncCheckHyojiPG(strPG, Nothing, strErrMsg)
            ' A negative return means the check itself failed, and its message is already in
            ' strErrMsg.
            If lngRet < 0 Then Exit Try
            ' 15 means the program is already displayed on this terminal. The user is asked to
            ' close it first, and nothing is launched.
            If lngRet = 15 Then
                'エラーメッセージ編集
                MessageBox.Show(
                    strWork & "は表示中です。先に閉じてください",
                    C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            '起動中PG壱覧に登録(他のPCで同一PGが起動されていないか)
            Dim SaiKidouCheck As String = ""
            Dim SaiKidouTime As String = ""
            ' A non-zero return stops the launch. A positive value means the program is running on
            ' another terminal, and the message is built from the returned SaiKidouTime. A
            ' negative value keeps the message FK01 supplied.
            lngRet = FK01.FK01_FncEntry_PGID(strPG, SaiKidouCheck, SaiKidouTime, strErrMsg, False)
            If lngRet <> 0 Then
                If lngRet > 0 Then
                    strErrMsg = "他の端末で 『" & SaiKidouTime & "』 が起動されているため、" _
                                        & vbCrLf & "この端末で 『" & strWork & "』 を起動することはできません。"
                End If
                Exit Try
            End If

            ' Process.Start returns Nothing when no new process was started. The failure text is
            ' put in front of any message already held.
            If Process.Start(strEXE, Cmd) Is Nothing Then
                strErrMsg = "プログラムの起動に失敗しました。" & vbCrLf & strErrMsg
                Exit Try
            End If

            'Windowの起動を待つ
            Dim intCnt As Integer = 0
            ' Polls every 100 ms until the new program's window handle appears. A result of 15
            ' means not yet; after more than 50 misses (about 5 seconds) the loop stops quietly.
            ' Any other result clears the message, because ReadPgHandle has already shown it, and
            ' stops.
            Do While True
                Threading.Thread.Sleep(100)

                lngRet = ReadPgHandle(strPG, strErrMsg)
                Select Case lngRet
                    Case 0
                        Exit Do
                    Case 15
                        intCnt += 1
                        If intCnt > 50 Then
                            Exit Do
                        End If
                    Case Else
                        strErrMsg = ""
                        Exit Try
                End Select

            Loop

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            ' Runs on every path, so the form is usable again whether the launch succeeded, failed
            ' or timed out.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Looks in C14_ACTIVE_PG for a row with a non-zero HWND that matches the given program ID and
    ''' this terminal and company. It returns 0 when the row exists, 15 when ExecuteAdapter returns
    ''' Com01Err.Inv, and -255 on a blank ID or a query failure. Failures are shown in a message box
    ''' here as well as returned in PO_ErrMsg.
    ''' </summary>
    Private Function ReadPgHandle(ByVal PI_PgId As String, ByRef PO_ErrMsg As String) As Integer

        Dim cstErr As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing

        Dim intRtn As Integer = -255

        Try

            PO_ErrMsg = ""

            ' The ID is trimmed before the blank check, so an ID made only of spaces counts as
            ' missing.
            PI_PgId = Trim(PI_PgId)

            PO_ErrMsg = ""

            '------------------------
            '入力パラメータチェック 
            '------------------------

            'プログラムID
            If PI_PgId = "" Then
                ' Err_F is inside the Try block, so GoTo skips straight to the end. intRtn stays
                ' -255 and the Finally block shows this message.
                PO_ErrMsg = "プログラムIDが指定されていません。"
                GoTo Err_F
            End If

            '------------------------
            'SQL文生成 
            '------------------------
            strSQL = ""

            '起動PGテーブル検索
            strSQL = strSQL & "SELECT HWND FROM C14_ACTIVE_PG "
            strSQL = strSQL & " WHERE"

            strSQL = strSQL & "   HWND <> 0 AND "

            ' Single quotes are doubled in each value so that a quote in an ID closes no string in
            ' the SQL text.
            strSQL = strSQL & "   PG_ID = '" & Replace(PI_PgId, "'", "''") & "' AND "
            strSQL = strSQL & "   TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND "
            strSQL = strSQL & "   KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' "

            ds = New DataSet
            ' A negative code from ExecuteAdapter means the query failed.
            cstErr = FK01.gcnnMain.ExecuteAdapter(strSQL, ds, "")
            If cstErr < 0 Then
                PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
                GoTo Err_F
            End If

            ' Com01Err.Inv is treated as "not registered yet", and the polling loop in the caller
            ' retries on that result.
            If cstErr = Com01Def.Com01Err.Inv Then
                intRtn = 15
                GoTo Err_F
            End If

            '------------------------
            '終了処理 
            '------------------------
            intRtn = 0

            '------------------------
            'エラー時処理
            '------------------------
Err_F:
        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


        End Try

        Return intRtn

    End Function

#Region "共通ボタン処理"

    ''' <summary>
    ''' F5, F6, F8, F9 and F11 do nothing here, and SubChangeMode keeps those buttons out of use in
    ''' every mode.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()

    End Sub

    Protected Overrides Sub SubF6Syori()

    End Sub

    Protected Overrides Sub SubF8Syori()

    End Sub

    Protected Overrides Sub SubF9Syori()

    End Sub

    ''' <summary>
    ''' Exports the grid now on screen. It asks for a target file, checks that the template exists,
    ''' opens a one-stage progress form sized to the row count, and runs ExcelOut. The Finally block
    ''' closes the progress form if ExcelOut left it open and re-enables this form.
    ''' </summary>
    Protected Overrides Sub SubF10Syori()
        Dim strErrMsg As String = ""

        Try

            Dim strFilePath As String = ""

            ' The dialog proposes a default file name in the user's temp folder. A negative return
            ' ends the export without building anything.
            If Com08.COM08_ShowOpenFileDialog("保存先のファイルを指定してください", "仕入機材確認表.xlsx",
                                              FK01.gstrMyTmpDirNm, strFilePath, strErrMsg) < 0 Then Exit Try

            ' The form is disabled only after the dialog closes, so the dialog can be used.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'テンプレートファイルチェック
            If Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                ' The message includes the full expected template path so the missing file can be
                ' identified.
                strErrMsg = "デザインファイルがありません" & vbCrLf &
                    "(" & FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            Dim frmWk As Form
            frmWk = Me
            'プレビュー作成中画面を表示する。
            MDL_LG04_Main.m_frmSyori = New FRM_COM09_001(frmWk, True, {"データ出力中"})
            ' The bar total equals the grid's row count, and ExcelOut calls CountUp(0) once per
            ' grid row.
            MDL_LG04_Main.m_frmSyori.SetBarValue(m_shtMain.RowCount, 0, 0)

            ExcelOut(strFilePath)

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            Try
                'プレビュー作成中画面を閉じる
                If MDL_LG04_Main.m_frmSyori IsNot Nothing Then
                    Dim pWnd As IntPtr = Me.Handle
                    FK01.FK01_FncToTopGamen(pWnd, "")
                    MDL_LG04_Main.m_frmSyori.Close()
                    MDL_LG04_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try


    End Sub
    Protected Overrides Sub SubF11Syori()

    End Sub

#End Region

#Region "エクセル処理"

    ''' <summary>
    ''' エクセル出力処理
    ''' </summary>
    ''' <param name="PI_FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExcelOut(ByVal PI_FilePath As String) As Integer

        ' TITLE_ROW is the first sheet row that receives the grid borders drawn after the detail
        ' rows.
        Const TITLE_ROW As Integer = 8

        ' Builds the report in memory from the template and copies the header rows, the detail
        ' rows and each cell's back colour from the grid. It then writes the document to
        ' PI_FilePath and opens the file. It returns 0 on success and -255 on failure or cancel.
        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            Dim DATA_END_COL As Integer
            Dim RowIdx As Integer 'SPDアクティブ行
            Dim ColIdx As Integer 'SPDデータ項目名
            Dim ExcelColIdx As Integer 'EXCELデータ項目名

            With XlsxReport1

                ' The output row counter is reset at the start of each export.
                m_xlsOutRowCount = 0

                '-----------------------------------
                '   テンプレートファイル名を設定
                '-----------------------------------
                .FileName = FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm

                '-----------------------------------
                '   作成開始
                '-----------------------------------
                .Report.Start(C_XLS_SHEET_NM)
                ' The report and its page must be started before any cell is written. The matching
                ' End calls come after the borders, and the Finally block calls them again as a
                ' fallback.
                .Report.File()

                .Page.Start(C_XLS_SHEET_NM, "1")
                .Page.Repeat(1)

                '会社名、日付、ページブレークキー項目
                .Cell("**会社コード", 0, 0).Value = FK01.gstrKaiCd
                ' The placeholder cells for company name and conditions are filled by name. The
                ' condition line shows the formatted period, the classification caption, and the
                ' code and name entered on screen.
                .Cell("**会社略名", 0, 0).Value = FK01.gstrKaiRyk
                .Cell("**条件", 0, 0).Value =
                    "期間：" & Com06.Com06_DayFmt(MDL_LG04_Main.m_Joken.KikanFr) & "～" & Com06.Com06_DayFmt(MDL_LG04_Main.m_Joken.KikanTo) & " " & FK01.gstrHIN_BNR1 & "：" & txtHinBnrCd1.Text & " " & lblHinBnrNm1.Text


                '-----------------------------------
                '   シートタイトル
                '-----------------------------------
                .Cell("**商品名２_タイトル", 0, 0).Value = FK01.gstrKIKAKU_TITLE

                '期間の列を明細列にコピーする
                For each01 As Integer = 0 To MDL_LG04_001.m_kikanList.Count - 1
                    ' Copies the template's first day column into each following column, giving
                    ' one formatted column per period entry. Index 0 pastes the column onto
                    ' itself.
                    .ColumnCopy(C_DSN_KIKAN_START_COL)
                    .ColumnPaste(C_DSN_KIKAN_START_COL + each01)
                Next

                '-----------------------------------
                '   ヘッダー部
                '-----------------------------------
                For each1 As Integer = 0 To MDL_LG04_001.m_kikanList.Count - 1
                    If MDL_LG04_001.m_kikanList(each1).ColSpan <> -1 Then
                        If MDL_LG04_001.m_kikanList(each1).ColSpan > 1 Then
                            ' A month label that spans several days has its year-month cells
                            ' merged. For example, ColSpan 3 at index 0 merges sheet columns 6 to
                            ' 8 on row 6.
                            .Pos(
                                C_DSN_KIKAN_START_COL + each1, C_DSN_KIKAN_YM_ROW,
                                C_DSN_KIKAN_START_COL + each1 +
                                       CInt(MDL_LG04_001.m_kikanList(each1).ColSpan) - 1, C_DSN_KIKAN_YM_ROW).Attr.MergeCells =
                                True
                            ' The **期間月 placeholder is addressed at column offset each1, so each
                            ' label lands over its own day column, as in the grid's header row 0.
                            .Cell("**期間月", each1, 0).Value =
                                MDL_LG04_001.m_kikanList(each1).dateYmd.ToString("yyyy年MM月", DateTimeFormatInfo.InvariantInfo)
                        Else
                            .Cell("**期間月", each1, 0).Value =
                                MDL_LG04_001.m_kikanList(each1).dateYmd.ToString("MM月", DateTimeFormatInfo.InvariantInfo)
                        End If
                    End If
                    ' Day-of-month and weekday cells follow the grid's header rows 1 and 2, and
                    ' Sunday and Saturday get the same red and blue font colours.
                    .Cell("**期間日", each1, 0).Value =
                        MDL_LG04_001.m_kikanList(each1).dateYmd.ToString("dd")

                    .Cell("**期間曜日", each1, 0).Value =
                        MDL_LG04_001.m_kikanList(each1).Youbi
                    Select Case MDL_LG04_001.m_kikanList(each1).Youbi
                        Case "日"
                            .Cell("**期間曜日", each1, 0).Attr.FontColor = System.Drawing.Color.Red
                        Case "土"
                            .Cell("**期間曜日", each1, 0).Attr.FontColor = System.Drawing.Color.Blue
                    End Select
                Next


                '-----------------------------------
                '   明細部
                '-----------------------------------
                ColIdx = C_DSN_KIKAN_START_COL + MDL_LG04_001.m_kikanList.Count - 1 '最終列番号
                ' ColIdx is the last day column (for 10 entries, 6 + 10 - 1 = 15). DATA_END_COL is
                ' actually the last data row: C_DSN_START_ROW + RowCount - 1, for example 9 + 20 -
                ' 1 = 28 for 20 grid rows.
                DATA_END_COL = C_DSN_START_ROW + m_shtMain.RowCount - 1 '最終行番号

                ' Each grid row becomes one sheet row. ExcelColIdx is the row offset from the
                ' detail placeholders, despite its name.
                For spdRowIdx As Integer = 0 To m_shtMain.RowCount - 1

                    ExcelColIdx = spdRowIdx

                    ' An empty DataNo marks a supplier header row. Only its label is written, and
                    ' the row's Khaki back colour is spread from column 1 to the last day column.
                    If m_shtMain.Cells(spdRowIdx, CInt(enmCol.DataNo)).Text = "" Then
                        '列名書く
                        .Cell("**状況", 0, ExcelColIdx).Value = m_shtMain.Cells(spdRowIdx, CInt(enmCol.DenpyoSyurui)).Text
                        .Cell("**状況", 0, ExcelColIdx).Attr.BackColor =
                            m_shtMain.Columns(CInt(enmCol.DataNo)).BackColor

                        ' Pos takes column and row pairs, so this range is the whole width of the
                        ' header row on the sheet.
                        .Pos(1, C_DSN_START_ROW + ExcelColIdx, ColIdx, C_DSN_START_ROW + ExcelColIdx).Attr.BackColor =
                            m_shtMain.Rows(spdRowIdx).BackColor

                    Else
                        .Cell("**状況", 0, ExcelColIdx).Value =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.DenpyoSyurui)).Text
                        .Cell("**状況", 0, ExcelColIdx).Attr.BackColor =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.DenpyoSyurui)).BackColor
                        .Cell("**商品コード", 0, ExcelColIdx).Value =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.HinCd)).Text
                        .Cell("**商品名１", 0, ExcelColIdx).Value =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.HinNm1)).Text
                        .Cell("**受注No", 0, ExcelColIdx).Value =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.JyuNo)).Text
                        .Cell("**得意先略名", 0, ExcelColIdx).Value =
                            m_shtMain.Cells(spdRowIdx, CInt(enmCol.TokskRm)).Text

                        ' Copies each day cell. RowIdx is the column offset from the first day
                        ' column, despite its name, so grid column ListEnd + k goes to offset k.
                        For colInCtr As Integer = CInt(enmCol.ListEnd) To m_shtMain.ColumnCount - 1
                            RowIdx = colInCtr - CInt(enmCol.ListEnd)

                            .Cell("**レンタル状況", RowIdx, ExcelColIdx).Value =
                                m_shtMain.Cells(spdRowIdx, colInCtr).Text

                            ' Only shaded days carry a colour across; cells left at Color.Empty
                            ' keep the template's formatting.
                            If m_shtMain.Cells(spdRowIdx, colInCtr).BackColor <> System.Drawing.Color.Empty Then
                                .Cell("**レンタル状況", RowIdx, ExcelColIdx).Attr.BackColor =
                                    m_shtMain.Cells(spdRowIdx, colInCtr).BackColor
                            End If
                        Next
                    End If

                    'スプレッド(表示)へ進捗通知
                    MDL_LG04_Main.m_frmSyori.CountUp(0)

                    ' Lets a cancel click on the progress form be seen after each row.
                    Application.DoEvents()

                    '中止ボタンがクリックされた場合
                    If MDL_LG04_Main.m_frmSyori.CancelClicked() Then
                        ' A cancel stops the export before the file is written. The Finally block
                        ' ends the report.
                        strErrMsg = "処理を中止しました。"
                        Exit Try
                    End If
                Next

                ' Hair right borders go on every cell of the block first. The thin left edge, the
                ' thin right edge and the thin line under the last row are drawn afterwards, so
                ' they replace the hair lines on the outer edges.
                .Pos(1, TITLE_ROW, ColIdx, DATA_END_COL).Attr.LineRight(AdvanceSoftware.VBReport8.BorderStyle.Hair,
                AdvanceSoftware.VBReport8.xlColor.Black)

                .Pos(1, TITLE_ROW, 1, DATA_END_COL).Attr.LineLeft(AdvanceSoftware.VBReport8.BorderStyle.Thin,
                AdvanceSoftware.VBReport8.xlColor.Black)

                .Pos(ColIdx, TITLE_ROW, ColIdx, DATA_END_COL).Attr.LineRight(AdvanceSoftware.VBReport8.BorderStyle.Thin,
                AdvanceSoftware.VBReport8.xlColor.Black)

                .Pos(1, DATA_END_COL + 1, ColIdx, DATA_END_COL + 1).Attr.LineTop(AdvanceSoftware.VBReport8.BorderStyle.Thin,
                AdvanceSoftware.VBReport8.xlColor.Black)
                ' Ending the page and report completes the document that GetDocument returns
                ' below.
                .Page.End()
                .Report.End()

                Dim pWnd As IntPtr = Me.Handle
                ' This form is brought to the front before the progress form closes. The shared
                ' reference is then cleared so SubF10Syori's Finally block does not close it
                ' again.
                FK01.FK01_FncToTopGamen(pWnd, strErrMsg)

                'プレビュー作成中画面を閉じる
                MDL_LG04_Main.m_frmSyori.Close()
                MDL_LG04_Main.m_frmSyori = Nothing

                'プレビュー画面を起動
                Dim frmPreview As New FRM_COM01_Preview(C_XLS_SHEET_NM, PI_FilePath, "", True)
                ' The finished document goes to FRM_COM01_Preview, built with the chosen file
                ' path, and ExcelOutDirect writes it out. The form is disposed straight
                ' afterwards.
                frmPreview.SetDocument(XlsxReport1.GetDocument(C_XLS_SHEET_NM))
                frmPreview.ExcelOutDirect()
                frmPreview.Dispose()
            End With

            'エクセルファイルを開く
            If Com05.Com05_CheckFileExist(PI_FilePath, False) = 0 Then System.Diagnostics.Process.Start(PI_FilePath)

            ' Success is returned only after the document was written and the open step ran.
            intRtn = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally

            ' Ends the page and report again on every path, so a failure or cancel part way
            ' through does not leave the report open. Errors from a second End after a normal
            ' finish are swallowed.
            Try
                XlsxReport1.Page.End()
                XlsxReport1.Report.End()
            Catch ex As Exception

            End Try

            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' VBReportエラー発生時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XlsxReport1_Error(sender As Object, e As ReportErrorEventArgs) Handles XlsxReport1.Error

        ' Library errors during report building are handed to the shared Com02 handler together
        ' with the report object.
        Call Com02.Com02_JudgeVBReportError(XlsxReport1, e)

    End Sub

#End Region

    ''' <summary>
    ''' <para>============================================================</para>
    ''' <para>[機能]  : 前回起動時のiniファイルから情報を読み込む</para>
    ''' <para>[引数]  : 無し</para>
    ''' <para>[戻値]  : 0:正常終了, 0:以外異常終了</para>
    ''' <para>============================================================</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ReadIni() As Integer

        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            ' No per-form settings are read; the Try block only sets the success code.
            intRtn = 0
            Exit Try

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' <para>============================================================</para>
    ''' <para>[機能]  : 処理終了時に個別の情報をiniファイルに記録する</para>
    ''' <para>[引数]  : 無し</para>
    ''' <para>[戻値]  : 0:正常終了, 0:以外異常終了</para>
    ''' <para>============================================================</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private Function WriteIni() As Integer

        Dim strErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try

            ' No per-form settings are written; the Try block only sets the success code.
            intRtn = 0
            Exit Try

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf &
                st.GetMethod().ReflectedType.ToString & vbCrLf &
                    st.GetMethod().Name
        Finally
            'エラーで終了のとき、エラーメッセージを表示する
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Text tips on the grid wrap at 400 pixels wide, so long names in narrow columns can be read
    ''' in full.
    ''' </summary>
    Private Sub spdMain_TextTipFetch(ByVal sender As Object, ByVal e As TextTipFetchEventArgs) Handles spdMain.TextTipFetch
        e.WrapText = True
        e.TipWidth = 400
    End Sub

    ''' <summary>
    ''' Pulls the end of the period up to the start when it is earlier. The trimmed values are
    ''' compared as strings, so a blank end date also receives the start date.
    ''' </summary>
    Private Sub txtKikanFr_Validated(sender As Object, e As EventArgs) Handles txtKikanFr.Validated

        If Trim(txtKikanTo.Text) < Trim(txtKikanFr.Text) Then
            txtKikanTo.Text = txtKikanFr.Text
        End If

    End Sub
#Region "定数Enum定義"
    ''' <summary>
    ''' 列番号
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmCol As Integer
        ''' <summary>
        ''' DataNo is column 0 and is hidden by SetSpdDefine.
        ''' </summary>
        DataNo = 0
        DenpyoSyurui
        HinCd
        HinNm1
        JyuNo
        TokskRm
        ''' <summary>
        ''' ListEnd equals the number of fixed columns (6) and is also the index of the first day
        ''' column. ShowData and ExcelOut both count day columns from it.
        ''' </summary>
        ListEnd
    End Enum

#End Region


#Region "定数/変数定義"

    ''' <summary>
    ''' Named styles registered by SetSpdDefine and assigned to cells by name in ShowData.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    Private Const C_STYLENAME_TEXT_CENTER As String = "styTextCenter"
    Private Const C_STYLENAME_SUR As String = "stySur"

    ''' <summary>
    ''' プログラムID
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_JYU_PGID As String = "D06"

    ''' <summary>
    ''' The executable started by a grid double-click. It is paired with C_JYU_PGID, which is used
    ''' for the rights check and the active-program table lookups.
    ''' </summary>
    Private Const C_JYU_EXENAME As String = "FkHb_D06.exe"

    ''' <summary>
    ''' 画面タイトル
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_XLS_SHEET_NM As String = "仕入機材確認表"

    ''' <summary>
    ''' エクセル出力開始行
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_DSN_START_ROW As Integer = 9

    ''' <summary>
    ''' エクセル出力開始列(期間)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_DSN_KIKAN_START_COL As Integer = 6

    ''' <summary>
    ''' エクセル出力行(期間年月)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_DSN_KIKAN_YM_ROW As Integer = 6

    ''' <summary>
    ''' 画面モード格納
    ''' </summary>
    ''' <remarks></remarks>
    Private m_mode As MyMode

    ''' <summary>
    ''' アクセス権情報
    ''' </summary>
    ''' <remarks></remarks>
    Private m_nKyokaKbn_Jyu As Integer

    ''' <summary>
    ''' 出力行数
    ''' </summary>
    ''' <remarks></remarks>
    Private m_xlsOutRowCount As Integer

    ''' <summary>
    ''' Set by SetSpdDefine to spdMain's active sheet; every later read and write of the grid goes
    ''' through it.
    ''' </summary>
    Private m_shtMain As SheetView

    ''' <summary>
    ''' One colour per record type, used for both the type cell and the shaded day cells. ExcelOut
    ''' copies these colours into the exported sheet.
    ''' </summary>
    Private m_colorMitumori As Drawing.Color = Color.Aqua
    Private m_colorJyuYoyaku As Drawing.Color = Color.SandyBrown
    Private m_colorJyuZan As Drawing.Color = Color.Pink
    Private m_colorJyuSumi As Drawing.Color = Color.Gold
    Private m_colorJyuHenSumi As Drawing.Color = Color.LightBlue

#End Region

    ''' <summary>
    ''' <para>============================================================</para>
    ''' <para>[機能]  : エクセルデザインシート名</para>
    ''' <para>[引数]  : なし</para>
    ''' <para>[戻値]  :  </para>
    ''' <para>============================================================</para>
    ''' </summary>
    Public m_ExcelTemplateNm As String

End Class
