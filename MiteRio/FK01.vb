''' <summary>
''' 業務共通のグローバル変数と共通関数。起動時 (StartUp) に設定ファイルと起動引数から設定する。
''' </summary>
Public Module FK01

    ''' <summary>
    ''' The shared connection used by every database call in FK01 and FK02. It must be assigned
    ''' before any of them runs.
    ''' </summary>
    Public gcnnMain As Com01

    Public gstrPgID As String = ""              'プログラムID
    Public gstrPgNm As String = ""              'プログラム名
    Public gstrKaiCd As String = ""             '会社コード
    Public gstrInpMan As String = ""            '入力担当者
    ''' <summary>
    ''' Identifies this terminal in the TANID column of C14_ACTIVE_PG.
    ''' </summary>
    Public gstrTanmatu As String = ""           '端末
    Public gstrTanmatuName As String = ""       '端末名
    Public gstrInpJigyou As String = ""         '入力事業所

    Public gstrExeDirNm As String = ""          'プログラムのフォルダ
    Public gstrXlsDirNm As String = ""          'テンプレートのフォルダ
    ''' <summary>
    ''' FK01_WriteOpeLog writes its OpeLog.txt here.
    ''' </summary>
    Public gstrMyTmpDirNm As String = ""        '一時ファイルのフォルダ
    Public gstrPrintOutDirNm As String = ""     'プリンターが無いときの印刷出力フォルダ
    Public gstrMyPgIniFullPath As String = ""   'プログラムごとの INI

    Public gKetaTANKA_SYOSU_DISP As Integer = 2 '単価の小数桁数 (表示)

    ' PI_Value を小数 PI_Keta 桁で端数処理する (0:切捨 1:切上 2:四捨五入、いずれも 0 から遠近で)
    Public Function FK01_RoundDecimal(ByVal PI_Value As Double, ByVal PI_Keta As Integer, ByVal PI_HsuFl As FKDef.genmKngHsuFl) As Decimal
        ' Converted to Decimal first, so the scaling and rounding below use decimal arithmetic.
        Dim decVal As Decimal = CDec(PI_Value)
        ' 10 ^ PI_Keta is computed as Double, then converted. Example: 2 digits gives 100.
        Dim decPow As Decimal = CDec(10 ^ PI_Keta)
        Select Case PI_HsuFl
            Case FKDef.genmKngHsuFl.Kiriage
                ' Rounds the magnitude up, then restores the sign. Example: -1.231 with 2 digits:
                ' 123.1 rounds up to 124, times -1 gives -124, divided by 100 gives -1.24.
                Return Math.Sign(decVal) * Math.Ceiling(Math.Abs(decVal) * decPow) / decPow
            Case FKDef.genmKngHsuFl.Sisyagonyu
                ' Example: 1.235 gives 1.24 and -1.235 gives -1.24.
                Return Math.Round(decVal, PI_Keta, MidpointRounding.AwayFromZero)
            Case Else
                ' Truncates toward zero. Example: 1.239 with 2 digits gives 1.23. Any value not
                ' matched above also lands here.
                Return Math.Truncate(decVal * decPow) / decPow
        End Select
    End Function

    ' 担当者権限 (M30_KENGEN) と起動中プログラム一覧 (C14_ACTIVE_PG) の共通関数。
    ' 権限 KENGEN はビットの和: 1 照会、2 追加、4 修正、8 削除。担当者とプログラムの行が無ければすべて可 (15)。
    Private Const C_KENGEN_SYOKAI As Integer = 1
    Private Const C_KENGEN_ADD As Integer = 2
    Private Const C_KENGEN_EDIT As Integer = 4

    ' 担当者のプログラム権限を取得する。0 = 正常 (行が無ければ PO_Kengen = 15)、-255 = エラー
    Public Function FK01_GetKengen(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByRef PO_Kengen As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        ' Set before the query, so an Inv result (no row) leaves full rights, 15.
        PO_Kengen = 15
        PO_ErrMsg = ""
        ' Negative codes mean failure. Inv is not negative, so a missing row passes through with
        ' the default 15.
        Dim rtn As Com01Def.Com01Err = gcnnMain.ExecuteAdapter("SELECT KENGEN FROM M30_KENGEN WHERE KAISYA_CD = @p0 AND TAN_CD = @p1 AND PG_ID = @p2", ds, "", gstrKaiCd, PI_TanCd, PI_PgId)
        If rtn < 0 Then
            PO_ErrMsg = "担当者権限マスタの読み込みに失敗しました。"
            ' Unlike the other functions here, this one shows the message box itself as well as
            ' returning PO_ErrMsg.
            MessageBox.Show(PO_ErrMsg, gstrPgNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return -255
        End If
        ' Only the first row's KENGEN is used.
        If rtn = Com01Def.Com01Err.Success Then PO_Kengen = CInt(ds.Tables(0).Rows(0)("KENGEN"))
        Return 0
    End Function

    Public Function FK01_Kengen_CanUse(ByVal PI_Kengen As Integer) As Boolean
        ' Any nonzero value counts as usable, even without the inquiry bit. Example: 2 (add only)
        ' returns True.
        Return PI_Kengen <> 0
    End Function

    Public Function FK01_Kengen_CanSyokai(ByVal PI_Kengen As Integer) As Boolean
        Return (PI_Kengen And C_KENGEN_SYOKAI) <> 0
    End Function

    Public Function FK01_Kengen_CanAdd(ByVal PI_Kengen As Integer) As Boolean
        Return (PI_Kengen And C_KENGEN_ADD) <> 0
    End Function

    Public Function FK01_Kengen_CanEdit(ByVal PI_Kengen As Integer) As Boolean
        Return (PI_Kengen And C_KENGEN_EDIT) <> 0
    End Function

    ' プログラムがこの端末で表示中か。15 = 表示中 (PO_hWnd にウィンドウ)、0 = 表示されていない、-255 = エラー
    Public Function FK01_FncCheckHyojiPG(ByVal PI_PgId As String, ByRef PO_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' HWND <> 0 skips rows that FK01_FncEntry_PGID inserted with HWND 0 and whose form has not
        ' been shown yet.
        Dim rtn As Com01Def.Com01Err = gcnnMain.ExecuteAdapter("SELECT HWND FROM C14_ACTIVE_PG WHERE HWND <> 0 AND KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", ds, "", gstrKaiCd, PI_PgId, gstrTanmatu)
        If rtn < 0 Then
            PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
            Return -255
        End If
        If rtn = Com01Def.Com01Err.Inv Then Return 0
        ' The handle is stored as a 64-bit number and rebuilt through IntPtr(Long).
        PO_hWnd = New IntPtr(CLng(ds.Tables(0).Rows(0)("HWND")))
        Return 15
    End Function

    ' 起動中PG一覧に登録する (起動する側が呼ぶ)。0 = 登録、1 = 他の端末で起動中 (PO_PgId, PO_PgNm にそのプログラム)、-255 = エラー
    ' PI_SaiKidou は呼び出しがすべて False (未使用)
    Public Function FK01_FncEntry_PGID(ByVal PI_PgId As String, ByRef PO_PgId As String, ByRef PO_PgNm As String, ByRef PO_ErrMsg As String, ByVal PI_SaiKidou As Boolean) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' Looks for the same program registered by a different terminal (TANID <> this terminal).
        Dim rtn As Com01Def.Com01Err = gcnnMain.ExecuteAdapter("SELECT PG_ID, PG_NM FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID <> @p2", ds, "", gstrKaiCd, PI_PgId, gstrTanmatu)
        If rtn = Com01Def.Com01Err.Success Then
            PO_PgId = ds.Tables(0).Rows(0)("PG_ID").ToString()
            PO_PgNm = ds.Tables(0).Rows(0)("PG_NM").ToString()
            ' Falls back to the ID because the INSERT below stores PG_NM as '' until EntryActivePg
            ' fills it in.
            If PO_PgNm = "" Then PO_PgNm = PO_PgId
            Return 1
        End If
        ' Runs only on Inv, since Success has already returned 1. NOT EXISTS prevents a second row
        ' for this terminal, so calling again adds nothing.
        If rtn >= 0 Then rtn = gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, PG_NM, HWND) SELECT @p0, @p1, @p2, '', 0 " &
                                                "WHERE NOT EXISTS (SELECT * FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2)", 0, gstrKaiCd, PI_PgId, gstrTanmatu)
        If rtn < 0 Then
            PO_ErrMsg = "起動PGテーブルの登録に失敗しました。"
            Return -255
        End If
        Return 0
    End Function

    ' 起動したプログラムの画面を C14_ACTIVE_PG に載せ (表示時)、閉じたら消す (StartUp が呼ぶ)。
    ' Load の中で閉じた画面 (FK26) にも Mono は Shown を出すので、閉じた画面は載せない
    Public Sub FK01_EntryActivePg(ByVal PI_Form As Form)
        ' Shown can fire for a form closed during Load, so disposed forms are skipped. The handle
        ' is passed as Int64.
        AddHandler PI_Form.Shown, Sub() If Not PI_Form.IsDisposed Then EntryActivePg(PI_Form.Handle.ToInt64())
        ' Deletes by gstrPgID, not by anything taken from the form, and the result is ignored.
        AddHandler PI_Form.FormClosed, Sub() gcnnMain.RunSql("DELETE FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", 0, gstrKaiCd, gstrPgID, gstrTanmatu)
    End Sub

    Private Sub EntryActivePg(ByVal PI_hWnd As Long)
        Dim intCnt As Integer = 0
        ' Updates the row that FK01_FncEntry_PGID inserted, setting its name and handle. The
        ' INSERT runs only when the UPDATE succeeded and touched no row.
        Dim rtn As Com01Def.Com01Err = gcnnMain.RunSql("UPDATE C14_ACTIVE_PG SET PG_NM = @p3, HWND = @p4 WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", intCnt, gstrKaiCd, gstrPgID, gstrTanmatu, gstrPgNm, PI_hWnd)
        If rtn = Com01Def.Com01Err.Success AndAlso intCnt = 0 Then gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, PG_NM, HWND) VALUES (@p0, @p1, @p2, @p3, @p4)", 0, gstrKaiCd, gstrPgID, gstrTanmatu, gstrPgNm, PI_hWnd)
    End Sub

    ' この端末・会社で PI_PgId のウィンドウハンドルを記録する (画面が自分を登録する)。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_UpdateActivePG(ByVal PI_PgId As String, ByVal PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Dim intCnt As Integer = 0
        ' Shared by both statements. The INSERT leaves PG_NM out.
        Dim vals As Object() = {gstrKaiCd, PI_PgId, gstrTanmatu, PI_hWnd.ToInt64()}
        PO_ErrMsg = ""
        ' Short-circuit: a failed UPDATE returns -255 without trying the INSERT. The INSERT runs
        ' only when the UPDATE matched zero rows.
        If gcnnMain.RunSql("UPDATE C14_ACTIVE_PG SET HWND = @p3 WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", intCnt, vals) = Com01Def.Com01Err.Success _
            AndAlso (intCnt > 0 OrElse gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, HWND) VALUES (@p0, @p1, @p2, @p3)", intCnt, vals) = Com01Def.Com01Err.Success) Then Return 0
        PO_ErrMsg = "起動PGテーブルの更新に失敗しました。"
        Return -255
    End Function

    ' PI_hWnd の画面をこのプログラムの中で最前面にする。0 = 正常
    Public Function FK01_FncToTopGamen(ByRef PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        ' Searches only this process's open forms. A minimized form is restored before Activate.
        ' No match still returns 0.
        For Each frm As Form In Application.OpenForms
            If frm.Handle = PI_hWnd Then
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.Activate()
            End If
        Next
        Return 0
    End Function

    Public Function FK01_FncToTopGamenEx(ByRef PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        ' Delegates directly to FK01_FncToTopGamen.
        Return FK01_FncToTopGamen(PI_hWnd, PO_ErrMsg)
    End Function

End Module
