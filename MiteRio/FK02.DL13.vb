' マスタの検索 (得意先・現場・担当者・事業所)。PI_Sansyo = True なら参照画面で選ぶ。
' 結果は gusrFK02_* に入る。0 = あり (選択)、15 = なし (取消)、-255 = エラー
Partial Public Module FK02

    ''' <summary>
    ''' SetRec fills a field only when a selected column has the same name. TOKSK_RM and JIGYOU_CD
    ''' are selected but have no field here, so they are skipped.
    ''' </summary>
    Public Structure gtypToksk_Rec
        Public TOKSK_CD As String
        Public TOKSK_NM1 As String
        Public TOKSK_NM2 As String
        Public KEISYO_NM As String
        Public EIG_TNT_CD As String
        Public GOTANTOU As String
        ''' <summary>
        ''' A NULL in this column becomes 0 through SetRec.
        ''' </summary>
        Public HIKITORI_PRN_FL As Integer
        ''' <summary>
        ''' Fields of a new structure are Nothing. Initialize gives "" so callers can compare with
        ''' "".
        ''' </summary>
        Public Sub Initialize()
            TOKSK_CD = "" : TOKSK_NM1 = "" : TOKSK_NM2 = "" : KEISYO_NM = "" : EIG_TNT_CD = "" : GOTANTOU = ""
            HIKITORI_PRN_FL = 0
        End Sub
    End Structure

    Public Structure gtypGenba_Rec
        Public GENBA_CD As String
        Public GENBA_NM1 As String
        Public GENBA_NM2 As String
        Public GENBA_RM As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public TELNO As String
        Public GOTANTOU As String
        Public Sub Initialize()
            GENBA_CD = "" : GENBA_NM1 = "" : GENBA_NM2 = "" : GENBA_RM = "" : POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : GOTANTOU = ""
        End Sub
    End Structure

    Public Structure gtypTanto_Rec
        Public TAN_CD As String
        Public TAN_NM As String
        Public TAN_RM As String
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
        Public Sub Initialize()
            TAN_CD = "" : TAN_NM = "" : TAN_RM = "" : JIGYOU_CD = "" : JIGYOU_RM = ""
        End Sub
    End Structure

    Public Structure gtypJigyou_Rec
        Public JIGYOU_NM As String
        Public PRINT_MOJI1 As String
        Public PRINT_MOJI2 As String
        Public PRINT_MOJI3 As String
        Public Sub Initialize()
            JIGYOU_NM = "" : PRINT_MOJI1 = "" : PRINT_MOJI2 = "" : PRINT_MOJI3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Each search calls Initialize first, so a not-found, cancelled or failed search leaves an
    ''' empty record rather than the previous result.
    ''' </summary>
    Public gusrFK02_Toksk As gtypToksk_Rec
    Public gusrFK02_Genba As gtypGenba_Rec
    Public gusrFK02_Tanto As gtypTanto_Rec
    Public gusrFK02_Jigyou As gtypJigyou_Rec
    ''' <summary>
    ''' Used as the preselected code only by the customer search. The other searches preselect
    ''' PI_Cd.
    ''' </summary>
    Public gusrFK02_TokskCdTop As String = ""       '得意先の参照画面で最初に選んでおくコード

    Private Function SiyoSql(ByVal PI_Siyo As FK02Siyokbn, ByVal PI_Alias As String) As String
        ' The alias prefixes the column for joined queries. Example: SiyoOn with "TN." gives " AND
        ' TN.SIYO_KBN = 1". Any other value adds nothing.
        Return If(PI_Siyo = FK02Siyokbn.SiyoOn, " AND " & PI_Alias & "SIYO_KBN = 1", "")
    End Function

    Public Function FK02_Search_Toksk(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn, ByVal PI_JigyouCd As String) As Integer
        gusrFK02_Toksk.Initialize()
        ' 参照画面では PI_JigyouCd の事業所の得意先を先に並べる
        Dim dr As DataRow = Nothing
        ' @p0 is the company and @p1 the office. In the ORDER BY, rows whose JIGYOU_CD equals @p1
        ' sort first. For a direct lookup, FncSearch appends the code as @p2.
        Dim rtn As Integer = FncSearch("得意先", {"得意先コード", "得意先名１", "得意先名２"},
            "SELECT TOKSK_CD, TOKSK_NM1, TOKSK_NM2, TOKSK_RM, KEISYO_NM, EIG_TNT_CD, GOTANTOU, JIGYOU_CD, HIKITORI_PRN_FL FROM M32_TOKSK WHERE KAISYA_CD = @p0" & SiyoSql(PI_Siyo, ""),
            "TOKSK_CD", "CASE WHEN JIGYOU_CD = @p1 THEN 0 ELSE 1 END, TOKSK_CD", PI_Cd, PI_Sansyo, gusrFK02_TokskCdTop, dr, FK01.gstrKaiCd, If(PI_JigyouCd, ""))
        If rtn = 0 Then SetRec(dr, gusrFK02_Toksk)
        Return rtn
    End Function

    Public Function FK02_Search_Genba(ByVal PI_TokskCd As String, ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn) As Integer
        gusrFK02_Genba.Initialize()
        Dim dr As DataRow = Nothing
        Dim rtn As Integer = FncSearch("現場", {"現場コード", "現場名１", "現場名２"},
            "SELECT GENBA_CD, GENBA_NM1, GENBA_NM2, TOKSK_CD, GENBA_RM, POST_NO, ADR1, ADR2, TELNO, GOTANTOU FROM M33_GENBA WHERE KAISYA_CD = @p0 AND TOKSK_CD = @p1" & SiyoSql(PI_Siyo, ""),
            "GENBA_CD", "GENBA_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd, If(PI_TokskCd, "").Trim)
        If rtn = 0 Then SetRec(dr, gusrFK02_Genba)
        Return rtn
    End Function

    ' PI_JigyouCd、PI_BukaCd が空でなければその事業所・部課の担当者に絞る
    Public Function FK02_Search_Tanto(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn, ByVal PI_JigyouCd As String, ByVal PI_BukaCd As String) As Integer
        gusrFK02_Tanto.Initialize()
        Dim dr As DataRow = Nothing
        Dim rtn As Integer = FncSearch("担当者", {"担当者コード", "担当者名", "事業所"},
            "SELECT TN.TAN_CD, TN.TAN_NM, IsNull(JG.JIGYOU_RM, '') AS JIGYOU_RM, TN.TAN_RM, TN.JIGYOU_CD FROM M29_TANTO AS TN " &
            "LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = TN.JIGYOU_CD AND JG.KAISYA_CD = TN.KAISYA_CD " &
            "WHERE TN.KAISYA_CD = @p0 AND (@p1 = '' OR TN.JIGYOU_CD = @p1) AND (@p2 = '' OR TN.BUKA_CD = @p2)" & SiyoSql(PI_Siyo, "TN."),
            "TN.TAN_CD", "TN.TAN_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd, If(PI_JigyouCd, ""), If(PI_BukaCd, ""))
        If rtn = 0 Then SetRec(dr, gusrFK02_Tanto)
        Return rtn
    End Function

    Public Function FK02_Search_Jigyou(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean) As Integer
        gusrFK02_Jigyou.Initialize()
        Dim dr As DataRow = Nothing
        Dim rtn As Integer = FncSearch("事業所", {"事業所コード", "事業所名"},
            "SELECT JIGYOU_CD, JIGYOU_NM, JIGYOU_RM, PRINT_MOJI1, PRINT_MOJI2, PRINT_MOJI3 FROM M20_JIGYOUSYO WHERE KAISYA_CD = @p0",
            "JIGYOU_CD", "JIGYOU_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd)
        If rtn = 0 Then SetRec(dr, gusrFK02_Jigyou)
        Return rtn
    End Function

    ' マスタを引く。PI_Sansyo = False ならコード PI_Cd の行を、True なら参照画面 (先頭の PI_Titles.Length 列を表示、
    ' PI_TopCd の行を選んで開く) で選んだ行を PO_Dr に返す
    Friend Function FncSearch(ByVal PI_MstNm As String, ByVal PI_Titles As String(), ByVal PI_Sql As String, ByVal PI_CdCol As String, ByVal PI_Order As String,
                              ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_TopCd As String, ByRef PO_Dr As DataRow, ByVal ParamArray PI_Values As Object()) As Integer
        Dim ds As New DataSet
        ' PI_Values is copied so the appended code gets the next index. Example: two values means
        ' the code binds to "@p2".
        Dim lstVal As New List(Of Object)(PI_Values)
        Dim strSql As String = PI_Sql
        If Not PI_Sansyo Then
            ' Adds the code condition only for a direct lookup. The reference screen lists every
            ' row the base query returns.
            strSql &= " AND " & PI_CdCol & " = @p" & lstVal.Count
            lstVal.Add(If(PI_Cd, "").Trim)
        End If
        ' In reference mode, Inv falls through and the dialog opens with an empty table.
        Select Case FK01.gcnnMain.ExecuteAdapter(strSql & " ORDER BY " & PI_Order, ds, "MST", lstVal.ToArray())
            Case Com01Def.Com01Err.Success
            Case Com01Def.Com01Err.Inv
                If Not PI_Sansyo Then Return 15
            Case Else
                Return -255
        End Select
        If Not PI_Sansyo Then
            ' Uses the first row that matches the code.
            PO_Dr = ds.Tables(0).Rows(0)
            Return 0
        End If
        ' m_drSelect is read before Using disposes the dialog.
        Using frm As New FRM_FK02_Sansyo(PI_MstNm, PI_Titles, ds.Tables(0), If(PI_TopCd, "").Trim)
            ' Any result other than OK counts as "none" (15), and PO_Dr is left unchanged.
            If frm.ShowDialog() <> DialogResult.OK Then Return 15
            PO_Dr = frm.m_drSelect
        End Using
        Return 0
    End Function

    ' 行の列を同じ名前の構造体のフィールドに入れる (NULL は "" / 0)
    Friend Sub SetRec(Of T As Structure)(ByVal PI_Dr As DataRow, ByRef PO_Rec As T)
        Dim obj As ValueType = PO_Rec   'Object だと SetValue が複製に書く
        For Each fld As Reflection.FieldInfo In GetType(T).GetFields()
            ' A field with no matching column keeps its current value, usually the value from
            ' Initialize.
            If Not PI_Dr.Table.Columns.Contains(fld.Name) Then Continue For
            Dim v As Object = PI_Dr(fld.Name)
            ' DBNull becomes "" for String fields and 0 for all others. Convert.ChangeType then
            ' converts the value to the field's type.
            If IsDBNull(v) Then v = If(fld.FieldType Is GetType(String), "", CObj(0))
            fld.SetValue(obj, Convert.ChangeType(v, fld.FieldType))
        Next
        ' Unboxes the updated copy back into the caller's variable through ByRef.
        PO_Rec = CType(obj, T)
    End Sub

End Module
