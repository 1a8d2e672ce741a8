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

' 権限 (M30_KENGEN: 担当者・プログラムごとの許可区分 KYOKA_KBN 0:使用不可 1:照会のみ 2:更新可。行が無ければ更新可)
Partial Public Module FK01

    ' 0 = 正常 (PO_KyokaKbn)、-255 = エラー (PO_ErrMsg)
    Public Function FK01_GetKengen(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByRef PO_KyokaKbn As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Select Case gcnnMain.ExecuteAdapter("SELECT KYOKA_KBN FROM M30_KENGEN WHERE KAISYA_CD = @p0 AND TAN_CD = @p1 AND PG_ID = @p2", ds, "", gstrKaiCd, PI_TanCd, PI_PgId)
            Case Com01Def.Com01Err.Success : PO_KyokaKbn = CInt(ds.Tables(0).Rows(0)(0))
            Case Com01Def.Com01Err.Inv : PO_KyokaKbn = 2
            Case Else
                PO_ErrMsg = "権限マスタの読み込みに失敗しました。"
                Return -255
        End Select
        Return 0
    End Function

    Public Function FK01_Kengen_CanUse(ByVal PI_KyokaKbn As Integer) As Boolean
        Return PI_KyokaKbn >= 1
    End Function

    Public Function FK01_Kengen_CanEdit(ByVal PI_KyokaKbn As Integer) As Boolean
        Return PI_KyokaKbn >= 2
    End Function

End Module
