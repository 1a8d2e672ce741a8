' Reads, adds, changes and deletes rows of M54_TOKSK_HIN_TNK, which the messages call the
' customer-specific item unit price master, through the Com01 helper given to the constructor.
' Callers set the public m_Joken search conditions and the m_tok price type, rate and rounding
' fields first. FncMakeSqlRead turns m_Joken into the one SELECT used by both GetTokskTnk
' overloads and GetOneTokskTnk, and SetToStruct turns each row into a gtypTokskTnk, deriving item
' prices from those fields. FncUpdate and FncDelete call FncLockMyRec to lock the row and check
' its CNTER counter before writing, each optionally inside its own transaction. Apart from the
' constructor, methods report through an Integer code and an error message, starting at -255 and
' setting Com01Def.RTN_OK only at the end of the success path.
Option Strict On
Option Explicit On

Public Class CLS_M54_TokskTnk

    Private Const C_CLASS_NAME As String = "CLS_M54_001"

    ''' <summary>
    ''' Database helper behind every query and statement here; the constructor refuses Nothing.
    ''' </summary>
    Public m_Com01 As Com01
    ''' <summary>
    ''' Search conditions read by FncMakeSqlRead, and by SetToStruct for UseKakeRate; set them
    ''' before a read, and note that GetOneTokskTnk overwrites them.
    ''' </summary>
    Public m_Joken As gtypSearch
    ''' <summary>
    ''' Rate applied to the chosen sale price as value * rate / 100 when m_Joken.UseKakeRate is
    ''' True; for example a base of 1200 at rate 80 gives 960.
    ''' </summary>
    Public m_tokTKA_KAKE_RATE As Integer
    ''' <summary>
    ''' Chooses which M52_HIN price column SetToStruct reads into HIN_TNK_NUKI; a value matching
    ''' none of its cases gives 0.
    ''' </summary>
    Public m_tokTKA_SYURUI As FKDef.genmTokskTkaSyurui
    ''' <summary>
    ''' Rate for the _RENT, _HI, _TUKI and _KIHON item prices, applied the same way as
    ''' m_tokTKA_KAKE_RATE.
    ''' </summary>
    Public m_tokTKA_KAKE_RATE_RENT As Integer
    ''' <summary>
    ''' Price column family for the _RENT, _HI and _TUKI item prices, chosen separately from
    ''' m_tokTKA_SYURUI.
    ''' </summary>
    Public m_tokTKA_SYURUI_RENT As FKDef.genmTokskTkaSyurui
    ''' <summary>
    ''' Rounding mode passed to FK01.FK01_RoundDecimal for every derived HIN_ price.
    ''' </summary>
    Public m_tokKNG_HSU_FL As FKDef.genmKngHsuFl

    ''' <summary>
    ''' Filter and sort for FncMakeSqlRead: TokskCd limits the customer code, HinCd1 and HinCd2 form
    ''' an inclusive item-code range, AllHin switches to the union query that also lists items with
    ''' no customer row, and Junjo picks the sort. An empty string means no condition; a field left
    ''' Nothing also counts as empty, because VB's &lt;&gt; treats Nothing and "" as equal.
    ''' </summary>
    Public Structure gtypSearch
        Public TokskCd As String
        Public HinCd1 As String
        Public HinCd2 As String
        Public AllHin As Boolean
        Public UseKakeRate As Boolean
        Public HinSiyoKbn As MstDef.defFindSiyoKbn
        Public Junjo As Integer

        ''' <summary>
        ''' Resets to no filters, the rate applied, and sorting by item code; GetOneTokskTnk depends
        ''' on these defaults, AllHin False in particular.
        ''' </summary>
        Public Sub Initialize()
            Me.TokskCd = ""
            Me.HinCd1 = ""
            Me.HinCd2 = ""
            Me.AllHin = False
            Me.UseKakeRate = True
            Me.HinSiyoKbn = MstDef.defFindSiyoKbn.All
            Me.Junjo = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One row as returned by the readers: URI_ fields hold the customer's own prices from
    ''' M54_TOKSK_HIN_TNK as stored, HIN_ fields hold item prices derived by SetToStruct, and CNTER
    ''' is the row counter FncUpdate compares with the database.
    ''' </summary>
    Public Structure gtypTokskTnk
        Public TOKSK_CD As String
        Public HIN_CD As String
        Public URI_TNK_NUKI As Decimal
        Public URI_TNK_NUKI_RENT As Decimal
        Public URI_TNK_NUKI_HI As Decimal
        Public URI_TNK_NUKI_TUKI As Decimal
        Public URI_TNK_NUKI_KIHON As Decimal
        Public TOKSK_RM As String
        Public HIN_RM As String
        Public HIN_TNK_NUKI As Decimal
        Public HIN_TNK_NUKI_RENT As Decimal
        Public HIN_TNK_NUKI_HI As Decimal
        Public HIN_TNK_NUKI_TUKI As Decimal
        Public HIN_TNK_NUKI_KIHON As Decimal
        Public HIN_BNR_NM1 As String
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        Public CNTER As Integer
        Public KousinSiji As MstDef.defKousin

        ''' <summary>
        ''' CNTER starts at -1, the value FncLockMyRec reads as "do not compare", so FncUpdate with
        ''' a struct that was never filled by a read does no counter check.
        ''' </summary>
        Public Sub Initialize()
            Me.TOKSK_CD = ""
            Me.HIN_CD = ""
            Me.URI_TNK_NUKI = 0
            Me.URI_TNK_NUKI_RENT = 0
            Me.URI_TNK_NUKI_HI = 0
            Me.URI_TNK_NUKI_TUKI = 0
            Me.URI_TNK_NUKI_KIHON = 0
            Me.TOKSK_RM = ""
            Me.HIN_RM = ""
            Me.HIN_TNK_NUKI = 0
            Me.HIN_TNK_NUKI_RENT = 0
            Me.HIN_TNK_NUKI_HI = 0
            Me.HIN_TNK_NUKI_TUKI = 0
            Me.HIN_TNK_NUKI_KIHON = 0
            Me.HIN_BNR_NM1 = ""
            Me.TRK_YMD = ""
            Me.MNT_YMD = ""
            Me.INPMAN = ""
            Me.CNTER = -1
            Me.KousinSiji = MstDef.defKousin.Skip
        End Sub
    End Structure

    ''' <summary>
    ''' This is the only place in the class that throws to the caller; every other public method
    ''' catches exceptions and returns a code.
    ''' </summary>
    Public Sub New(ByRef PI_Com01 As Com01)

        If (PI_Com01 Is Nothing) Then
            Throw New Exception("CLS_M54_001初期化エラー  PI_Com01がNothingです")
        Else
            m_Com01 = PI_Com01
        End If
    End Sub

    ''' <summary>
    ''' Reads the rows matching m_Joken and appends one gtypTokskTnk per row, in FncMakeSqlRead's
    ''' sort order. Returns RTN_OK on success, 15 when ExecuteAdapter returns Com01Err.Inv, and -255
    ''' with PO_ErrMsg set for a Nothing list, a read failure or any exception. m_Joken and the
    ''' m_tok fields must be set first, because SetToStruct prices each row from them.
    ''' </summary>
    Function GetTokskTnk(ByRef PO_DataList As List(Of gtypTokskTnk), ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "GetTokskTnk"
        Dim intRtn As Com01Def.Com01Err
        Dim strSql As String
        Dim dsMyDs As DataSet = Nothing
        Dim structData As New gtypTokskTnk
        Dim intCount As Integer
        Dim intDataCount As Integer

        ' Default result for every early exit; only the final success step replaces it.
        GetTokskTnk = -255

        Try

            PO_ErrMsg = ""

            If (PO_DataList Is Nothing) Then
                PO_ErrMsg = "得意先別商品単価データを設定するリストがNothingです"
                Exit Function
            End If

            ' The list is emptied before the query, so the 15 and read-failure returns give an
            ' empty list, while an exception in the loop leaves the rows already added.
            PO_DataList.Clear()

            ' SQL作成
            strSql = ""
            strSql = Me.FncMakeSqlRead()

            ' A new DataSet per call; ExecuteAdapter fills it, and the rows are read from
            ' Tables(0) below.
            dsMyDs = New DataSet

            intRtn = m_Com01.ExecuteAdapter(strSql, dsMyDs, "")

            If (intRtn < 0) Then
                'Com.ExecuteAdapter時にエラー
                PO_ErrMsg = "得意先別商品単価マスタの読み込みに失敗しました。"
                Exit Function
            End If

            ' Com01Err.Inv is returned as 15 with the list still empty; it is tested after the
            ' negative check, so a negative code would never reach it.
            If (intRtn = Com01Def.Com01Err.Inv) Then

                GetTokskTnk = 15

                dsMyDs.Dispose()
                dsMyDs = Nothing

                Exit Function
            End If

            intDataCount = dsMyDs.Tables(0).Rows.Count

            ' gtypTokskTnk is a Structure, so Add stores a copy, and reusing structData for the
            ' next row leaves earlier entries unchanged; SetToStruct re-initializes it so no field
            ' carries over between rows.
            For intCount = 0 To intDataCount - 1

                ' マスタデータをSt_MSTDATAにセット
                Me.SetToStruct(dsMyDs.Tables(0).Rows(intCount), structData)

                'Listに追加
                PO_DataList.Add(structData)

            Next

            dsMyDs.Dispose()

            dsMyDs = Nothing

            GetTokskTnk = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            ' A StackTrace built inside the Catch has this method as frame 0, so the message ends
            ' with the declaring class and method name after the exception text; the other methods
            ' build the same format.
            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg
        Finally
            ' Disposes the DataSet on any exit where it is still set, since the success and Inv
            ' paths already set it to Nothing; an exception from Dispose is swallowed so it cannot
            ' replace the result or message.
            Try
                If (dsMyDs Is Nothing) = False Then
                    dsMyDs.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try

    End Function


    ''' <summary>
    ''' Fills PO_Struct from one query row. The customer columns with _Tok aliases are copied as
    ''' stored, while each HIN_ price is taken from the M52_HIN column family chosen by
    ''' m_tokTKA_SYURUI or m_tokTKA_SYURUI_RENT, scaled by the rate, then rounded. Each column goes
    ''' through CStr, CDec, CDate or CInt, so a NULL value raises an exception that the calling
    ''' reader turns into -255; the queries wrap only TOKSK_RM and HIN_BNR_NM1 in IsNull.
    ''' </summary>
    Private Sub SetToStruct(ByRef PI_DataRow As DataRow, ByRef PO_Struct As gtypTokskTnk)

        ' Clears what the previous row left behind, because the list reader passes the same struct
        ' for every row.
        PO_Struct.Initialize()

        Dim intKakeRate As Integer
        Dim intKakeRateRent As Integer
        Dim intKeta As Integer

        With PI_DataRow

            '得意先商品単価取得
            PO_Struct.TOKSK_CD = CStr(.Item("TOKSK_CD"))
            PO_Struct.HIN_CD = CStr(.Item("HIN_CD"))
            PO_Struct.URI_TNK_NUKI = CDec(.Item("URI_TNK_NUKI_Tok"))
            PO_Struct.URI_TNK_NUKI_RENT = CDec(.Item("URI_TNK_NUKI_RENT_Tok"))
            PO_Struct.URI_TNK_NUKI_HI = CDec(.Item("URI_TNK_NUKI_HI_Tok"))
            PO_Struct.URI_TNK_NUKI_TUKI = CDec(.Item("URI_TNK_NUKI_TUKI_Tok"))
            PO_Struct.URI_TNK_NUKI_KIHON = CDec(.Item("URI_TNK_NUKI_KIHON_Tok"))
            PO_Struct.TOKSK_RM = CStr(.Item("TOKSK_RM"))

            '商品単価取得
            PO_Struct.HIN_RM = CStr(.Item("HIN_RM"))

            ' With UseKakeRate False both rates become 100, so x * 100 / 100 leaves the item price
            ' unchanged before rounding.
            If (Me.m_Joken.UseKakeRate = True) Then
                intKakeRate = Me.m_tokTKA_KAKE_RATE
            Else
                intKakeRate = 100
            End If

            If (Me.m_Joken.UseKakeRate = True) Then
                intKakeRateRent = Me.m_tokTKA_KAKE_RATE_RENT
            Else
                intKakeRateRent = 100
            End If

            ' Example: UriTka2 with URI_TNK2_NUKI 1500 at rate 90 gives 1500 * 90 / 100 = 1350;
            ' Decimal keeps fractions, so 999 at rate 85 gives 849.15 until the rounding step
            ' below.
            Select Case (Me.m_tokTKA_SYURUI)

                Case FKDef.genmTokskTkaSyurui.HyojunUri
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("HURI_TNK_NUKI")) * CDec(intKakeRate)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka1
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("URI_TNK1_NUKI")) * CDec(intKakeRate)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka2
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("URI_TNK2_NUKI")) * CDec(intKakeRate)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka3
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("URI_TNK3_NUKI")) * CDec(intKakeRate)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka4
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("URI_TNK4_NUKI")) * CDec(intKakeRate)) / 100

                Case FKDef.genmTokskTkaSyurui.UriGenTka
                    PO_Struct.HIN_TNK_NUKI = (CDec(.Item("HGEN_TNK_NUKI")) * CDec(intKakeRate)) / 100

                Case Else
                    PO_Struct.HIN_TNK_NUKI = 0
            End Select

            ' A rental price type with no branch below falls to Case Else and yields 0 for the
            ' rental, daily and monthly prices.
            Select Case (Me.m_tokTKA_SYURUI_RENT)

                Case FKDef.genmTokskTkaSyurui.HyojunUri
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("HURI_TNK_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("HURI_TNK_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("HURI_TNK_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka1
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("URI_TNK1_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("URI_TNK1_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("URI_TNK1_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka2
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("URI_TNK2_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("URI_TNK2_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("URI_TNK2_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka3
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("URI_TNK3_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("URI_TNK3_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("URI_TNK3_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case FKDef.genmTokskTkaSyurui.UriTka4
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("URI_TNK4_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("URI_TNK4_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("URI_TNK4_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case FKDef.genmTokskTkaSyurui.UriGenTka
                    PO_Struct.HIN_TNK_NUKI_RENT = (CDec(.Item("HGEN_TNK_NUKI_RENT")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_HI = (CDec(.Item("HGEN_TNK_NUKI_HI")) * CDec(intKakeRateRent)) / 100
                    PO_Struct.HIN_TNK_NUKI_TUKI = (CDec(.Item("HGEN_TNK_NUKI_TUKI")) * CDec(intKakeRateRent)) / 100

                Case Else
                    PO_Struct.HIN_TNK_NUKI_RENT = 0
                    PO_Struct.HIN_TNK_NUKI_HI = 0
                    PO_Struct.HIN_TNK_NUKI_TUKI = 0
            End Select

            ' HIN_TNK_NUKI_KIHON always comes from HURI_TNK_NUKI_KIHON, whatever
            ' m_tokTKA_SYURUI_RENT is, but it is scaled by the rental rate.
            PO_Struct.HIN_TNK_NUKI_KIHON = (CDec(.Item("HURI_TNK_NUKI_KIHON")) * CDec(intKakeRateRent)) / 100

            '品目分類１
            PO_Struct.HIN_BNR_NM1 = CStr(.Item("HIN_BNR_NM1"))

            '登録日時
            PO_Struct.TRK_YMD = CDate(.Item("TRK_YMD_Tok")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            '最終日時
            PO_Struct.MNT_YMD = CDate(.Item("MNT_YMD_Tok")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            '最終担当者
            PO_Struct.INPMAN = CStr(.Item("INPMAN_Tok"))
            ' Rows produced by the AllHin branch of FncMakeSqlRead carry -1 here, the same value
            ' Initialize uses.
            PO_Struct.CNTER = CInt(.Item("CNTER_Tok"))
        End With

        '単価端数処理
        intKeta = FK01.gKetaTANKA_SYOSU_DISP
        ' Only the five derived HIN_ prices are rounded, each through Double and back to Decimal,
        ' using the digit count in FK01.gKetaTANKA_SYOSU_DISP and the mode in m_tokKNG_HSU_FL; the
        ' URI_ customer prices keep their stored values.
        PO_Struct.HIN_TNK_NUKI = CDec(FK01.FK01_RoundDecimal(CDbl(PO_Struct.HIN_TNK_NUKI), intKeta, Me.m_tokKNG_HSU_FL))
        PO_Struct.HIN_TNK_NUKI_RENT = CDec(FK01.FK01_RoundDecimal(CDbl(PO_Struct.HIN_TNK_NUKI_RENT), intKeta, Me.m_tokKNG_HSU_FL))
        PO_Struct.HIN_TNK_NUKI_HI = CDec(FK01.FK01_RoundDecimal(CDbl(PO_Struct.HIN_TNK_NUKI_HI), intKeta, Me.m_tokKNG_HSU_FL))
        PO_Struct.HIN_TNK_NUKI_TUKI = CDec(FK01.FK01_RoundDecimal(CDbl(PO_Struct.HIN_TNK_NUKI_TUKI), intKeta, Me.m_tokKNG_HSU_FL))
        PO_Struct.HIN_TNK_NUKI_KIHON = CDec(FK01.FK01_RoundDecimal(CDbl(PO_Struct.HIN_TNK_NUKI_KIHON), intKeta, Me.m_tokKNG_HSU_FL))

    End Sub

    '「得意先別商品単価照会」のリスト用読込関数
    '引数：DataSet、String、String
    Function GetTokskTnk(ByRef PO_Ds As DataSet, ByRef PI_TableNm As String, ByRef PO_ErrMsg As String) As Integer
        ' Runs the same query as the list overload but leaves the rows raw in the caller's DataSet
        ' under PI_TableNm, so no price type, rate or rounding is applied and the HIN_ prices are
        ' not derived; the caller owns and disposes the DataSet. Returns RTN_OK, 15 on
        ' Com01Err.Inv, or -255 with a message.
        Dim intRtn As Com01Def.Com01Err
        Dim strSql As String

        Const THIS_METHOD_NAME As String = "GetTokskTnk"

        GetTokskTnk = -255

        Try

            '初期処理
            PO_ErrMsg = ""

            '引数チェック(DataSet　PO_Ds)
            If PO_Ds Is Nothing Then
                PO_ErrMsg = "得意先別商品単価データを設定するDataSetがNothingです"
                Exit Try
            End If

            ' SQL作成
            strSql = ""
            strSql = Me.FncMakeSqlRead()

            '商品単価マスタ読み込みExecuteAdapter
            intRtn = m_Com01.ExecuteAdapter(strSql, PO_Ds, PI_TableNm)
            If (intRtn < 0) Then
                'Com.ExecuteAdapter時にエラー
                PO_ErrMsg = "得意先別商品単価マスタの読み込みに失敗しました。"
                Exit Try
            End If

            'データーがなかった場合
            If (intRtn = Com01Def.Com01Err.Inv) Then
                GetTokskTnk = 15

                Exit Try
            End If

            GetTokskTnk = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg
        End Try

    End Function

    ''' <summary>
    ''' Builds the SELECT shared by all three readers from m_Joken and gstrKaiCd. Both branches
    ''' return the same columns and aliases, which SetToStruct reads by name: customer columns carry
    ''' a _Tok suffix, and every M52_HIN price family is selected so the price type can be chosen
    ''' after the query. Values are embedded as quoted literals after FncSqlStr doubles their
    ''' quotes.
    ''' </summary>
    Private Function FncMakeSqlRead() As String
        Dim strSql As String

        strSql = ""

        ' Without AllHin only existing customer price rows are returned: the INNER JOIN drops
        ' price rows whose item is missing from M52_HIN for the same company, while the LEFT JOINs
        ' keep rows whose customer or HIN_BNR_KBN '1' classification is missing, with IsNull
        ' giving ''.
        If (Me.m_Joken.AllHin = False) Then

            strSql = "SELECT "
            strSql &= " M.TOKSK_CD,  "
            strSql &= " M.URI_TNK_NUKI AS URI_TNK_NUKI_Tok,"
            strSql &= " M.URI_TNK_NUKI_RENT AS URI_TNK_NUKI_RENT_Tok,"
            strSql &= " M.URI_TNK_NUKI_HI AS URI_TNK_NUKI_HI_Tok,"
            strSql &= " M.URI_TNK_NUKI_TUKI AS URI_TNK_NUKI_TUKI_Tok,"
            strSql &= " M.URI_TNK_NUKI_KIHON AS URI_TNK_NUKI_KIHON_Tok,"
            strSql &= " M.TRK_YMD AS TRK_YMD_Tok,"
            strSql &= " M.MNT_YMD AS MNT_YMD_Tok,"
            strSql &= " M.INPMAN AS INPMAN_Tok,"
            strSql &= " M.CNTER AS CNTER_Tok,"
            strSql &= " IsNull(TK.TOKSK_RM, '') AS TOKSK_RM,  "
            strSql &= " HN.HIN_CD, HN.HIN_RM, HN.HIN_KM, HN.HIN_BNR_CD1, "
            strSql &= " HN.HGEN_TNK_NUKI, "
            strSql &= " HN.HURI_TNK_NUKI, "
            strSql &= " HN.URI_TNK1_NUKI, "
            strSql &= " HN.URI_TNK2_NUKI, "
            strSql &= " HN.URI_TNK3_NUKI, "
            strSql &= " HN.URI_TNK4_NUKI, "
            strSql &= " HN.HGEN_TNK_NUKI_RENT, "
            strSql &= " HN.HURI_TNK_NUKI_RENT, "
            strSql &= " HN.URI_TNK1_NUKI_RENT, "
            strSql &= " HN.URI_TNK2_NUKI_RENT, "
            strSql &= " HN.URI_TNK3_NUKI_RENT, "
            strSql &= " HN.URI_TNK4_NUKI_RENT, "
            strSql &= " HN.HGEN_TNK_NUKI_HI, "
            strSql &= " HN.HURI_TNK_NUKI_HI, "
            strSql &= " HN.URI_TNK1_NUKI_HI, "
            strSql &= " HN.URI_TNK2_NUKI_HI, "
            strSql &= " HN.URI_TNK3_NUKI_HI, "
            strSql &= " HN.URI_TNK4_NUKI_HI, "
            strSql &= " HN.HGEN_TNK_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_TUKI, "
            strSql &= " HN.URI_TNK1_NUKI_TUKI, "
            strSql &= " HN.URI_TNK2_NUKI_TUKI, "
            strSql &= " HN.URI_TNK3_NUKI_TUKI, "
            strSql &= " HN.URI_TNK4_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_KIHON, "
            strSql &= " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1 "
            strSql &= "FROM "
            strSql &= " M54_TOKSK_HIN_TNK AS M "
            strSql &= " INNER JOIN M52_HIN AS HN ON "
            strSql &= " HN.HIN_CD = M.HIN_CD AND "
            strSql &= " HN.KAISYA_CD = M.KAISYA_CD "
            strSql &= " LEFT JOIN M32_TOKSK AS TK ON "
            strSql &= " TK.TOKSK_CD = M.TOKSK_CD AND "
            strSql &= " TK.KAISYA_CD = M.KAISYA_CD "
            strSql &= " LEFT JOIN M51_HIN_BNR AS HNB ON "
            strSql &= " HNB.HIN_BNR_KBN = '1' AND "
            strSql &= " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
            strSql &= " HNB.KAISYA_CD = HN.KAISYA_CD "

            With Me.m_Joken
                ' Each optional condition ends in AND and the company condition always closes the
                ' list, so any mix is valid; for example TokskCd A01 and HinCd2 B99 give WHERE
                ' M.TOKSK_CD = 'A01' AND M.HIN_CD <= 'B99' AND M.KAISYA_CD = gstrKaiCd. The item
                ' range is an inclusive string comparison.
                strSql &= "WHERE "
                If (.TokskCd <> "") Then
                    strSql &= " M.TOKSK_CD = '" & FncSqlStr(.TokskCd) & "' AND "
                End If
                If (.HinCd1 <> "") Then
                    strSql &= " M.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
                End If
                If (.HinCd2 <> "") Then
                    strSql &= " M.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
                End If
                strSql &= " M.KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

                ' The customer code is always the first sort key; Junjo 0, 1, 2 and 3 then add
                ' item code, HIN_KM, TRK_YMD_Tok, or classification code followed by item code.
                strSql &= "ORDER BY M.TOKSK_CD ASC, "

                Select Case (.Junjo)
                    Case 0
                        strSql &= "HN.HIN_CD ASC "
                    Case 1
                        strSql &= "HN.HIN_KM ASC "
                    Case 2
                        strSql &= "TRK_YMD_Tok ASC "
                    Case 3
                        '2016/10/13 $0235-->
                        strSql &= "HN.HIN_BNR_CD1 ASC, HN.HIN_CD ASC "
                        '<--
                End Select

            End With

        Else

            ' With AllHin, one customer's view of every company item is built as a UNION of two
            ' SELECTs inside the derived table AHN, and TOKSK_CD in both parts is the literal
            ' search value rather than a column.
            strSql = ""

            strSql &= "SELECT * "
            strSql &= "FROM ("

            strSql &= "("

            ' First part: items of the company within the range that have no M54_TOKSK_HIN_TNK row
            ' for this customer, given literal customer prices of 0, CNTER -1 and TRK_YMD_Tok
            ' '2999/12/31'.
            strSql &= "SELECT"

            strSql &= " '" & FncSqlStr(m_Joken.TokskCd) & "' AS TOKSK_CD,  "
            strSql &= " 0 AS URI_TNK_NUKI_Tok,"
            strSql &= " 0 AS URI_TNK_NUKI_RENT_Tok,"
            strSql &= " 0 AS URI_TNK_NUKI_HI_Tok,"
            strSql &= " 0 AS URI_TNK_NUKI_TUKI_Tok,"
            strSql &= " 0 AS URI_TNK_NUKI_KIHON_Tok,"
            strSql &= " '2999/12/31' AS TRK_YMD_Tok,"
            strSql &= " '' AS MNT_YMD_Tok,"
            strSql &= " '' AS INPMAN_Tok,"
            strSql &= " -1 AS CNTER_Tok,"
            strSql &= " IsNull(TK.TOKSK_RM, '') AS TOKSK_RM,  "
            strSql &= " HN.HIN_CD, HN.HIN_RM, HN.HIN_KM, HN.HIN_BNR_CD1, "
            strSql &= " HN.HGEN_TNK_NUKI, "
            strSql &= " HN.HURI_TNK_NUKI, "
            strSql &= " HN.URI_TNK1_NUKI,"
            strSql &= " HN.URI_TNK2_NUKI,"
            strSql &= " HN.URI_TNK3_NUKI,"
            strSql &= " HN.URI_TNK4_NUKI,"
            strSql &= " HN.HGEN_TNK_NUKI_RENT, "
            strSql &= " HN.HURI_TNK_NUKI_RENT, "
            strSql &= " HN.URI_TNK1_NUKI_RENT, "
            strSql &= " HN.URI_TNK2_NUKI_RENT, "
            strSql &= " HN.URI_TNK3_NUKI_RENT, "
            strSql &= " HN.URI_TNK4_NUKI_RENT, "
            strSql &= " HN.HGEN_TNK_NUKI_HI, "
            strSql &= " HN.HURI_TNK_NUKI_HI, "
            strSql &= " HN.URI_TNK1_NUKI_HI, "
            strSql &= " HN.URI_TNK2_NUKI_HI, "
            strSql &= " HN.URI_TNK3_NUKI_HI, "
            strSql &= " HN.URI_TNK4_NUKI_HI, "
            strSql &= " HN.HGEN_TNK_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_TUKI, "
            strSql &= " HN.URI_TNK1_NUKI_TUKI, "
            strSql &= " HN.URI_TNK2_NUKI_TUKI, "
            strSql &= " HN.URI_TNK3_NUKI_TUKI, "
            strSql &= " HN.URI_TNK4_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_KIHON, "
            strSql &= " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1 "

            strSql &= "FROM"
            strSql &= " M52_HIN AS HN "
            ' This LEFT JOIN matches on literal values rather than a price row, so every item row
            ' carries the searched customer's TOKSK_RM, or '' when that customer code has no
            ' M32_TOKSK row.
            strSql &= " LEFT JOIN M32_TOKSK AS TK ON "
            strSql &= " TK.TOKSK_CD = '" & FncSqlStr(m_Joken.TokskCd) & "' AND "
            strSql &= " TK.KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "'"
            strSql &= " LEFT JOIN M51_HIN_BNR AS HNB ON "
            strSql &= " HNB.HIN_BNR_KBN = '1' AND "
            strSql &= " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
            strSql &= " HNB.KAISYA_CD = HN.KAISYA_CD "

            strSql &= "WHERE"
            ' NOT IN removes every item that has a row for this customer and company, which keeps
            ' the two parts from sharing any item code.
            strSql &= " HN.HIN_CD NOT IN ("

            strSql &= "SELECT"
            strSql &= " THM.HIN_CD "
            strSql &= "FROM"
            strSql &= " M54_TOKSK_HIN_TNK AS THM "
            strSql &= "WHERE"
            strSql &= " THM.TOKSK_CD = '" & FncSqlStr(Me.m_Joken.TokskCd) & "' AND "
            strSql &= " THM.KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            strSql &= " ) AND "

            With Me.m_Joken

                If (.HinCd1 <> "") Then
                    strSql &= " HN.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
                End If
                If (.HinCd2 <> "") Then
                    strSql &= " HN.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
                End If
                strSql &= " HN.KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            End With

            strSql &= ")"

            ' UNION also removes identical rows, but with the NOT IN above the two parts already
            ' have disjoint item codes.
            strSql &= " UNION "

            strSql &= "("

            ' Second part: the same join as the non-AllHin query, always limited to this customer
            ' plus the optional item range.
            strSql &= "SELECT "
            strSql &= " '" & FncSqlStr(Me.m_Joken.TokskCd) & "' AS TOKSK_CD,  "
            strSql &= " M.URI_TNK_NUKI AS URI_TNK_NUKI_Tok,"
            strSql &= " M.URI_TNK_NUKI_RENT AS URI_TNK_NUKI_RENT_Tok,"
            strSql &= " M.URI_TNK_NUKI_HI AS URI_TNK_NUKI_HI_Tok,"
            strSql &= " M.URI_TNK_NUKI_TUKI AS URI_TNK_NUKI_TUKI_Tok,"
            strSql &= " M.URI_TNK_NUKI_KIHON AS URI_TNK_NUKI_KIHON_Tok,"
            strSql &= " M.TRK_YMD AS TRK_YMD_Tok,"
            strSql &= " M.MNT_YMD AS MNT_YMD_Tok,"
            strSql &= " M.INPMAN AS INPMAN_Tok,"
            strSql &= " M.CNTER AS CNTER_Tok,"
            strSql &= " IsNull(TK.TOKSK_RM, '') AS TOKSK_RM,  "
            strSql &= " HN.HIN_CD, HN.HIN_RM, HN.HIN_KM, HN.HIN_BNR_CD1, "
            strSql &= " HN.HGEN_TNK_NUKI, "
            strSql &= " HN.HURI_TNK_NUKI, "
            strSql &= " HN.URI_TNK1_NUKI,"
            strSql &= " HN.URI_TNK2_NUKI,"
            strSql &= " HN.URI_TNK3_NUKI,"
            strSql &= " HN.URI_TNK4_NUKI,"
            strSql &= " HN.HGEN_TNK_NUKI_RENT, "
            strSql &= " HN.HURI_TNK_NUKI_RENT, "
            strSql &= " HN.URI_TNK1_NUKI_RENT, "
            strSql &= " HN.URI_TNK2_NUKI_RENT, "
            strSql &= " HN.URI_TNK3_NUKI_RENT, "
            strSql &= " HN.URI_TNK4_NUKI_RENT, "
            strSql &= " HN.HGEN_TNK_NUKI_HI, "
            strSql &= " HN.HURI_TNK_NUKI_HI, "
            strSql &= " HN.URI_TNK1_NUKI_HI, "
            strSql &= " HN.URI_TNK2_NUKI_HI, "
            strSql &= " HN.URI_TNK3_NUKI_HI, "
            strSql &= " HN.URI_TNK4_NUKI_HI, "
            strSql &= " HN.HGEN_TNK_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_TUKI, "
            strSql &= " HN.URI_TNK1_NUKI_TUKI, "
            strSql &= " HN.URI_TNK2_NUKI_TUKI, "
            strSql &= " HN.URI_TNK3_NUKI_TUKI, "
            strSql &= " HN.URI_TNK4_NUKI_TUKI, "
            strSql &= " HN.HURI_TNK_NUKI_KIHON, "
            strSql &= " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1 "
            strSql &= "FROM "
            strSql &= " M54_TOKSK_HIN_TNK AS M "
            strSql &= " INNER JOIN M52_HIN AS HN ON "
            strSql &= " HN.HIN_CD = M.HIN_CD AND "
            strSql &= " HN.KAISYA_CD = M.KAISYA_CD "
            strSql &= " LEFT JOIN M32_TOKSK AS TK ON "
            strSql &= " TK.TOKSK_CD = M.TOKSK_CD AND "
            strSql &= " TK.KAISYA_CD = M.KAISYA_CD "
            strSql &= " LEFT JOIN M51_HIN_BNR AS HNB ON "
            strSql &= " HNB.HIN_BNR_KBN = '1' AND "
            strSql &= " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
            strSql &= " HNB.KAISYA_CD = HN.KAISYA_CD "

            With Me.m_Joken
                strSql &= "WHERE "
                strSql &= " M.TOKSK_CD = '" & FncSqlStr(.TokskCd) & "' AND "
                If (.HinCd1 <> "") Then
                    strSql &= " M.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
                End If
                If (.HinCd2 <> "") Then
                    strSql &= " M.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
                End If
                strSql &= " M.KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            End With

            strSql &= ")"

            ' Wrapping the union in AHN lets ORDER BY use the unprefixed aliases; under Junjo 2,
            ' items without a customer row, dated 2999/12/31, sort after rows registered earlier.
            strSql &= ") AS AHN "

            strSql &= "ORDER BY TOKSK_CD ASC, "

            With Me.m_Joken
                Select Case (.Junjo)
                    Case 0
                        strSql &= "HIN_CD ASC "
                    Case 1
                        strSql &= "HIN_KM ASC "
                    Case 2
                        strSql &= "TRK_YMD_Tok ASC "
                    Case 3
                        '2016/10/13 $0235-->
                        strSql &= "HIN_BNR_CD1 ASC, HIN_CD ASC "
                        '<--
                End Select
            End With

        End If

        Return strSql

    End Function

    ''' <summary>
    ''' Reads one customer and item pair by resetting m_Joken to its defaults and setting both ends
    ''' of the item range to PI_HinCd, so the query keeps only that item code. The first row is
    ''' priced by SetToStruct with the current m_tok fields. m_Joken keeps these values afterwards,
    ''' replacing any search the caller set. Returns RTN_OK, 15 on Com01Err.Inv, or -255 with a
    ''' message.
    ''' </summary>
    Function GetOneTokskTnk(ByVal PI_TokskCd As String, ByVal PI_HinCd As String, _
                              ByRef PO_Data As gtypTokskTnk, _
                              ByRef PO_ErrMsg As String) As Integer
        Dim intRtn As Com01Def.Com01Err
        Dim strSql As String
        Dim myDs1 As DataSet = Nothing

        Const THIS_METHOD_NAME As String = "GetOneTokskTnk"

        GetOneTokskTnk = -255

        Try
            '初期処理
            PO_ErrMsg = ""

            ' SQL作成
            Me.m_Joken.Initialize()
            Me.m_Joken.TokskCd = PI_TokskCd
            Me.m_Joken.HinCd1 = PI_HinCd
            Me.m_Joken.HinCd2 = PI_HinCd
            ' PO_Data is cleared before the query, so the 15 and read-failure returns leave it at
            ' the Initialize defaults, CNTER -1 included.
            PO_Data.Initialize()

            strSql = ""
            strSql = Me.FncMakeSqlRead()


            '商品単価存在チェック
            myDs1 = New DataSet
            intRtn = m_Com01.ExecuteAdapter(strSql, myDs1, "")
            If (intRtn < 0) Then
                'Com.ExecuteAdapter時にエラー
                PO_ErrMsg = "得意先別商品単価マスタの読み込みに失敗しました。"
                Exit Try
            End If

            'データーがなかった場合
            If (intRtn = Com01Def.Com01Err.Inv) Then
                GetOneTokskTnk = 15

                myDs1.Dispose()
                myDs1 = Nothing

                Exit Try
            End If

            ' マスタデータをstypMSTDATAにセット
            Me.SetToStruct(myDs1.Tables(0).Rows(0), PO_Data)

            myDs1.Dispose()
            myDs1 = Nothing

            GetOneTokskTnk = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg
        Finally
            Try
                If (myDs1 Is Nothing) = False Then
                    myDs1.Dispose()
                End If
            Catch ex As Exception
            End Try

        End Try

    End Function

    ''' <summary>
    ''' Adds one M54_TOKSK_HIN_TNK row for company gstrKaiCd from the codes, the five URI_ prices
    ''' and INPMAN of PI_AddStruct; HIN_ prices and CNTER are not written. With PI_CanCommit True it
    ''' opens, commits and, on failure, rolls back its own transaction; with False it runs within
    ''' whatever transaction the caller holds and leaves commit and rollback to the caller. Returns
    ''' RTN_OK, -100 on a duplicate key, -115 on a lock error, else -255.
    ''' </summary>
    Function FncInsert(ByRef PI_AddStruct As gtypTokskTnk,
                        ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer

        Const THIS_METHOD_NAME As String = "FncInsert"

        Dim bolTrnStart As Boolean = False
        Dim intRtn As Com01Def.Com01Err

        Dim strSql As String

        FncInsert = -255

        Try
            '初期処理
            PO_ErrMsg = ""

            '明示的トランザクション開始
            If (PI_CanCommit = True) Then
                intRtn = m_Com01.BeginTrans()
                If (intRtn <> Com01Def.Com01Err.Ok) Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    ' Exit Function still runs the Finally block, but bolTrnStart is still False
                    ' there, so no rollback is tried for a transaction that never started.
                    Exit Function
                End If
                bolTrnStart = True
            End If

            ' SQL文編集
            strSql = ""
            strSql = "INSERT INTO M54_TOKSK_HIN_TNK ("
            strSql &= " KAISYA_CD, "
            strSql &= " TOKSK_CD, "
            strSql &= " HIN_CD, "
            strSql &= " URI_TNK_NUKI, "
            strSql &= " URI_TNK_NUKI_RENT, "
            strSql &= " URI_TNK_NUKI_HI, "
            strSql &= " URI_TNK_NUKI_TUKI, "
            strSql &= " URI_TNK_NUKI_KIHON, "
            strSql &= " TRK_YMD, "
            strSql &= " MNT_YMD, "
            strSql &= " INPMAN "
            strSql &= ") VALUES ("
            strSql &= "'" & FncSqlStr(gstrKaiCd) & "', "
            strSql &= "'" & FncSqlStr(PI_AddStruct.TOKSK_CD) & "', "
            strSql &= "'" & FncSqlStr(PI_AddStruct.HIN_CD) & "', "
            strSql &= PI_AddStruct.URI_TNK_NUKI & ", "
            strSql &= PI_AddStruct.URI_TNK_NUKI_RENT & ", "
            strSql &= PI_AddStruct.URI_TNK_NUKI_HI & ", "
            strSql &= PI_AddStruct.URI_TNK_NUKI_TUKI & ", "
            strSql &= PI_AddStruct.URI_TNK_NUKI_KIHON & ", "
            ' TRK_YMD and MNT_YMD come from separate calls to gcnnMain.GetSvrTime(False), embedded
            ' as quoted strings.
            strSql &= " '" & gcnnMain.GetSvrTime(False) & "',"
            strSql &= " '" & gcnnMain.GetSvrTime(False) & "',"
            strSql &= "'" & FncSqlStr(PI_AddStruct.INPMAN) & "' "
            strSql &= ") "

            ' No affected-row count is examined here; only the returned Com01Err decides the
            ' outcome in the Select below.
            intRtn = m_Com01.RunSql(strSql, 0)

            '商品単価登録
            Select Case (intRtn)
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"

                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_AddStruct.TOKSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                    FncInsert = -100            '更新日付チェック関数型
                    Exit Try
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_AddStruct.TOKSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                    FncInsert = -115                    'ロック失敗(他の端末メッセージ表示)
                    Exit Try
                Case Com01Def.Com01Err.Ok
                  '何もしない
                Case Else
                    PO_ErrMsg = "得意先商品単価マスタの追加に失敗しました。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_AddStruct.TOKSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                    Exit Try
            End Select
            'コミットが必要な場合
            If PI_CanCommit = True Then
                ' bolTrnStart is cleared right after Commit so the Finally block cannot roll back
                ' a committed transaction; if Commit throws, the flag stays True and the Finally
                ' block rolls back.
                m_Com01.Commit()
                bolTrnStart = False
            End If
            FncInsert = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg
        Finally
            ' Rolls back only when this call started the transaction and did not reach RTN_OK,
            ' which covers every Exit Try path and any exception.
            If (FncInsert <> Com01Def.RTN_OK _
                    And PI_CanCommit = True _
                    And bolTrnStart = True) Then
                m_Com01.RollBack()
                bolTrnStart = False
            End If
        End Try

    End Function


    ''' <summary>
    ''' Overwrites the five URI_ prices, MNT_YMD and INPMAN of one existing row and increments
    ''' CNTER, after FncLockMyRec has locked the row and confirmed its CNTER still equals
    ''' PI_UpdStruct.CNTER. A counter mismatch returns -100, a missing row -150, a lock error on the
    ''' UPDATE -115, and any other failure, including a row count other than one, -255. Transactions
    ''' are handled as in FncInsert.
    ''' </summary>
    Function FncUpdate(ByRef PI_UpdStruct As gtypTokskTnk, ByRef PI_CanCommit As Boolean, _
                       ByRef PO_ErrMsg As String) As Integer

            Const THIS_METHOD_NAME As String = "FncUpdate"

        Dim bolTrnStart As Boolean = False
            Dim intRtn As Com01Def.Com01Err
            Dim intUpdateRowCount As Integer
            Dim strSql As String
            Dim intLockGyou As Integer

        FncUpdate = -255

        Try
            '初期処理
            PO_ErrMsg = ""

            '明示的トランザクション開始
            If (PI_CanCommit = True) Then
                intRtn = m_Com01.BeginTrans()
                If (intRtn <> Com01Def.Com01Err.Ok) Then
                    'トランザクションの開始に失敗しました。
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Function
                End If
                bolTrnStart = True
            End If
            '排他ロック
            intLockGyou = Me.FncLockMyRec(PI_UpdStruct, PO_ErrMsg, PI_UpdStruct.CNTER)
            If (intLockGyou <> Com01Def.RTN_OK) Then
                FncUpdate = intLockGyou
                Exit Try
            End If

            ' SQL文あつかい 編集
            strSql = ""
            strSql = "UPDATE M54_TOKSK_HIN_TNK SET "
            strSql &= " URI_TNK_NUKI = " & PI_UpdStruct.URI_TNK_NUKI & ", "
            strSql &= " URI_TNK_NUKI_RENT = " & PI_UpdStruct.URI_TNK_NUKI_RENT & ", "
            strSql &= " URI_TNK_NUKI_HI = " & PI_UpdStruct.URI_TNK_NUKI_HI & ", "
            strSql &= " URI_TNK_NUKI_TUKI = " & PI_UpdStruct.URI_TNK_NUKI_TUKI & ", "
            strSql &= " URI_TNK_NUKI_KIHON = " & PI_UpdStruct.URI_TNK_NUKI_KIHON & ", "
            strSql &= " MNT_YMD = '" & gcnnMain.GetSvrTime(False) & "',"
            strSql &= " INPMAN = '" & FncSqlStr(PI_UpdStruct.INPMAN) & "', "
            ' Each update makes every struct read before it stale. Example: two users read CNTER
            ' 4; the first update sets 5, and the second gets -100 from FncLockMyRec because 5
            ' differs from 4.
            strSql &= " CNTER = (CNTER + 1) "

            'WHERE条件部
            strSql &= "WHERE "

            strSql &= " TOKSK_CD = '" & FncSqlStr(PI_UpdStruct.TOKSK_CD) & "' AND "
            strSql &= " HIN_CD = '" & FncSqlStr(PI_UpdStruct.HIN_CD) & "' AND "
            strSql &= " KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            'getUpdateRow
            intRtn = m_Com01.RunSql(strSql, intUpdateRowCount)

            Select Case (intRtn)
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_UpdStruct.TOKSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                    FncUpdate = -115
                    Exit Try
                Case Com01Def.Com01Err.Ok
                    ' Any count other than exactly one row returns -255, and with PI_CanCommit
                    ' True the Finally block rolls the change back.
                    If intUpdateRowCount <> 1 Then
                        PO_ErrMsg = "更新データがありませんでした。"
                        PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_UpdStruct.TOKSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                        Exit Try
                    End If
                Case Else
                    PO_ErrMsg = "得意先商品単価マスタの更新に失敗しました。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_UpdStruct.TOKSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                    Exit Try
            End Select

            'コミットが必要な場合
            If PI_CanCommit = True Then
                m_Com01.Commit()
                bolTrnStart = False
            End If

            FncUpdate = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg

        Finally
            If (FncUpdate <> Com01Def.RTN_OK _
                        And PI_CanCommit = True _
                        And bolTrnStart = True) Then

                m_Com01.RollBack()
                bolTrnStart = False

            End If
        End Try

    End Function

    ''' <summary>
    ''' Removes one row once FncLockMyRec confirms it exists and locks it; PI_OldCnter is -1, so
    ''' unlike FncUpdate the row is deleted whatever its CNTER. Returns RTN_OK, -150 when the row is
    ''' already gone, -115 on a lock error on the DELETE, else -255. Transactions are handled as in
    ''' FncInsert.
    ''' </summary>
    Function FncDelete(ByRef PI_DelStruct As gtypTokskTnk, _
                       ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer

        Const THIS_METHOD_NAME As String = "FncDelete"

        Dim bolTrnStart As Boolean = False
        Dim intRtn As Com01Def.Com01Err
        Dim strSql As String
        Dim intLockGyou As Integer

        FncDelete = -255

        Try
            '初期処理
            PO_ErrMsg = ""

            '明示的トランザクション開始
            If (PI_CanCommit = True) Then
                intRtn = m_Com01.BeginTrans()

                If (intRtn <> Com01Def.Com01Err.Ok) Then
                    'トランザクションの開始に失敗しました。
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    ' Exit Try here gives the same result as Exit Function in the other writers:
                    ' -255 and no rollback, because bolTrnStart is still False.
                    Exit Try
                End If

                bolTrnStart = True
            End If

            '排他ロック
            intLockGyou = Me.FncLockMyRec(PI_DelStruct, PO_ErrMsg, -1)
            If (intLockGyou <> Com01Def.RTN_OK) Then
                FncDelete = intLockGyou
                Exit Try
            End If

            'SQL文あつかい 編集
            strSql = ""
            strSql = "DELETE FROM M54_TOKSK_HIN_TNK "

            'WHERE条件部
            strSql &= "WHERE "

            strSql &= " TOKSK_CD = '" & FncSqlStr(PI_DelStruct.TOKSK_CD) & "' AND "
            strSql &= " HIN_CD = '" & FncSqlStr(PI_DelStruct.HIN_CD) & "' AND "
            strSql &= " KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            ' The deleted row count is not checked; the lock step has already found the row.
            intRtn = m_Com01.RunSql(strSql, 0)

            Select Case (intRtn)
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_DelStruct.TOKSK_CD & "]、商品コード[" & PI_DelStruct.HIN_CD & "])"

                    FncDelete = -115
                    Exit Try
                Case Com01Def.Com01Err.Ok
                  '何もしない
                Case Else

                    PO_ErrMsg = "得意先商品単価マスタの更新に失敗しました。"
                    PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_DelStruct.TOKSK_CD & "]、商品コード[" & PI_DelStruct.HIN_CD & "])"
                    Exit Try

            End Select

            'コミットが必要な場合
            If PI_CanCommit = True Then
                m_Com01.Commit()
                bolTrnStart = False
            End If

            FncDelete = Com01Def.RTN_OK

        Catch ex As Exception
            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg
        Finally
            If (FncDelete <> Com01Def.RTN_OK _
                        And PI_CanCommit = True _
                        And bolTrnStart = True) Then

                m_Com01.RollBack()
                bolTrnStart = False
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads CNTER of one row with SQL Server's UPDLOCK hint, so inside a transaction other
    ''' updaters of that row wait until it ends, then checks that the row exists and, when
    ''' PI_OldCnter is not -1, that its counter still equals PI_OldCnter. Returns RTN_OK, -100 on a
    ''' counter mismatch, -150 when the row is missing, and -255 with a message on a lock error,
    ''' another read failure or an exception.
    ''' </summary>
    Function FncLockMyRec(PI_Tnk As gtypTokskTnk, ByRef PO_ErrMsg As String, Optional PI_OldCnter As Integer = -1) As Integer

        Const THIS_METHOD_NAME As String = "FncLockMyRec"

        Dim intRtn As Com01Def.Com01Err
        Dim dsT55Data As DataSet = Nothing
        Dim strSql As String

        FncLockMyRec = -255

        Try
            '初期処理
            PO_ErrMsg = ""

            ' SQL文あつかい 編集
            strSql = ""
            strSql = "SELECT CNTER FROM M54_TOKSK_HIN_TNK WITH (UPDLOCK) "

            'WHERE条件部
            strSql &= "WHERE "

            strSql &= " TOKSK_CD = '" & FncSqlStr(PI_Tnk.TOKSK_CD) & "' AND "
            strSql &= " HIN_CD = '" & FncSqlStr(PI_Tnk.HIN_CD) & "' AND "
            strSql &= " KAISYA_CD = '" & FncSqlStr(gstrKaiCd) & "' "

            dsT55Data = New DataSet

            'テープルをロック
            intRtn = m_Com01.ExecuteAdapter(strSql, dsT55Data, "")

            ' LockErr is tested first and ends the method with the default -255 and a busy
            ' message; every other result goes to the Select.
            If (intRtn <> Com01Def.Com01Err.LockErr) Then

                Select Case (intRtn)
                    Case Com01Def.Com01Err.Ok
                        '同時実行制御
                        If (PI_OldCnter <> -1) AndAlso (CInt(dsT55Data.Tables(0).Rows(0)("CNTER")) <> PI_OldCnter) Then
                            PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。"
                            PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_Tnk.TOKSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "])"
                            FncLockMyRec = -100
                            Exit Function
                        End If
                    Case Com01Def.Com01Err.Inv
                        'データ無し
                        PO_ErrMsg = "他の端末または他の処理により削除されています。"
                        PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_Tnk.TOKSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "])"
                        FncLockMyRec = -150
                        Exit Try
                    Case Else
                        PO_ErrMsg = "ロックに失敗しました。"
                        PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_Tnk.TOKSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "])"
                        Exit Try
                End Select

            Else
                '別業務により排他中
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。"
                PO_ErrMsg &= "(得意先商品単価マスタ　得意先コード[" & PI_Tnk.TOKSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "])"
                Exit Function
            End If
                ' Disposed early on success, so the Finally block finds Nothing; on every other
                ' exit the Finally block disposes it.
                dsT55Data.Dispose()
                dsT55Data = Nothing

            FncLockMyRec = Com01Def.RTN_OK

        Catch ex As Exception

            Dim strMsg As String

            Dim objStakTrace As New System.Diagnostics.StackTrace()
            Dim objStakFrame As System.Diagnostics.StackFrame = objStakTrace.GetFrame(0)

            strMsg = ex.Message & vbCrLf & vbCrLf _
                & objStakFrame.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStakFrame.GetMethod.Name

            PO_ErrMsg = strMsg

        Finally
            Try
                If (dsT55Data Is Nothing) = False Then
                    dsT55Data.Dispose()
                End If
            Catch ex As Exception

            End Try
        End Try

    End Function

    'SQL文字列リテラル用に単一引用符を二重化
    Private Function FncSqlStr(ByVal PI_Value As String) As String
        ' Nothing is returned as is, and the & operator in the callers then inserts it as an empty
        ' string, giving ''; any other value keeps its length except one extra character per
        ' quote, so O'B becomes O''B.
        If PI_Value Is Nothing Then
            Return PI_Value
        End If
        Return PI_Value.Replace("'", "''")
    End Function

End Class
