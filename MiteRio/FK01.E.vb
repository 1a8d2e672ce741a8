' 起動中のプログラム (C14_ACTIVE_PG) の登録 (この端末・会社で PI_PgId のウィンドウハンドルを記録する)
Partial Public Module FK01

    ' 0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_UpdateActivePG(ByVal PI_PgId As String, ByVal PI_hWnd As IntPtr, ByRef PO_ErrMsg As String) As Integer
        Dim intCnt As Integer = 0
        Dim vals As Object() = {gstrKaiCd, PI_PgId, gstrTanmatu, PI_hWnd.ToInt64()}
        PO_ErrMsg = ""
        If gcnnMain.RunSql("UPDATE C14_ACTIVE_PG SET HWND = @p3 WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TANID = @p2", intCnt, vals) = Com01Def.Com01Err.Success _
            AndAlso (intCnt > 0 OrElse gcnnMain.RunSql("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, HWND) VALUES (@p0, @p1, @p2, @p3)", intCnt, vals) = Com01Def.Com01Err.Success) Then Return 0
        PO_ErrMsg = "起動PGテーブルの更新に失敗しました。"
        Return -255
    End Function

End Module
