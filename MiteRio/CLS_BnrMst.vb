''' <summary>
''' コードと名称だけのマスタ (分類・区分・摘要・単位・敬称) の読込と登録・更新・削除。
''' 表・列の名前と、キーに加える列 (商品分類の区分・親コード、配返区分) を派生クラスが決める。
''' 戻り値は 0:正常 (GetOne は有り)、15:データ無し、負:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public MustInherit Class CLS_BnrMst

    ''' <summary>
    ''' Database access object given by the caller; it is used for reads, for updates and for
    ''' transactions.
    ''' </summary>
    Public m_Com01 As Com01
    ''' <summary>
    ''' Set by each derived constructor before any other call. The table and column names go
    ''' straight into the SQL text rather than as parameters. m_strMstNm is used only in error
    ''' messages.
    ''' </summary>
    Protected m_strTable, m_strCdCol, m_strNmCol, m_strMstNm As String
    Protected m_dicKey As New Dictionary(Of String, Object)      'キーに加える列と値

    Public Sub New(ByRef PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' コードと名称の列名
    Public ReadOnly Property CdColNm As String
        Get
            Return m_strCdCol
        End Get
    End Property
    Public ReadOnly Property NmColNm As String
        Get
            Return m_strNmCol
        End Get
    End Property

    ' 会社と m_dicKey の条件 (値は @p0 から)
    Private Function FncWhere(ByVal PO_Vals As List(Of Object)) As String
        ' Numbering starts from the current list length, so a caller can put its own values first;
        ' FncUpdate adds three, which makes KAISYA_CD @p3. Example: with an empty list and
        ' m_dicKey {HIN_BNR_KBN: "2", HIN_BNR_CD1: "01"}, the result is " WHERE KAISYA_CD = @p0
        ' AND HIN_BNR_KBN = @p1 AND HIN_BNR_CD1 = @p2" and the list holds company, "2", "01".
        Dim strSql As String = " WHERE KAISYA_CD = @p" & PO_Vals.Count
        PO_Vals.Add(gstrKaiCd)
        For Each kv In m_dicKey
            ' The name and its value are appended in the same step, so each placeholder number
            ' always matches its value's position, whatever order the dictionary yields.
            strSql &= " AND " & kv.Key & " = @p" & PO_Vals.Count
            PO_Vals.Add(kv.Value)
        Next
        Return strSql
    End Function

    ' コード順に PO_Ds の表 PI_TableNm へ (列は コード・名称・TRK_YMD・MNT_YMD・INPMAN・CNTER とキーの列)
    Protected Function FncGet(ByRef PO_Ds As DataSet, ByVal PI_TableNm As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' PO_Ds is ByRef, so a DataSet made here reaches the caller.
        If PO_Ds Is Nothing Then PO_Ds = New DataSet
        Dim lstVal As New List(Of Object)
        Dim strSql As String = "SELECT * FROM " & m_strTable & FncWhere(lstVal) & " ORDER BY " & m_strCdCol
        ' Inv (no rows) becomes 15. Any result other than Ok or Inv becomes -255 with a message.
        Select Case m_Com01.ExecuteAdapter(strSql, PO_Ds, PI_TableNm, lstVal.ToArray())
            Case Com01Def.Com01Err.Inv : Return 15
            Case Com01Def.Com01Err.Ok : Return 0
            Case Else
                PO_ErrMsg = m_strMstNm & "の読み込みに失敗しました。"
                Return -255
        End Select
    End Function

    ' コード１件を PO_Bnr へ
    Protected Function FncGetOne(ByVal PI_Cd As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Cleared first, so on 15 or -255 the caller gets initial values and not those of an
        ' earlier record.
        PO_Bnr.Initialize()
        Dim lstVal As New List(Of Object)
        ' The code's placeholder is numbered after the WHERE values, so it is appended only after
        ' FncWhere has filled the list.
        Dim strSql As String = "SELECT * FROM " & m_strTable & FncWhere(lstVal) & " AND " & m_strCdCol & " = @p" & lstVal.Count
        lstVal.Add(PI_Cd)
        Dim ds As New DataSet
        Select Case m_Com01.ExecuteAdapter(strSql, ds, "", lstVal.ToArray())
            Case Com01Def.Com01Err.Inv : Return 15
            Case Com01Def.Com01Err.Ok
                ' Only the first row is read; the company, key columns and code identify one
                ' record.
                With ds.Tables(0).Rows(0)
                    PO_Bnr.CD = CStr(.Item(m_strCdCol)) : PO_Bnr.NM = CStr(.Item(m_strNmCol)) : PO_Bnr.TRK_YMD = CStr(.Item("TRK_YMD"))
                    PO_Bnr.MNT_YMD = CStr(.Item("MNT_YMD")) : PO_Bnr.INPMAN = CStr(.Item("INPMAN")) : PO_Bnr.CNTER = CInt(.Item("CNTER"))
                End With
                Return 0
            Case Else
                PO_ErrMsg = m_strMstNm & "の読み込みに失敗しました。"
                Return -255
        End Select
    End Function

    Public Function FncInsert(ByRef PI_Bnr As MstDef.gtypBnr, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' VB does not allow a ByRef parameter inside a lambda, so the record is copied to a local
        ' that the body can capture.
        Dim typ As MstDef.gtypBnr = PI_Bnr
        Return FncKousin(PI_CanCommit, PO_ErrMsg, typ.CD, "追加",
            Function(strNow As String)
                Dim lstVal As New List(Of Object) From {gstrKaiCd, typ.CD, typ.NM, strNow, typ.INPMAN}
                Dim strCols As String = "KAISYA_CD, " & m_strCdCol & ", " & m_strNmCol & ", TRK_YMD, MNT_YMD, INPMAN"
                ' @p3 is used twice, so TRK_YMD and MNT_YMD both get the same server time. @p0 to
                ' @p4 match the five values already in lstVal, and key columns continue from @p5.
                Dim strVals As String = "@p0, @p1, @p2, @p3, @p3, @p4"
                ' The key values set by the last SetKey go into the new row, so the insert lands
                ' under the same classification or flag that reads use.
                For Each kv In m_dicKey
                    strCols &= ", " & kv.Key
                    strVals &= ", @p" & lstVal.Count
                    lstVal.Add(kv.Value)
                Next
                Return FncRun("INSERT INTO " & m_strTable & " (" & strCols & ") VALUES (" & strVals & ")", lstVal, 1)
            End Function)
    End Function

    ' 更新回数 CNTER が読んだときと同じなら更新する (CNTER + 1)
    Public Function FncUpdate(ByRef PI_Bnr As MstDef.gtypBnr, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Copied to a local for the same reason as in FncInsert: ByRef parameters cannot be
        ' captured by the lambda.
        Dim typ As MstDef.gtypBnr = PI_Bnr
        Return FncKousin(PI_CanCommit, PO_ErrMsg, typ.CD, "更新",
            Function(strNow As String)
                Dim lstVal As New List(Of Object) From {typ.NM, strNow, typ.INPMAN}
                ' Placeholder layout: @p0 name, @p1 time and @p2 input person, then FncWhere
                ' continues from @p3. With no key columns that gives KAISYA_CD @p3, code @p4 and
                ' CNTER @p5. If another process has already raised CNTER, no row matches and
                ' FncRun turns the zero count into -100.
                Dim strSql As String = "UPDATE " & m_strTable & " SET " & m_strNmCol & " = @p0, MNT_YMD = @p1, INPMAN = @p2, CNTER = CNTER + 1" &
                                       FncWhere(lstVal) & " AND " & m_strCdCol & " = @p" & lstVal.Count & " AND CNTER = @p" & (lstVal.Count + 1)
                ' These two are added in the same order as the numbers written into the string
                ' above (code, then CNTER).
                lstVal.Add(typ.CD)
                lstVal.Add(typ.CNTER)
                Return FncRun(strSql, lstVal, 1)
            End Function)
    End Function

    Public Function FncDelete(ByVal PI_Cd As String, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Return FncKousin(PI_CanCommit, PO_ErrMsg, PI_Cd, "削除",
            Function(strNow As String)
                Dim lstVal As New List(Of Object)
                ' The delete does not compare CNTER, only the code. A record already deleted
                ' elsewhere affects 0 rows, which is reported as -100.
                Dim strSql As String = "DELETE FROM " & m_strTable & FncWhere(lstVal) & " AND " & m_strCdCol & " = @p" & lstVal.Count
                lstVal.Add(PI_Cd)
                Return FncRun(strSql, lstVal, 1)
            End Function)
    End Function

    ' SQL を実行し、処理件数が PI_Count でなければ -100 (他で更新・削除済み)
    Private Function FncRun(ByVal PI_Sql As String, ByVal PI_Vals As List(Of Object), ByVal PI_Count As Integer) As Com01Def.Com01Err
        Dim intCnt As Integer
        Dim rtn As Com01Def.Com01Err = m_Com01.RunSql(PI_Sql, intCnt, PI_Vals.ToArray())
        ' -100 is not a named member, so it is cast. It replaces Ok only when the row count is
        ' wrong; error codes from RunSql pass through unchanged. Example: an update that matches 0
        ' rows returns -100.
        Return If(rtn = Com01Def.Com01Err.Ok AndAlso intCnt <> PI_Count, CType(-100, Com01Def.Com01Err), rtn)
    End Function

    Private Function FncKousin(ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String, ByVal PI_Cd As String, ByVal PI_Syori As String,
                               ByVal PI_Body As Func(Of String, Com01Def.Com01Err)) As Integer
        Dim strKey As String = "(" & m_strMstNm & "　コード[" & PI_Cd & "])"
        ' blnTrn is True only while a transaction begun here is open. Finally rolls it back on
        ' every early Return and on exceptions. It is set back to False after Commit so the
        ' rollback is skipped.
        Dim blnTrn As Boolean = False
        PO_ErrMsg = ""
        Try
            ' When PI_CanCommit is False, no transaction is begun, committed or rolled back here;
            ' any outer transaction is left to the caller.
            If PI_CanCommit Then
                If m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Return -255
                End If
                blnTrn = True
            End If
            ' Server time is read once and given to the body as strNow, so all date columns
            ' written by one call get the same value.
            Select Case PI_Body(m_Com01.GetSvrTime(False))
                Case Com01Def.Com01Err.Ok
                ' Returned by RunSql when an insert collides with an existing key. It is reported
                ' as -100 like a concurrent change, not as -255.
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。" & strKey
                    Return -100
                Case CType(-100, Com01Def.Com01Err)
                    PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。" & strKey
                    Return -100
                Case Else
                    PO_ErrMsg = m_strMstNm & "の" & PI_Syori & "に失敗しました。" & strKey
                    Return -255
            End Select
            If blnTrn Then
                m_Com01.Commit()
                blnTrn = False
            End If
            Return 0
        Catch ex As Exception
            ' The exception's own message is returned as it is, without the master name or code.
            PO_ErrMsg = ex.Message
            Return -255
        Finally
            If blnTrn Then m_Com01.RollBack()
        End Try
    End Function

End Class

' 仕入先分類
Public Class CLS_M41_SirskBnr
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        ' Each derived constructor sets all four names the base class puts into SQL and messages.
        m_strTable = "M41_SIRSK_BNR" : m_strCdCol = "SIRSK_BNR_CD" : m_strNmCol = "SIRSK_BNR_NM" : m_strMstNm = "仕入先分類マスタ"
    End Sub
    ' PI_Opt は読込の追加条件 (この画面は "")
    Public Function GetSirskBnr(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
    Public Function GetOneSirskBnr(ByVal PI_Cd As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function
End Class

' 商品分類 (区分 1～3、2 と 3 は親の分類コードの下)
Public Class CLS_M51_HinBnr
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M51_HIN_BNR" : m_strCdCol = "HIN_BNR_CD" : m_strNmCol = "HIN_BNR_NM" : m_strMstNm = "商品分類マスタ"
    End Sub
    ' 区分と親の分類コード (区分 1 は親なし) を以降の読込・登録の条件にする。PI_Cd1・PI_Cd2 が Nothing ならその条件なし
    Public Sub SetKey(ByVal PI_Kbn As String, ByVal PI_Cd1 As String, ByVal PI_Cd2 As String)
        ' Cleared first, so a parent code left by an earlier call does not stay as a condition.
        ' For example, SetKey("1", Nothing, Nothing) leaves only HIN_BNR_KBN.
        m_dicKey.Clear()
        m_dicKey("HIN_BNR_KBN") = PI_Kbn
        If PI_Cd1 IsNot Nothing Then m_dicKey("HIN_BNR_CD1") = PI_Cd1
        If PI_Cd2 IsNot Nothing Then m_dicKey("HIN_BNR_CD2") = PI_Cd2
    End Sub
    ' 区分 PI_Kbn の分類を PO_Ds の表 PI_TableNm へ (親コードが "" なら全ての親)
    Public Function GetHinBnr(ByRef PI_Kbn As String, ByRef PO_Ds As DataSet, ByRef PI_Cd1 As String, ByRef PI_Cd2 As String, ByRef PI_TableNm As String, ByRef PO_ErrMsg As String) As Integer
        ' An empty parent code becomes Nothing, which drops that condition and reads across all
        ' parents. GetOneHinBnr does not convert, so there "" would be matched as a value.
        SetKey(PI_Kbn, If(PI_Cd1 = "", Nothing, PI_Cd1), If(PI_Cd2 = "", Nothing, PI_Cd2))
        Return FncGet(PO_Ds, PI_TableNm, PO_ErrMsg)
    End Function
    Public Function GetOneHinBnr(ByVal PI_Kbn As String, ByVal PI_Cd As String, ByVal PI_Cd1 As String, ByVal PI_Cd2 As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        ' The keys set here stay for later FncInsert, FncUpdate and FncDelete calls on the same
        ' object.
        SetKey(PI_Kbn, PI_Cd1, PI_Cd2)
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function
End Class

' 整備分類
Public Class CLS_M72_SeibiBnr
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M72_SEIBI_BNR" : m_strCdCol = "SEIBI_BNR_CD" : m_strNmCol = "SEIBI_BNR_NM" : m_strMstNm = "整備分類マスタ"
    End Sub
    Public Function GetSeibiBnr(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
    Public Function GetOneSeibiBnr(ByVal PI_Cd As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function
End Class

' 配達区分・返却区分 (HAIHEN_FL で分ける)
Public Class CLS_M37_Haihen
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M37_HAIHEN" : m_strCdCol = "HAIHEN_CD" : m_strNmCol = "HAIHEN_NM" : m_strMstNm = "配返区分マスタ"
    End Sub
    ' 以降の読込・登録を配達か返却かにする
    Public Sub SetKey(ByVal PI_Fl As FKDef.genmHaihenFl)
        ' The only key is overwritten, so no Clear is needed. The enum is stored as Integer so the
        ' parameter is sent as a number.
        m_dicKey("HAIHEN_FL") = CInt(PI_Fl)
    End Sub
    Public Function GetHaihen(ByVal PI_Fl As FKDef.genmHaihenFl, ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        SetKey(PI_Fl)
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
    Public Function GetOneHaihen(ByVal PI_Cd As String, ByVal PI_Fl As FKDef.genmHaihenFl, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        SetKey(PI_Fl)
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function
End Class

' 見積摘要
Public Class CLS_M36_MitTekiyo
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M36_MIT_TEKIYO" : m_strCdCol = "MITTEKI_CD" : m_strNmCol = "MITTEKI_NM" : m_strMstNm = "見積摘要マスタ"
    End Sub
    Public Function GetMitTekiyo(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
End Class

' 摘要
Public Class CLS_M38_Tekiyou
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M38_TEKIYOU" : m_strCdCol = "TEKI_CD" : m_strNmCol = "TEKI_NM" : m_strMstNm = "摘要マスタ"
    End Sub
    Public Function GetTekiyou(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
End Class

' 単位
Public Class CLS_M39_Tani
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M39_TANI" : m_strCdCol = "TANI_CD" : m_strNmCol = "TANI_NM" : m_strMstNm = "単位マスタ"
    End Sub
    Public Function GetTani(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
End Class

' 敬称
Public Class CLS_M27_Keisyo
    Inherits CLS_BnrMst
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M27_KEISYO" : m_strCdCol = "KEISYO_CD" : m_strNmCol = "KEISYO_NM" : m_strMstNm = "敬称マスタ"
    End Sub
    Public Function GetKeisyo(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
End Class
