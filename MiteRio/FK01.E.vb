''' <summary>
''' 担当者権限 (M30_KENGEN) と起動中プログラム一覧 (C14_ACTIVE_PG) の共通関数。
''' 許可区分 KYOKA_KBN 0:使用不可 1:照会のみ 2:追加・変更 3:追加・変更・削除。担当者とプログラムの行が無ければ 3。
''' </summary>
Partial Public Module FK01

    ' 担当者のプログラム権限 (許可区分) を取得する。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_GetKengen(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByRef PO_Kengen As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Select Case gcnnMain.ExecuteAdapter("SELECT KYOKA_KBN FROM M30_KENGEN WHERE KAISYA_CD = @p0 AND TAN_CD = @p1 AND PG_ID = @p2", ds, "", gstrKaiCd, PI_TanCd, PI_PgId)
            Case Com01Def.Com01Err.Success
                PO_Kengen = CInt(ds.Tables(0).Rows(0)("KYOKA_KBN"))
            Case Com01Def.Com01Err.Inv
                PO_Kengen = 3
            Case Else
                PO_ErrMsg = "権限マスタの読み込みに失敗しました。"
                Return -255
        End Select
        Return 0
    End Function

    Public Function FK01_Kengen_CanUse(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 1
    End Function
    Public Function FK01_Kengen_CanSyokai(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 1
    End Function
    Public Function FK01_Kengen_CanAdd(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 2
    End Function
    Public Function FK01_Kengen_CanEdit(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 2
    End Function
    Public Function FK01_Kengen_CanDel(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 3
    End Function

    ' この端末・会社で PI_PgId のウィンドウハンドルを記録する。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_UpdateActivePG(ByVal PI_PgId As String, ByVal PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Dim intCnt As Integer = 0
        Dim vals As Object() = {gstrKaiCd, PI_PgId, gstrTanmatu, PI_hWnd.ToInt64()}
        PO_ErrMsg = ""
        If gcnnMain.RunSql("UPDATE C14_ACTIVE_PG SET HWND = @p3 WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", intCnt, vals) = Com01Def.Com01Err.Success _
            AndAlso (intCnt > 0 OrElse gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, HWND) VALUES (@p0, @p1, @p2, @p3)", intCnt, vals) = Com01Def.Com01Err.Success) Then Return 0
        PO_ErrMsg = "起動PGテーブルの更新に失敗しました。"
        Return -255
    End Function

    ' 起動したプログラムの画面を表示時に C14_ACTIVE_PG に載せ、閉じたら消す (StartUp が呼ぶ)
    Public Sub FK01_EntryActivePg(ByVal PI_Form As Form)
        AddHandler PI_Form.Shown, Sub() FK01_UpdateActivePG(gstrPgID, PI_Form.Handle, "")
        AddHandler PI_Form.FormClosed, Sub() gcnnMain.RunSql("DELETE FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", 0, gstrKaiCd, gstrPgID, gstrTanmatu)
    End Sub

    ' プログラムがこの端末で表示中か。15 = 表示中 (PO_hWnd にウィンドウ)、0 = 表示されていない、-255 = エラー
    Public Function FK01_FncCheckHyojiPG(ByVal PI_PgId As String, ByRef PO_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Select Case gcnnMain.ExecuteAdapter("SELECT HWND FROM C14_ACTIVE_PG WHERE HWND <> 0 AND KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", ds, "", gstrKaiCd, PI_PgId, gstrTanmatu)
            Case Com01Def.Com01Err.Success
                PO_hWnd = New IntPtr(CLng(ds.Tables(0).Rows(0)("HWND")))
                Return 15
            Case Com01Def.Com01Err.Inv
                Return 0
        End Select
        PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
        Return -255
    End Function

    ' 起動中PG一覧に登録する (起動する側が呼ぶ、画面の表示を待つ行 HWND = 0)。
    ' 0 = 登録、1 = 他の端末で起動中 (PO_PgId, PO_PgNm にそのプログラム)、-255 = エラー。PI_SaiKidou は呼び出しがすべて False (未使用)
    Public Function FK01_FncEntry_PGID(ByVal PI_PgId As String, ByRef PO_PgId As String, ByRef PO_PgNm As String, ByRef PO_ErrMsg As String, ByVal PI_SaiKidou As Boolean) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Dim rtn As Com01Def.Com01Err = gcnnMain.ExecuteAdapter("SELECT A.PG_ID, ISNULL(P.PG_NM, '') AS PG_NM FROM C14_ACTIVE_PG A LEFT JOIN C12_PROGRAM P ON P.KAISYA_CD = A.KAISYA_CD AND P.PG_ID = A.PG_ID " &
                                                               "WHERE A.KAISYA_CD = @p0 AND A.PG_ID = @p1 AND A.TANID <> @p2", ds, "", gstrKaiCd, PI_PgId, gstrTanmatu)
        If rtn = Com01Def.Com01Err.Success Then
            PO_PgId = ds.Tables(0).Rows(0)("PG_ID").ToString()
            PO_PgNm = ds.Tables(0).Rows(0)("PG_NM").ToString()
            If PO_PgNm = "" Then PO_PgNm = PO_PgId
            Return 1
        End If
        If rtn >= 0 Then rtn = gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, HWND) SELECT @p0, @p1, @p2, 0 " &
                                                "WHERE NOT EXISTS (SELECT * FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2)", 0, gstrKaiCd, PI_PgId, gstrTanmatu)
        If rtn < 0 Then
            PO_ErrMsg = "起動PGテーブルの登録に失敗しました。"
            Return -255
        End If
        Return 0
    End Function

    ' PI_hWnd の画面をこのプログラムの中で最前面にする。0 = 正常
    Public Function FK01_FncToTopGamen(ByRef PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        For Each frm As Form In Application.OpenForms
            If frm.Handle = PI_hWnd Then
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.Activate()
            End If
        Next
        Return 0
    End Function

    Public Function FK01_FncToTopGamenEx(ByRef PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Return FK01_FncToTopGamen(PI_hWnd, PO_ErrMsg)
    End Function

End Module
