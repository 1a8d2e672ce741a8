' 商品マスタ (M52_HIN) の検索。FK02 の他のマスタと同じ形 (結果は gusrFK02_Hin。0 = あり、15 = なし、-255 = エラー)
Partial Public Module FK02

    Public Structure gtypHin_Rec
        Public HIN_CD As String
        Public HIN_NM As String
        Public SEIBI_BNR_CD As String
        Public Sub Initialize()
            HIN_CD = "" : HIN_NM = "" : SEIBI_BNR_CD = ""
        End Sub
    End Structure

    Public gusrFK02_Hin As gtypHin_Rec

    ' PI_Owner: 呼出元の画面 (参照画面はアクティブな画面の前に開く)
    Public Function FK02_Search_Hin(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Owner As Form, ByVal PI_Siyo As FK02Siyokbn) As Integer
        gusrFK02_Hin.Initialize()
        Dim dr As DataRow = Nothing
        Dim rtn As Integer = FncSearch("商品", {"商品コード", "商品名"},
            "SELECT HIN_CD, HIN_NM, SEIBI_BNR_CD FROM M52_HIN WHERE KAISYA_CD = @p0" & SiyoSql(PI_Siyo, ""),
            "HIN_CD", "HIN_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd)
        If rtn = 0 Then SetRec(dr, gusrFK02_Hin)
        Return rtn
    End Function

End Module
