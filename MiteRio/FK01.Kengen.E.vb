' 権限 (M30_KENGEN の許可区分)。E の FK01_GetKengen が main に来るまでの最小限 (得意先登録・取込が使う)。
' 許可区分 0:使用不可 1:照会のみ 2:追加・変更 3:追加・変更・削除。担当者とプログラムの行が無ければ 3
Partial Public Module FK01

    ' 0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_GetKengen(ByVal PI_PgId As String, ByVal PI_TanCd As String, ByRef PO_Kengen As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Select Case gcnnMain.ExecuteAdapter("SELECT KYOKA_KBN FROM M30_KENGEN WHERE KAISYA_CD = @p0 AND TAN_CD = @p1 AND PG_ID = @p2", ds, "M30", gstrKaiCd, PI_TanCd, PI_PgId)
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

    Public Function FK01_Kengen_CanAdd(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 2
    End Function
    Public Function FK01_Kengen_CanEdit(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 2
    End Function
    Public Function FK01_Kengen_CanDel(ByVal PI_Kengen As Integer) As Boolean
        Return PI_Kengen >= 3
    End Function

End Module
