''' <summary>
''' マスタ検索 (仕入先・商品・倉庫・部課・口座・各分類)。0 = 有り、15 = 無し、-255 = エラー。見つけた行は gusrFK02_* に入る。
''' </summary>
Partial Public Module FK02

    Public Structure gtypSirsk_Rec
        ''' <summary>
        ''' Only the name columns have fields. SIRSK_CD is selected but skipped by SetRec.
        ''' </summary>
        Public SIRSK_NM1, SIRSK_NM2 As String
        Public Sub Initialize()
            SIRSK_NM1 = "" : SIRSK_NM2 = ""
        End Sub
    End Structure

    Public Structure gtypHin_Rec
        Public HIN_CD, HIN_NM As String
        Public Sub Initialize()
            HIN_CD = "" : HIN_NM = ""
        End Sub
    End Structure

    Public Structure gtypSouko_Rec
        Public SOUKO_NM As String
        Public Sub Initialize()
            SOUKO_NM = ""
        End Sub
    End Structure

    Public Structure gtypBuka_Rec
        Public BUKA_CD, BUKA_NM As String
        Public Sub Initialize()
            BUKA_CD = "" : BUKA_NM = ""
        End Sub
    End Structure

    Public Structure gtypKoza_Rec
        Public KOZA_NM As String
        Public Sub Initialize()
            KOZA_NM = ""
        End Sub
    End Structure

    ' 分類マスタ (得意先・仕入先・商品・整備分類)
    Public Structure gtypBnr_Rec
        Public BNR_NM As String
        Public Sub Initialize()
            BNR_NM = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Search resets these records with New T, not Initialize, so after a miss their strings are
    ''' Nothing rather than "".
    ''' </summary>
    Public gusrFK02_Sirsk As gtypSirsk_Rec
    Public gusrFK02_Hin As gtypHin_Rec
    Public gusrFK02_Souko As gtypSouko_Rec
    Public gusrFK02_Buka As gtypBuka_Rec
    Public gusrFK02_Koza As gtypKoza_Rec
    Public gusrFK02_TokskBnr As gtypBnr_Rec
    Public gusrFK02_SirskBnr As gtypBnr_Rec
    Public gusrFK02_HinBnr As gtypBnr_Rec
    Public gusrFK02_SeibiBnr As gtypBnr_Rec

    Public Function FK02_Search_Sirsk(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn, ByVal PI_JigyouCd As String) As Integer
        ' Search prepends the company code as @p0. Only the in-use filter is added here.
        Return Search(gusrFK02_Sirsk, "仕入先", {"仕入先コード", "仕入先名１", "仕入先名２"}, "SELECT SIRSK_CD, SIRSK_NM1, SIRSK_NM2 FROM M42_SIRSK WHERE KAISYA_CD = @p0" & SiyoSql(PI_Siyo, ""),
                      "SIRSK_CD", PI_Cd, PI_Sansyo)
    End Function

    ' PI_JigyouCd: 参照画面でこの事業所の商品を先に並べる (Nothing は並べ替えない)
    Public Function FK02_Search_Hin(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_JigyouCd As String, ByVal PI_Siyo As FK02Siyokbn) As Integer
        gusrFK02_Hin.Initialize()
        Dim dr As DataRow = Nothing
        ' Calls FncSearch directly instead of Search to supply its own ORDER BY, which uses @p1 to
        ' put the office's products first. For a direct lookup the code binds to @p2.
        Dim rtn As Integer = FncSearch("商品", {"商品コード", "品名"}, "SELECT HIN_CD, HIN_NM FROM M52_HIN WHERE KAISYA_CD = @p0" & SiyoSql(PI_Siyo, ""),
                                       "HIN_CD", "CASE WHEN JIGYOU_CD = @p1 THEN 0 ELSE 1 END, HIN_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd, If(PI_JigyouCd, ""))
        If rtn = 0 Then SetRec(dr, gusrFK02_Hin)
        Return rtn
    End Function

    ' PI_JigyouOnly: 入力事業所の倉庫に絞る
    Public Function FK02_Search_Souko(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn, ByVal PI_JigyouOnly As Boolean) As Integer
        ' With PI_JigyouOnly = False, "" is passed, and the (@p1 = '' OR ...) test switches the
        ' office filter off.
        Return Search(gusrFK02_Souko, "倉庫", {"倉庫コード", "倉庫名"}, "SELECT SOUKO_CD, SOUKO_NM FROM M50_SOUKO WHERE KAISYA_CD = @p0 AND (@p1 = '' OR JIGYOU_CD = @p1)" & SiyoSql(PI_Siyo, ""),
                      "SOUKO_CD", PI_Cd, PI_Sansyo, If(PI_JigyouOnly, FK01.gstrInpJigyou, ""))
    End Function

    ' PI_JigyouCd が空でなければその事業所の部課に絞る
    Public Function FK02_Search_Buka(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_JigyouCd As String) As Integer
        Return Search(gusrFK02_Buka, "部課", {"部課コード", "部課名"}, "SELECT BUKA_CD, BUKA_NM FROM M28_BUKA WHERE KAISYA_CD = @p0 AND (@p1 = '' OR JIGYOU_CD = @p1)",
                      "BUKA_CD", PI_Cd, PI_Sansyo, If(PI_JigyouCd, ""))
    End Function

    Public Function FK02_Search_Koza(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn) As Integer
        Return Search(gusrFK02_Koza, "口座", {"口座コード", "口座名"}, "SELECT KOZA_CD, KOZA_NM FROM M24_KOZA WHERE KAISYA_CD = @p0" & SiyoSql(PI_Siyo, ""), "KOZA_CD", PI_Cd, PI_Sansyo)
    End Function

    Public Function FK02_Search_TokskBnr(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        ' The lookup column is the real column name TOKSK_BNR_CD, not the BNR_CD alias, because
        ' the WHERE clause cannot use an alias. The same column orders the list.
        Return Search(gusrFK02_TokskBnr, "得意先分類", {"分類コード", "分類名"}, "SELECT TOKSK_BNR_CD AS BNR_CD, TOKSK_BNR_NM AS BNR_NM FROM M31_TOKSK_BNR WHERE KAISYA_CD = @p0",
                      "TOKSK_BNR_CD", PI_Cd, PI_Sansyo)
    End Function

    Public Function FK02_Search_SirskBnr(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        Return Search(gusrFK02_SirskBnr, "仕入先分類", {"分類コード", "分類名"}, "SELECT SIRSK_BNR_CD AS BNR_CD, SIRSK_BNR_NM AS BNR_NM FROM M41_SIRSK_BNR WHERE KAISYA_CD = @p0",
                      "SIRSK_BNR_CD", PI_Cd, PI_Sansyo)
    End Function

    Public Function FK02_Search_HinBnr1(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        ' Level 1 passes "" for both parent codes, so stored level-1 rows must have empty
        ' HIN_BNR_CD1 and HIN_BNR_CD2.
        Return FK02_Search_HinBnr3("", "", PI_Cd, PI_Sansyo, "1")
    End Function

    Public Function FK02_Search_HinBnr2(ByVal PI_Bnr1 As String, ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        ' Level 2 passes its level-1 parent and "" for the second parent.
        Return FK02_Search_HinBnr3(PI_Bnr1, "", PI_Cd, PI_Sansyo, "2")
    End Function

    ' 商品分類 (分類区分 PI_Kbn、上位の分類コード PI_Bnr1・PI_Bnr2)
    Public Function FK02_Search_HinBnr3(ByVal PI_Bnr1 As String, ByVal PI_Bnr2 As String, ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, Optional ByVal PI_Kbn As String = "3") As Integer
        ' Example: level-3 code "05" under parents "01" and "02" binds @p0 company, @p1 "3", @p2
        ' "01", @p3 "02", and the code as @p4.
        Return Search(gusrFK02_HinBnr, "商品分類", {"分類コード", "分類名"}, "SELECT HIN_BNR_CD AS BNR_CD, HIN_BNR_NM AS BNR_NM FROM M51_HIN_BNR " &
                      "WHERE KAISYA_CD = @p0 AND HIN_BNR_KBN = @p1 AND HIN_BNR_CD1 = @p2 AND HIN_BNR_CD2 = @p3", "HIN_BNR_CD", PI_Cd, PI_Sansyo,
                      PI_Kbn, If(PI_Bnr1, "").Trim, If(PI_Bnr2, "").Trim)
    End Function

    Public Function FK02_Search_SeibiBnr(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        Return Search(gusrFK02_SeibiBnr, "整備分類", {"分類コード", "分類名"}, "SELECT SEIBI_BNR_CD AS BNR_CD, SEIBI_BNR_NM AS BNR_NM FROM M72_SEIBI_BNR WHERE KAISYA_CD = @p0",
                      "SEIBI_BNR_CD", PI_Cd, PI_Sansyo)
    End Function

    ' コード順のマスタを引いて PO_Rec に入れる (PI_Values は @p1 以降)
    Private Function Search(Of T As Structure)(ByRef PO_Rec As T, ByVal PI_MstNm As String, ByVal PI_Titles As String(), ByVal PI_Sql As String, ByVal PI_CdCol As String,
                                               ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal ParamArray PI_Values As Object()) As Integer
        ' Resets to the type's default (strings Nothing), not to the values Initialize would give.
        PO_Rec = New T
        Dim dr As DataRow = Nothing
        ' The company code goes first so the caller's values start at @p1.
        Dim lstVal As New List(Of Object) From {FK01.gstrKaiCd}
        lstVal.AddRange(PI_Values)
        ' PI_CdCol also serves as the ORDER BY, and PI_Cd as the code preselected in the reference
        ' screen.
        Dim rtn As Integer = FncSearch(PI_MstNm, PI_Titles, PI_Sql, PI_CdCol, PI_CdCol, PI_Cd, PI_Sansyo, PI_Cd, dr, lstVal.ToArray())
        If rtn = 0 Then SetRec(dr, PO_Rec)
        Return rtn
    End Function

End Module
