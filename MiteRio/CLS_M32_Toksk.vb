Imports System.Reflection

''' <summary>
''' 得意先マスタ (M32_TOKSK) の読込・登録・更新・削除とチェック。すべて会社コード gstrKaiCd の範囲。
''' 戻り値は 0:正常、15:データ無し、負:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M32_Toksk

    Public m_Com01 As Com01
    ''' <summary>
    ''' The constructor resets this to no conditions. Callers set its fields before calling
    ''' GetToksk, which only reads it.
    ''' </summary>
    Public m_Joken As gtypSearch        'GetToksk の検索条件
    Public myData As gtypToksk          'GetOneToksk で読んだ得意先

    ' 一覧の検索条件。SimeType・TaxProcKbn はビットの和 (0 は条件なし)
    Public Structure gtypSearch
        ''' <summary>
        ''' Only SiyoOn adds a condition in GetToksk. With All or any other value, rows are returned
        ''' whatever their SIYO_KBN.
        ''' </summary>
        Public SiyoKbn As MstDef.defFindSiyoKbn
        Public SimeType As Integer      '1:月締 4:都度
        Public TaxProcKbn As Integer    '1:請求時外税 2:行毎外税 8:税計算なし
        Public SeqskCd As String
        Public Simebi As String
        Public Adr_Like As String
        Public TokskBnrCd As String
        Public EigTntCd As String
        Public JigyouCd As String
        Public Cd_Like As String
        Public Km_Like As String
        Public Nm_Like As String

        ''' <summary>
        ''' Blank strings and zero bit sums add no condition, so calling GetToksk right after
        ''' Initialize returns every customer of the company.
        ''' </summary>
        Public Sub Initialize()
            SiyoKbn = MstDef.defFindSiyoKbn.All
            SimeType = 0 : TaxProcKbn = 0
            SeqskCd = "" : Simebi = "" : Adr_Like = "" : TokskBnrCd = "" : EigTntCd = "" : JigyouCd = ""
            Cd_Like = "" : Km_Like = "" : Nm_Like = ""
        End Sub
    End Structure

    ' 得意先１件。_RM/_NM で終わる名称 (EIG_TNT_RM など) は読込時に各マスタから引く
    Public Structure gtypToksk
        ''' <summary>
        ''' SetToStruct and FncWriteCols pair fields with columns by name through reflection.
        ''' Renaming a field therefore changes the column it reads and writes unless C_COLNM maps
        ''' it, and a new field is written unless it is listed in C_NOWRITE.
        ''' </summary>
        Public CD, NM1, NM2, KEISYO_NM, RM, POST_NO, ADR1, ADR2, TELNO, FAXNO, MAIL, URL, KM, GOTANTOU As String
        Public EIG_TNT_CD, EIG_TNT_RM, JIGYOU_CD, JIGYOU_RM, SEQSK_CD, NYUKIN_GRP_KBN As String
        Public OYA_FL As FKDef.genmOyaFl
        Public SIME_TYPE As FKDef.genmSimeType
        Public SIME_YMD1 As Integer
        Public CHUKET_MD, HONKET_MD As String
        Public KAISYU_CD1, KAISYU_CD_TUDO, CHUKET_KAISYU_CD, HONKET_KAISYU_CD As String
        Public SEK_PRN_FL As FKDef.genmSekPrnFl
        Public TOKSK_SYUBETU As FKDef.genmTokskSyubetu
        Public KNG_HSU_FL As FKDef.genmKngHsuFl
        Public TAX_PROC_FL As FKDef.genmTaxProcFl
        Public TAX_HSU_FL As FKDef.genmTaxHsuFl
        Public GENKAKE_FL As FKDef.genmGenKakeFl
        Public TESUURYO_FL As FKDef.genmTesuuryoFl
        Public TEGATA_SITE As Integer
        Public KOZA_CD, KOZA_NM, SOUSAI_SIRSK_CD, SOUSAI_SIRSK_RM, YAYOI_HJO, BUGYO_TORISK, DAIJIN_HJO, IRAININ_NM As String
        Public JIDO_HIKI_YOUHI, JIDO_HIKI_KOZA_FL As Integer
        Public JIDO_BANK_CD, JIDO_BANK_NM, JIDO_SITEN_CD, JIDO_SITEN_NM, JIDO_KOZA_NO, JIDO_MEIGI As String
        Public JIDO_KOZA_SYU As FKDef.genmKozaSyu
        Public YSN_T_DAY, YSN_R_DAY As String
        Public YSN_T_GAK, YSN_R_GAK As Decimal
        Public HOSYO_SEIQ_FL As FKDef.genmHosyoSeqFl
        Public HOSYO_NISSU As Integer
        Public TKA_SYURUI, TKA_SYURUI_RENT As FKDef.genmTokskTkaSyurui
        Public TKA_KAKE_RATE, TKA_KAKE_RATE_RENT As Integer
        Public NHN_PRN_FL As FKDef.genmNhnPrnFl
        Public NHNSEQ_PRN_FL As FKDef.genmNhnSeqPrnFl
        Public HIKITORI_PRN_FL As FKDef.genmHikitoriPrnFl
        Public KENSYU_PRN_FL As FKDef.genmKensyuPrnFl
        Public TOKSK_BNR_CD, TOKSK_BNR_NM, TOKSK_KBN1, TOKSK_KBN2, TOKSK_KBN3, TOKSK_KBN4, TOKSK_KBN5 As String
        Public BIKOU, BIKOU2, BIKOU3 As String
        Public SIYO_KBN As FKDef.genmSiyoKbn
        Public SEIQ_SIM_YMD, SEIQ_KAKUTEI_YMD As String  '最終請求締切日・確定日 (請求処理が更新する)
        Public SEIQ_FL As Integer
        Public TRK_YMD, MNT_YMD, INPMAN As String
        Public CNTER As Integer
        ''' <summary>
        ''' This field is in C_NOWRITE, so it is never written to the table.
        ''' </summary>
        Public KousinSiji As MstDef.defKousin

        ' 全項目をクリアする。PI_SetDefault = True なら新規登録の初期値を入れる
        Public Sub Initialize(Optional ByVal PI_SetDefault As Boolean = True)
            CD = "" : NM1 = "" : NM2 = "" : KEISYO_NM = "" : RM = "" : POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : FAXNO = ""
            MAIL = "" : URL = "" : KM = "" : GOTANTOU = "" : EIG_TNT_CD = "" : EIG_TNT_RM = "" : JIGYOU_CD = "" : JIGYOU_RM = ""
            SEQSK_CD = "" : NYUKIN_GRP_KBN = "" : CHUKET_MD = "" : HONKET_MD = "" : KAISYU_CD1 = "" : KAISYU_CD_TUDO = ""
            CHUKET_KAISYU_CD = "" : HONKET_KAISYU_CD = "" : KOZA_CD = "" : KOZA_NM = "" : SOUSAI_SIRSK_CD = "" : SOUSAI_SIRSK_RM = ""
            YAYOI_HJO = "" : BUGYO_TORISK = "" : DAIJIN_HJO = "" : IRAININ_NM = "" : JIDO_BANK_CD = "" : JIDO_BANK_NM = ""
            JIDO_SITEN_CD = "" : JIDO_SITEN_NM = "" : JIDO_KOZA_NO = "" : JIDO_MEIGI = "" : YSN_T_DAY = "" : YSN_R_DAY = ""
            TOKSK_BNR_CD = "" : TOKSK_BNR_NM = "" : TOKSK_KBN1 = "" : TOKSK_KBN2 = "" : TOKSK_KBN3 = "" : TOKSK_KBN4 = "" : TOKSK_KBN5 = ""
            BIKOU = "" : BIKOU2 = "" : BIKOU3 = "" : SEIQ_SIM_YMD = "" : SEIQ_KAKUTEI_YMD = "" : TRK_YMD = "" : MNT_YMD = "" : INPMAN = ""
            OYA_FL = 0 : SIME_TYPE = 0 : SIME_YMD1 = 0 : SEK_PRN_FL = 0 : TOKSK_SYUBETU = 0 : KNG_HSU_FL = 0 : TAX_PROC_FL = 0
            TAX_HSU_FL = 0 : GENKAKE_FL = 0 : TESUURYO_FL = 0 : TEGATA_SITE = 0 : JIDO_HIKI_YOUHI = 0 : JIDO_HIKI_KOZA_FL = 0
            JIDO_KOZA_SYU = 0 : YSN_T_GAK = 0 : YSN_R_GAK = 0 : HOSYO_SEIQ_FL = 0 : HOSYO_NISSU = 0 : TKA_SYURUI = 0 : TKA_SYURUI_RENT = 0
            TKA_KAKE_RATE = 0 : TKA_KAKE_RATE_RENT = 0 : NHN_PRN_FL = 0 : NHNSEQ_PRN_FL = 0 : HIKITORI_PRN_FL = 0 : KENSYU_PRN_FL = 0
            SIYO_KBN = 0 : SEIQ_FL = 0 : CNTER = 0 : KousinSiji = MstDef.defKousin.None
            ' With PI_SetDefault False every field stays blank or zero, which is the state
            ' SetToStruct starts from before copying a row.
            If PI_SetDefault Then
                KEISYO_NM = "御中"
                OYA_FL = FKDef.genmOyaFl.Oya
                SIME_YMD1 = 99
                SEK_PRN_FL = FKDef.genmSekPrnFl.Hyojun
                GENKAKE_FL = FKDef.genmGenKakeFl.Kake
                JIDO_HIKI_KOZA_FL = 1
                JIDO_KOZA_SYU = FKDef.genmKozaSyu.Futuu
                TKA_KAKE_RATE = 100 : TKA_KAKE_RATE_RENT = 100
                NHN_PRN_FL = FKDef.genmNhnPrnFl.Hyojun : NHNSEQ_PRN_FL = FKDef.genmNhnSeqPrnFl.Hyojun
                HIKITORI_PRN_FL = FKDef.genmHikitoriPrnFl.Hyojun : KENSYU_PRN_FL = FKDef.genmKensyuPrnFl.Hyojun
                SIYO_KBN = FKDef.genmSiyoKbn.SiyoOn
            End If
        End Sub
    End Structure

    ' 構造体の項目名と列名が違うもの、マスタに書かない項目
    Private Shared ReadOnly C_COLNM As New Dictionary(Of String, String) From {
        {"CD", "TOKSK_CD"}, {"NM1", "TOKSK_NM1"}, {"NM2", "TOKSK_NM2"}, {"RM", "TOKSK_RM"}, {"KM", "TOKSK_KM"}}
    ''' <summary>
    ''' These fields are excluded from INSERT and UPDATE: the name fields filled by joins in
    ''' FncMakeSqlRead, the SEIQ_ fields, the audit columns that FncInsert and FncUpdate set
    ''' themselves, and KousinSiji.
    ''' </summary>
    Private Shared ReadOnly C_NOWRITE As String() = {"EIG_TNT_RM", "JIGYOU_RM", "KOZA_NM", "SOUSAI_SIRSK_RM", "TOKSK_BNR_NM",
        "SEIQ_SIM_YMD", "SEIQ_KAKUTEI_YMD", "SEIQ_FL", "TRK_YMD", "MNT_YMD", "INPMAN", "CNTER", "KousinSiji"}

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then Throw New Exception("CLS_M32_Toksk初期化エラー  PI_Com01がNothingです")
        m_Com01 = PI_Com01
        ' myData starts without the new-entry defaults, so it stays blank until GetOneToksk loads
        ' a row.
        m_Joken.Initialize()
        myData.Initialize(False)
    End Sub

    Private Shared Function ColNm(ByVal PI_Field As String) As String
        ' Example: NM1 becomes TOKSK_NM1, while ADR1 has no entry and is used unchanged as the
        ' column name.
        Return If(C_COLNM.ContainsKey(PI_Field), C_COLNM(PI_Field), PI_Field)
    End Function

    Private Shared Function ExMsg(ByVal ex As Exception, ByVal PI_Method As String) As String
        ' Joins the exception text, the class name and the method name, separated by line breaks,
        ' for PO_ErrMsg.
        Return ex.Message & vbCrLf & vbCrLf & GetType(CLS_M32_Toksk).ToString & vbCrLf & PI_Method
    End Function

    ' 読込の SELECT (名称は各マスタから)。WHERE 以降は呼び出し側で付ける
    Private Function FncMakeSqlRead() As String
        ' Every join is LEFT and also matches KAISYA_CD, so a customer whose staff, office,
        ' account, supplier or category code has no master row is still returned, with '' as that
        ' name. The text ends on the @p0 company condition, so callers append only AND clauses.
        Return "SELECT TK.*, IsNull(TN.TAN_RM, '') AS EIG_TNT_RM, IsNull(JG.JIGYOU_RM, '') AS JIGYOU_RM, " &
               " IsNull(KZ.KOZA_NM, '') AS KOZA_NM, IsNull(SR.SIRSK_RM, '') AS SOUSAI_SIRSK_RM, IsNull(TKB.TOKSK_BNR_NM, '') AS TOKSK_BNR_NM " &
               "FROM M32_TOKSK AS TK " &
               " LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = TK.EIG_TNT_CD AND TN.KAISYA_CD = TK.KAISYA_CD " &
               " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = TK.JIGYOU_CD AND JG.KAISYA_CD = TK.KAISYA_CD " &
               " LEFT JOIN M24_KOZA AS KZ ON KZ.KOZA_CD = TK.KOZA_CD AND KZ.KAISYA_CD = TK.KAISYA_CD " &
               " LEFT JOIN M42_SIRSK AS SR ON SR.SIRSK_CD = TK.SOUSAI_SIRSK_CD AND SR.KAISYA_CD = TK.KAISYA_CD " &
               " LEFT JOIN M31_TOKSK_BNR AS TKB ON TKB.TOKSK_BNR_CD = TK.TOKSK_BNR_CD AND TKB.KAISYA_CD = TK.KAISYA_CD " &
               "WHERE TK.KAISYA_CD = @p0 "
    End Function

    ' 読込結果の１行を構造体へ (列名で項目を対応付ける)
    Private Sub SetToStruct(ByVal PI_Row As DataRow, ByRef PO_Struct As gtypToksk)
        ' Starting blank means a column that is missing from the result, or NULL, leaves its field
        ' blank instead of keeping another row's data. GetToksk needs this because it passes the
        ' same variable for every row.
        PO_Struct.Initialize(False)
        Dim obj As ValueType = PO_Struct   'Object だと SetValue が複製に書くので ValueType で持つ
        ' GetFields returns the structure's public instance fields, including those with no
        ' matching column.
        For Each fi As FieldInfo In GetType(gtypToksk).GetFields()
            Dim strCol As String = ColNm(fi.Name)
            If Not PI_Row.Table.Columns.Contains(strCol) OrElse IsDBNull(PI_Row(strCol)) Then Continue For
            Dim v As Object = PI_Row(strCol)
            ' Enum fields go through Integer, so a stored number without a named member still
            ' loads. Other fields use Convert.ChangeType, and a value that can't convert throws,
            ' which GetToksk and GetOneToksk turn into -255 with ExMsg.
            fi.SetValue(obj, If(fi.FieldType.IsEnum, [Enum].ToObject(fi.FieldType, CInt(v)), Convert.ChangeType(v, fi.FieldType)))
        Next
        ' Unboxes the filled copy back into the caller's variable; without this step the ByRef
        ' argument would keep the blank values.
        PO_Struct = CType(obj, gtypToksk)
    End Sub

    ' 検索条件 m_Joken の得意先をコード順に PO_DataList へ
    Public Function GetToksk(ByRef PO_DataList As List(Of gtypToksk), ByRef PO_ErrMsg As String) As Integer
        ' Starts at -255 so that both Exit Function on a failed read and the Catch block return
        ' it.
        GetToksk = -255
        Try
            PO_ErrMsg = ""
            If PO_DataList Is Nothing Then PO_DataList = New List(Of gtypToksk)
            PO_DataList.Clear()
            Dim lstVal As New List(Of Object) From {gstrKaiCd}
            ' Adds a value and returns its placeholder. Because @p0 is already taken by the
            ' company, the first call returns "@p1" and the next "@p2", so placeholder numbers
            ' always match positions in lstVal.
            Dim p = Function(v As Object) As String
                        lstVal.Add(v)
                        Return "@p" & (lstVal.Count - 1)
                    End Function
            Dim strSql As String = FncMakeSqlRead()
            With m_Joken
                ' SIYO_KBN is bound through p, while the SIME_TYPE and TAX_PROC_FL lists below put
                ' the enum numbers straight into the SQL text.
                If .SiyoKbn = MstDef.defFindSiyoKbn.SiyoOn Then strSql &= " AND TK.SIYO_KBN = " & p(CInt(FKDef.genmSiyoKbn.SiyoOn))
                Dim lstIn As New List(Of String)
                ' Example: SimeType 5 (1 + 4) gives SIME_TYPE IN (Tuki, Tudo). SimeType 0 adds
                ' nothing, and bits other than 1 and 4 are ignored.
                If (.SimeType And 1) <> 0 Then lstIn.Add(CStr(CInt(FKDef.genmSimeType.Tuki)))
                If (.SimeType And 4) <> 0 Then lstIn.Add(CStr(CInt(FKDef.genmSimeType.Tudo)))
                If lstIn.Count > 0 Then strSql &= " AND TK.SIME_TYPE IN (" & String.Join(",", lstIn) & ")"
                ' The list is emptied so the tax list starts fresh instead of inheriting the
                ' closing-type values.
                lstIn.Clear()
                ' Bits 1, 2 and 8 each add one tax type; for example, TaxProcKbn 9 selects
                ' SeiqSoto and Nasi.
                If (.TaxProcKbn And 1) <> 0 Then lstIn.Add(CStr(CInt(FKDef.genmTaxProcFl.SeiqSoto)))
                If (.TaxProcKbn And 2) <> 0 Then lstIn.Add(CStr(CInt(FKDef.genmTaxProcFl.GyoSoto)))
                If (.TaxProcKbn And 8) <> 0 Then lstIn.Add(CStr(CInt(FKDef.genmTaxProcFl.Nasi)))
                If lstIn.Count > 0 Then strSql &= " AND TK.TAX_PROC_FL IN (" & String.Join(",", lstIn) & ")"
                ' Code conditions are trimmed before binding, and a value made only of spaces adds
                ' no condition.
                If .SeqskCd.Trim <> "" Then strSql &= " AND TK.SEQSK_CD = " & p(.SeqskCd.Trim)
                ' Simebi filters only when IsNumeric accepts it, so blank or non-numeric text is
                ' ignored rather than failing in CInt.
                If IsNumeric(.Simebi) Then strSql &= " AND TK.SIME_YMD1 = " & p(CInt(.Simebi))
                ' Address, kana and name match anywhere in the text by wrapping the value with %.
                ' The two name or address columns are joined before matching, so a word that runs
                ' across both columns still matches.
                If .Adr_Like <> "" Then strSql &= " AND (TK.ADR1 + TK.ADR2) LIKE " & p("%" & .Adr_Like & "%")
                If .TokskBnrCd.Trim <> "" Then strSql &= " AND TK.TOKSK_BNR_CD = " & p(.TokskBnrCd.Trim)
                If .EigTntCd.Trim <> "" Then strSql &= " AND TK.EIG_TNT_CD = " & p(.EigTntCd.Trim)
                If .JigyouCd.Trim <> "" Then strSql &= " AND TK.JIGYOU_CD = " & p(.JigyouCd.Trim)
                ' The code matches only at the start: Cd_Like "A1" finds A1 and A100 but not BA1.
                If .Cd_Like <> "" Then strSql &= " AND TK.TOKSK_CD LIKE " & p(.Cd_Like & "%")
                If .Km_Like <> "" Then strSql &= " AND TK.TOKSK_KM LIKE " & p("%" & .Km_Like & "%")
                If .Nm_Like <> "" Then strSql &= " AND (TK.TOKSK_NM1 + TK.TOKSK_NM2) LIKE " & p("%" & .Nm_Like & "%")
            End With
            strSql &= " ORDER BY TK.TOKSK_CD"

            Dim ds As New DataSet
            ' The values are passed in placeholder order, so lstVal(0) is @p0.
            Dim intRtn As Com01Def.Com01Err = m_Com01.ExecuteAdapter(strSql, ds, "", lstVal.ToArray())
            ' A negative result ends the call with the initial -255 and a read-error message.
            If intRtn < 0 Then
                PO_ErrMsg = "得意先マスタの読み込みに失敗しました。"
                Exit Function
            End If
            If intRtn = Com01Def.Com01Err.Inv Then Return 15
            ' One variable serves every row. This works because List.Add stores a copy of the
            ' structure and SetToStruct clears the variable first, so rows don't share data.
            Dim typ As New gtypToksk
            For Each dr As DataRow In ds.Tables(0).Rows
                SetToStruct(dr, typ)
                PO_DataList.Add(typ)
            Next
            GetToksk = Com01Def.RTN_OK
        Catch ex As Exception
            PO_ErrMsg = ExMsg(ex, "GetToksk")
        End Try
    End Function

    ' 得意先１件を myData へ。0:有り 15:無し
    Public Function GetOneToksk(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, ByRef PI_SiyoKbn As MstDef.defFindSiyoKbn) As Integer
        GetOneToksk = -255
        Try
            PO_ErrMsg = ""
            myData.Initialize(False)
            ' FncMakeSqlRead already binds the company to @p0, so the customer code is @p1.
            Dim strSql As String = FncMakeSqlRead() & " AND TK.TOKSK_CD = @p1"
            ' The SIYO_KBN value is written into the text here, so the parameter list stays as
            ' company and code.
            If PI_SiyoKbn = MstDef.defFindSiyoKbn.SiyoOn Then strSql &= " AND TK.SIYO_KBN = " & CInt(FKDef.genmSiyoKbn.SiyoOn)
            Dim ds As New DataSet
            Dim intRtn As Com01Def.Com01Err = m_Com01.ExecuteAdapter(strSql, ds, "", gstrKaiCd, PI_Cd)
            If intRtn < 0 Then
                PO_ErrMsg = "得意先マスタの読み込みに失敗しました。(得意先コード[" & PI_Cd & "])"
                Exit Function
            End If
            ' On 15, myData stays blank from the Initialize call above.
            If intRtn = Com01Def.Com01Err.Inv Then Return 15
            ' Only the first returned row is copied into myData.
            SetToStruct(ds.Tables(0).Rows(0), myData)
            GetOneToksk = Com01Def.RTN_OK
        Catch ex As Exception
            PO_ErrMsg = ExMsg(ex, "GetOneToksk")
        End Try
    End Function

    ' 得意先の行を更新ロックし、PI_OldCnter が -1 以外なら更新回数を照合する。
    ' 0:正常 -100:他で更新済み -150:削除済み (無し) -255:ロック失敗など
    Public Function FncLockMyRec(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, Optional ByVal PI_OldCnter As Integer = -1) As Integer
        ' Starts at -255, which LockErr, other errors and exceptions return through Exit Function
        ' or the Catch block.
        FncLockMyRec = -255
        Try
            PO_ErrMsg = ""
            Dim ds As New DataSet
            ' Here @p0 is the customer code and @p1 the company, the reverse of the other queries.
            ' UPDLOCK keeps the row locked until the enclosing transaction ends, so this call must
            ' run inside the transaction of the write that follows, as FncUpdate and FncDelete do.
            Dim intRtn As Com01Def.Com01Err = m_Com01.ExecuteAdapter("SELECT CNTER FROM M32_TOKSK WITH (UPDLOCK) WHERE TOKSK_CD = @p0 AND KAISYA_CD = @p1", ds, "", PI_Cd, gstrKaiCd)
            Select Case intRtn
                Case Com01Def.Com01Err.Ok
                    ' Example: a record loaded with CNTER 3 that another update has since raised
                    ' to 4 returns -100. Passing -1 skips this check, as FncDelete does.
                    If PI_OldCnter <> -1 AndAlso CInt(ds.Tables(0).Rows(0)("CNTER")) <> PI_OldCnter Then
                        PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。(得意先マスタ　得意先コード[" & PI_Cd & "])"
                        Return -100
                    End If
                ' Inv means the row is gone; returning -150 lets callers tell a deleted customer
                ' from a changed one.
                Case Com01Def.Com01Err.Inv
                    PO_ErrMsg = "他の端末または他の処理により削除されています。(得意先マスタ　得意先コード[" & PI_Cd & "])"
                    Return -150
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(得意先マスタ　得意先コード[" & PI_Cd & "])"
                    Exit Function
                Case Else
                    PO_ErrMsg = "ロックに失敗しました。(得意先マスタ　得意先コード[" & PI_Cd & "])"
                    Exit Function
            End Select
            FncLockMyRec = Com01Def.RTN_OK
        Catch ex As Exception
            PO_ErrMsg = ExMsg(ex, "FncLockMyRec")
        End Try
    End Function

    ' 登録・更新・削除の共通部分: PI_CanCommit ならトランザクションを張り、PI_Body が 0 を返せばコミット
    Private Function FncKousin(ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String, ByVal PI_Method As String, ByVal PI_Body As Func(Of Integer)) As Integer
        ' Stays -255 when the body throws before returning.
        Dim intRet As Integer = -255
        Dim blnTrn As Boolean = False
        Try
            PO_ErrMsg = ""
            ' With PI_CanCommit False, no transaction is begun, committed or rolled back here. The
            ' caller must own the transaction, and FncLockMyRec's lock lasts as long as that
            ' transaction does.
            If PI_CanCommit Then
                If m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Return -255
                End If
                blnTrn = True
            End If
            intRet = PI_Body()
            ' Commits only on RTN_OK. blnTrn is cleared right after, so Finally won't roll back a
            ' committed transaction.
            If intRet = Com01Def.RTN_OK AndAlso blnTrn Then
                m_Com01.Commit()
                blnTrn = False
            End If
        Catch ex As Exception
            PO_ErrMsg = ExMsg(ex, PI_Method)
            intRet = -255
        Finally
            ' Runs with blnTrn still True when the body returned any other result or an exception
            ' was thrown, including one thrown by Commit itself.
            If blnTrn Then m_Com01.RollBack()
        End Try
        Return intRet
    End Function

    ' 更新系SQLの結果をメッセージにする (0:正常)
    Private Function FncRunResult(ByVal PI_Rtn As Com01Def.Com01Err, ByVal PI_Cd As String, ByVal PI_Syori As String, ByRef PO_ErrMsg As String) As Integer
        ' Maps Ok to RTN_OK, a duplicate key to -100, a lock error to -115 and anything else to
        ' -255, with each failure message ending in the customer code.
        Dim strKey As String = "(得意先マスタ　得意先コード[" & PI_Cd & "])"
        Select Case PI_Rtn
            Case Com01Def.Com01Err.Ok : Return Com01Def.RTN_OK
            Case Com01Def.Com01Err.PrKeyErr
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。" & strKey
                Return -100
            Case Com01Def.Com01Err.LockErr
                PO_ErrMsg = "他の端末または他の処理で処理中のため、" & PI_Syori & "処理ができませんでした。" & strKey
                Return -115
            Case Else
                PO_ErrMsg = "得意先マスタの" & PI_Syori & "に失敗しました。" & strKey
                Return -255
        End Select
    End Function

    ' 書く項目の列名と値
    Private Sub FncWriteCols(ByRef PI_Struct As gtypToksk, ByVal PO_Cols As List(Of String), ByVal PO_Vals As List(Of Object))
        ' Boxing once to Object is enough here because the fields are only read.
        Dim obj As Object = PI_Struct
        For Each fi As FieldInfo In GetType(gtypToksk).GetFields()
            ' Fields in C_NOWRITE are skipped. The rest are added in the order GetFields returns
            ' them, which keeps lstCol and lstVal aligned index by index.
            If Array.IndexOf(C_NOWRITE, fi.Name) >= 0 Then Continue For
            Dim v As Object = fi.GetValue(obj)
            PO_Cols.Add(ColNm(fi.Name))
            ' Enums are stored as their Integer value, and a Nothing field value is written as ""
            ' instead.
            PO_Vals.Add(If(fi.FieldType.IsEnum, CInt(v), If(v, "")))
        Next
    End Sub

    Public Function FncInsert(ByRef PI_AddStruct As gtypToksk, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' The parameter is copied to a local because a lambda can't use a ByRef parameter.
        Dim typ As gtypToksk = PI_AddStruct
        Dim strErr As String = ""
        ' strErr serves as both FncKousin's PO_ErrMsg and the lambda's message target, so either
        ' the body's message or the exception text reaches PO_ErrMsg.
        FncInsert = FncKousin(PI_CanCommit, strErr, "FncInsert",
            Function()
                ' These four columns are listed first and are also in C_NOWRITE, so FncWriteCols
                ' can't add them again. TRK_YMD and MNT_YMD both get the same server time.
                Dim lstCol As New List(Of String) From {"KAISYA_CD", "TRK_YMD", "MNT_YMD", "INPMAN"}
                Dim strNow As String = m_Com01.GetSvrTime(False)
                Dim lstVal As New List(Of Object) From {gstrKaiCd, strNow, strNow, typ.INPMAN}
                FncWriteCols(typ, lstCol, lstVal)
                Dim lstP As New List(Of String)
                ' Placeholders are numbered by position: ten columns give @p0 to @p9, matching
                ' lstVal.
                For i As Integer = 0 To lstCol.Count - 1 : lstP.Add("@p" & i) : Next
                Return FncRunResult(m_Com01.RunSql("INSERT INTO M32_TOKSK (" & String.Join(", ", lstCol) & ") VALUES (" & String.Join(", ", lstP) & ")", 0, lstVal.ToArray()),
                                    typ.CD, "追加", strErr)
            End Function)
        PO_ErrMsg = strErr
    End Function

    ' 更新回数 CNTER を照合して更新する (CNTER + 1)
    Public Function FncUpdate(ByRef PI_UpdStruct As gtypToksk, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Dim typ As gtypToksk = PI_UpdStruct
        Dim strErr As String = ""
        FncUpdate = FncKousin(PI_CanCommit, strErr, "FncUpdate",
            Function()
                ' Locks the row and compares CNTER before writing. A stale record stops here with
                ' -100, or -150 if the row was deleted, and FncKousin then rolls back.
                Dim intRtn As Integer = FncLockMyRec(typ.CD, strErr, typ.CNTER)
                If intRtn <> Com01Def.RTN_OK Then Return intRtn
                Dim lstCol As New List(Of String)
                ' @p0 to @p3 are the company, the code, the server time and INPMAN, so the written
                ' columns start at @p4.
                Dim lstVal As New List(Of Object) From {gstrKaiCd, typ.CD, m_Com01.GetSvrTime(False), typ.INPMAN}
                FncWriteCols(typ, lstCol, lstVal)
                Dim strSet As String = "MNT_YMD = @p2, INPMAN = @p3, CNTER = (CNTER + 1)"
                ' Example: the third written column becomes "= @p6". CNTER isn't among the written
                ' columns, so only the CNTER + 1 above changes it.
                For i As Integer = 0 To lstCol.Count - 1 : strSet &= ", " & lstCol(i) & " = @p" & (i + 4) : Next
                Dim intCnt As Integer
                intRtn = FncRunResult(m_Com01.RunSql("UPDATE M32_TOKSK SET " & strSet & " WHERE KAISYA_CD = @p0 AND TOKSK_CD = @p1", intCnt, lstVal.ToArray()), typ.CD, "更新", strErr)
                ' Exactly one row must change; any other count is reported as missing data.
                If intRtn = Com01Def.RTN_OK AndAlso intCnt <> 1 Then
                    strErr = "更新データがありませんでした。(得意先マスタ　得意先コード[" & typ.CD & "])"
                    Return -255
                End If
                Return intRtn
            End Function)
        PO_ErrMsg = strErr
    End Function

    Public Function FncDelete(ByVal PI_Cd As String, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Dim strErr As String = ""
        FncDelete = FncKousin(PI_CanCommit, strErr, "FncDelete",
            Function()
                ' Passing -1 skips the CNTER check, because a delete only needs the row to be
                ' locked and still present.
                Dim intRtn As Integer = FncLockMyRec(PI_Cd, strErr, -1)
                If intRtn <> Com01Def.RTN_OK Then Return intRtn
                Return FncRunResult(m_Com01.RunSql("DELETE FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND TOKSK_CD = @p1", 0, gstrKaiCd, PI_Cd), PI_Cd, "削除", strErr)
            End Function)
        PO_ErrMsg = strErr
    End Function

    ' 大文字・小文字だけが違う同じコードの得意先があれば -100
    Public Function CheckCd_Lower(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' lower() makes the match case-insensitive, and TOKSK_CD <> @p1 drops the exact code. For
        ' "ab01", an existing "AB01" gives -100, while an existing "ab01" alone gives 0.
        Return FncExists("SELECT TOKSK_CD FROM M32_TOKSK WHERE lower(TOKSK_CD) = lower(@p1) AND TOKSK_CD <> @p1 AND KAISYA_CD = @p0", PI_Cd, Nothing, PO_ErrMsg,
                         "大文字・小文字違いの同じコード[" & PI_Cd & "]が登録済みです。")
    End Function

    ' 会計ソフトの補助コードを他の得意先が使っていれば -100 (その得意先コードを PO_PostKey へ)
    Public Function FncCheckYayoiHjo(ByVal PI_Cd As String, ByVal PI_Hjo As String, ByRef PO_PostKey As String, ByRef PO_ErrMsg As String) As Integer
        Return FncCheckHjo("YAYOI_HJO", PI_Cd, PI_Hjo, PO_PostKey, PO_ErrMsg)
    End Function
    Public Function FncCheckBugyoTorisk(ByVal PI_Cd As String, ByVal PI_Hjo As String, ByRef PO_PostKey As String, ByRef PO_ErrMsg As String) As Integer
        Return FncCheckHjo("BUGYO_TORISK", PI_Cd, PI_Hjo, PO_PostKey, PO_ErrMsg)
    End Function
    Public Function FncCheckDaijinHjo(ByVal PI_Cd As String, ByVal PI_Hjo As String, ByRef PO_PostKey As String, ByRef PO_ErrMsg As String) As Integer
        Return FncCheckHjo("DAIJIN_HJO", PI_Cd, PI_Hjo, PO_PostKey, PO_ErrMsg)
    End Function
    Private Function FncCheckHjo(ByVal PI_Col As String, ByVal PI_Cd As String, ByVal PI_Hjo As String, ByRef PO_PostKey As String, ByRef PO_ErrMsg As String) As Integer
        Dim lst As New List(Of String)
        ' PI_Col is inserted into the SQL text, and PI_Hjo becomes @p2 through FncExists's
        ' PI_Values. The customer's own row is excluded, and the empty message leaves PO_ErrMsg
        ' blank on -100.
        Dim intRtn As Integer = FncExists("SELECT TOKSK_CD FROM M32_TOKSK WHERE " & PI_Col & " = @p2 AND TOKSK_CD <> @p1 AND KAISYA_CD = @p0 ORDER BY TOKSK_CD",
                                          PI_Cd, lst, PO_ErrMsg, "", PI_Hjo)
        ' Example: matches T001 and T005 give "T001,T005", and no match gives an empty string.
        PO_PostKey = String.Join(",", lst)
        Return intRtn
    End Function

    ' 他の得意先がこの得意先を請求先にしていれば -100 (その得意先コードを PO_Range へ)
    Public Function FncCheckOyaSiyo(ByRef PI_Cd As String, ByRef PO_Range As String, ByRef PO_ErrMsg As String) As Integer
        Dim lst As New List(Of String)
        ' A customer billed to itself has SEQSK_CD equal to its own code and is excluded. Because
        ' the message is empty, only PO_Range describes a -100.
        FncCheckOyaSiyo = FncExists("SELECT TOKSK_CD FROM M32_TOKSK WHERE SEQSK_CD = @p1 AND TOKSK_CD <> @p1 AND KAISYA_CD = @p0 ORDER BY TOKSK_CD", PI_Cd, lst, PO_ErrMsg, "")
        PO_Range = String.Join(",", lst)
    End Function

    ' 返却残 (出荷数 - 返却数) のある得意先は 15 (使用区分を変えられない)
    Public Function FncCheck_HenkZan(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' The subquery sums returns per shipment, and the LEFT JOIN with IsNull counts a shipment
        ' without returns as 0 returned. For example, shipped 10 with returns of 4 and 3 leaves 3,
        ' which is a hit.
        FncCheck_HenkZan = FncExists("SELECT D08.SYUKKA_DATA_NO FROM D08_SYUKKA AS D08 " &
            " LEFT JOIN (SELECT SYUKKA_DATA_NO, SUM(HENK_SUR) AS HENK_SUR FROM D13_HENKYAK WHERE KAISYA_CD = @p0 GROUP BY SYUKKA_DATA_NO) AS HEN ON HEN.SYUKKA_DATA_NO = D08.SYUKKA_DATA_NO " &
            "WHERE D08.TOKSK_CD = @p1 AND (D08.SYUKKA_SUR - IsNull(HEN.HENK_SUR, 0)) > 0 AND D08.KAISYA_CD = @p0",
            PI_Cd, Nothing, PO_ErrMsg, "得意先[" & PI_Cd & "]は返却残があるため、使用区分を「使用する」以外にできません。")
        ' A hit is reported as 15 instead of -100; 0 and -255 pass through unchanged.
        If FncCheck_HenkZan = -100 Then FncCheck_HenkZan = 15
    End Function

    ' PI_Sql (@p0:会社 @p1:コード @p2..:PI_Values) に行があれば PO_ErrMsg = PI_Msg で -100、無ければ 0。
    ' PO_List には先頭列の値を入れる
    Private Function FncExists(ByVal PI_Sql As String, ByVal PI_Cd As String, ByVal PO_List As List(Of String), ByRef PO_ErrMsg As String,
                               ByVal PI_Msg As String, ByVal ParamArray PI_Values As Object()) As Integer
        PO_ErrMsg = ""
        ' PI_Values follow @p1, so the first of them is @p2.
        Dim lstVal As New List(Of Object) From {gstrKaiCd, PI_Cd}
        lstVal.AddRange(PI_Values)
        Dim ds As New DataSet
        Select Case m_Com01.ExecuteAdapter(PI_Sql, ds, "", lstVal.ToArray())
            Case Com01Def.Com01Err.Inv
                ' No row means no conflict, so the result is 0.
                Return 0
            Case Com01Def.Com01Err.Ok
                If PO_List IsNot Nothing Then
                    ' When a list is given, the first column of every row is added to it; the
                    ' message is set either way.
                    For Each dr As DataRow In ds.Tables(0).Rows : PO_List.Add(CStr(dr(0))) : Next
                End If
                PO_ErrMsg = PI_Msg
                Return -100
            Case Else
                PO_ErrMsg = "得意先マスタのチェックに失敗しました。(得意先コード[" & PI_Cd & "])"
                Return -255
        End Select
    End Function

    ' 登録前チェック: 締切形式・税処理・現掛の組合せ。エラーが無ければ空のリスト
    Public Function FncErrCheck(ByRef PI_Struct As gtypToksk, ByRef PO_ErrMsg As String) As List(Of MstDef.gtypMstErrCheck)
        PO_ErrMsg = ""
        Dim lst As New List(Of MstDef.gtypMstErrCheck)
        ' Every rule is tested independently, so one customer can get several messages. For
        ' example, Tudo with SeiqSoto and Cash gives the first two.
        Dim add = Sub(s As String) lst.Add(New MstDef.gtypMstErrCheck With {.ErrMsg = s})
        With PI_Struct
            If .SIME_TYPE = FKDef.genmSimeType.Tudo AndAlso .TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto Then add("都度請求の場合、税処理区分で請求時外税は選択できません")
            If .TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto AndAlso .GENKAKE_FL = FKDef.genmGenKakeFl.Cash Then add("税処理区分が請求時一括の場合、現掛区分に現金は設定できません")
            If .SIME_TYPE = FKDef.genmSimeType.Tuki AndAlso .GENKAKE_FL = FKDef.genmGenKakeFl.Cash Then add("締切＝月締の場合、現掛区分に「現金売上」は登録できません。「掛売上」を指定してください")
        End With
        Return lst
    End Function

    ' 出荷日が請求先の最終請求締切日以前なら締切継続フラグを立てる (締切済みの期間に伝票が入った印)
    Public Function Update_M32_TOKSK_SimeKeizokuFl(ByVal PI_KaiCd As String, ByVal PI_SeqskCd As String, ByVal PI_StartYmd As String,
                                                   ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Slashes are removed from PI_StartYmd so it can be compared as text with SEIQ_SIM_YMD. A
        ' customer with a blank SEIQ_SIM_YMD is left alone, and the company comes from PI_KaiCd,
        ' not gstrKaiCd.
        Return FncRunResult(m_Com01.RunSql("UPDATE M32_TOKSK SET SIME_KEIZOKU_FL = 1, MNT_YMD = @p3 WHERE KAISYA_CD = @p0 AND TOKSK_CD = @p1 " &
                                           "AND SEIQ_SIM_YMD <> '' AND SEIQ_SIM_YMD >= @p2", 0, PI_KaiCd, PI_SeqskCd, Replace(PI_StartYmd, "/", ""), PI_MntYmd),
                            PI_SeqskCd, "更新", PO_ErrMsg)
    End Function

End Class
