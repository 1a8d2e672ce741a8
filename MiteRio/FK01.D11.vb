Imports System.Globalization

''' <summary>
''' 採番 (C10_SAIBAN) と締日・決算日の算出。
''' </summary>
Partial Public Module FK01

    Public gstrKidoMode As String = ""          '起動引数のモード (即時修正)
    Public gstrKidoDataNo As String = ""        '起動引数のデータNo
    ''' <summary>
    ''' KessanYmd reads this as MMdd through Substring, so it must hold four digits.
    ''' </summary>
    Public gunyKESSAN_MD As String = "0331"     '運用設定 決算月日 (MMdd)
    Public gunyKAISI_YMD As String = ""         '運用設定 運用開始日 (yyyyMMdd)

    ' 締日チェック用引数 (得意先・仕入先の締区分、締日 (1～27、99:末日、0:都度)、決算月日、回収方法コード)
    Public Structure gtypSimeYmdChkArgs
        Public SIME_TYPE As FKDef.genmSimeType
        Public SIME_YMD As Integer
        Public KET_MD As String
        ''' <summary>
        ''' Initialize sets this to a one-element array holding "" rather than Nothing.
        ''' </summary>
        Public KAISYU_CD() As String
        Public Sub Initialize()
            SIME_TYPE = 0
            SIME_YMD = 0
            KET_MD = ""
            KAISYU_CD = New String() {""}
        End Sub
    End Structure

    '============================================================================================
    '[機能]      採番区分 PI_Kbn の次のデータNo・伝票Noを返す (PI_Update = True なら採番を確定する)
    '[戻り値]    0:正常  -255:エラー (PO_ErrMsg)
    '============================================================================================
    Public Function FK01_GetSaiban(ByVal PI_Update As Boolean, ByVal PI_Kbn As String, ByVal PI_DenYmd As String,
                                   ByRef PO_SaibanHou As FKDef.genmSaibanHou, ByRef PO_DataNo As Integer, ByRef PO_DenNo As Integer,
                                   ByRef PO_ErrMsg As String, ByRef PO_MinNo As Integer, ByRef PO_MaxNo As Integer) As Integer
        PO_ErrMsg = ""
        ' Wraps the slip number inside MIN_NO..MAX_NO. With MIN 1, MAX 999 and DEN_NO 999, the
        ' value 1000 is out of range, so the next number is 1.
        Dim strNext As String = "CASE WHEN DEN_NO + 1 BETWEEN MIN_NO AND MAX_NO THEN DEN_NO + 1 ELSE MIN_NO END"
        Dim strSql As String
        If PI_Update Then
            ' The same UPDATE returns the incremented values, so the number handed out is the one
            ' written to the row.
            strSql = "UPDATE C10_SAIBAN SET DATA_NO = DATA_NO + 1, DEN_NO = " & strNext & ", CNTER = CNTER + 1 " &
                     "WHERE KAISYA_CD = @p0 AND SAIBAN_KBN = @p1 RETURNING SAIBANHOU, DATA_NO, DEN_NO, MIN_NO, MAX_NO"
        Else
            ' Preview computes the same next values without writing. Another caller that commits
            ' first can make the final number differ.
            strSql = "SELECT SAIBANHOU, DATA_NO + 1 AS DATA_NO, " & strNext & " AS DEN_NO, MIN_NO, MAX_NO FROM C10_SAIBAN WHERE KAISYA_CD = @p0 AND SAIBAN_KBN = @p1"
        End If
        Dim ds As New DataSet
        ' Ensures a counter row exists for the company and kind. ON CONFLICT DO NOTHING leaves an
        ' existing row's counters untouched.
        If gcnnMain.RunSql("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN) VALUES (@p0, @p1) ON CONFLICT DO NOTHING", 0, gstrKaiCd, PI_Kbn) < 0 _
            OrElse gcnnMain.ExecuteAdapter(strSql, ds, "SAIBAN", gstrKaiCd, PI_Kbn) <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "採番に失敗しました。(採番区分＝" & PI_Kbn & ")"
            Return -255
        End If
        ' The insert above guarantees a row, so Rows(0) is present after a successful query.
        Dim dr As DataRow = ds.Tables(0).Rows(0)
        PO_SaibanHou = CType(CInt(dr("SAIBANHOU")), FKDef.genmSaibanHou)
        PO_DataNo = CInt(dr("DATA_NO"))
        PO_DenNo = CInt(dr("DEN_NO"))
        PO_MinNo = CInt(dr("MIN_NO"))
        PO_MaxNo = CInt(dr("MAX_NO"))
        Return 0
    End Function

    ' 親データNo (データNoだけ) の採番
    Public Function FK01_GetSaiban_Oya(ByVal PI_Update As Boolean, ByVal PI_Kbn As String, ByVal PI_DenYmd As Integer, ByRef PO_DataNo As Integer,
                                       ByRef PO_ErrMsg As String, ByVal PI_MinNo As Integer, ByVal PI_MaxNo As Integer) As Integer
        Dim hou As FKDef.genmSaibanHou, intDenNo, intMin, intMax As Integer
        ' The date is passed as text. The slip number, numbering method and range are received
        ' into locals and discarded; only the data number is returned.
        Return FK01_GetSaiban(PI_Update, PI_Kbn, CStr(PI_DenYmd), hou, PO_DataNo, intDenNo, PO_ErrMsg, intMin, intMax)
    End Function

    '============================================================================================
    '[機能]      伝票日付の締日 (yyyyMMdd) を求める。都度締は伝票日付、月締は締日 (99・月末超は末日)、
    '            その間に決算月日があれば決算日で締める
    '[戻り値]    0:正常  -255:日付が不正
    '============================================================================================
    Public Function FK01_CalcSimeYmd(ByVal PI_DenYmd As String, ByRef PI_SimeType As FKDef.genmSimeType, ByRef PI_SimeDd As Integer,
                                     ByRef PI_KetMd As String, ByRef PO_SimeYmd As String) As Integer
        PO_SimeYmd = ""
        Dim dtDen As Date
        ' Accepts "yyyyMMdd" or "yyyy/MM/dd"; anything else returns -255 with PO_SimeYmd left "".
        If Not ParseYmd(PI_DenYmd, dtDen) Then Return -255
        Dim dtSime As Date = dtDen
        ' For per-slip closing, or a closing day of 0, the closing date is the slip date itself.
        If PI_SimeType <> FKDef.genmSimeType.Tudo AndAlso PI_SimeDd <> 0 Then
            ' Slip 20240215 with day 20 gives 20240220. Slip 20240225 gives 20240220, which is
            ' earlier, so the next month's 20240320 is used. Day 99 in February 2024 becomes the
            ' 29th.
            dtSime = DayInMonth(dtDen.Year, dtDen.Month, PI_SimeDd)
            If dtSime < dtDen Then dtSime = DayInMonth(dtDen.AddMonths(1).Year, dtDen.AddMonths(1).Month, PI_SimeDd)
            ' Settlement dates in this year and next are checked. Slip 20240325 with day 20 closes
            ' on 20240420, but KetMd "0331" gives 20240331, which lies in between, so the closing
            ' date becomes 20240331.
            If PI_KetMd IsNot Nothing AndAlso PI_KetMd.Trim().Length = 4 Then
                For intYear As Integer = dtDen.Year To dtDen.Year + 1
                    Dim dtKet As Date = DayInMonth(intYear, CInt(PI_KetMd.Substring(0, 2)), CInt(PI_KetMd.Substring(2, 2)))
                    If dtKet >= dtDen AndAlso dtKet < dtSime Then dtSime = dtKet
                Next
            End If
        End If
        PO_SimeYmd = dtSime.ToString("yyyyMMdd")
        Return 0
    End Function

    '============================================================================================
    '[機能]      伝票日付の決算年月日 (運用設定の決算月日) を求める
    '[戻り値]    0:正常  -100:運用開始日の決算期より古い  -255:日付が不正
    '============================================================================================
    Public Function FK01_CalcKessanYmd(ByVal PI_DenYmd As String, ByRef PO_SetlYmd As String) As Integer
        PO_SetlYmd = ""
        Dim dtDen, dtKaisi As Date
        If Not ParseYmd(PI_DenYmd, dtDen) Then Return -255
        ' With KESSAN_MD "0331", slip 20240410 gives 20250331, while slip 20240331 gives 20240331.
        Dim dtSetl As Date = KessanYmd(dtDen)
        ' When KAISI_YMD is blank or invalid, the check is skipped. With start date 20240401
        ' (settlement 20250331), slip 20240301 settles on 20240331, which is earlier, so the
        ' result is -100.
        If ParseYmd(gunyKAISI_YMD, dtKaisi) AndAlso dtSetl < KessanYmd(dtKaisi) Then Return -100
        PO_SetlYmd = dtSetl.ToString("yyyyMMdd")
        Return 0
    End Function

    ' 伝票日付の月次締年月日 (月末)
    Public Function FK01_CalcMonSimYmd(ByVal PI_DenYmd As String, ByRef PO_MonSimYmd As String) As Integer
        PO_MonSimYmd = ""
        Dim dtDen As Date
        If Not ParseYmd(PI_DenYmd, dtDen) Then Return -255
        ' Day 99 is clamped to the month end, e.g. 20230215 gives 20230228.
        PO_MonSimYmd = DayInMonth(dtDen.Year, dtDen.Month, 99).ToString("yyyyMMdd")
        Return 0
    End Function

    Private Function KessanYmd(ByVal PI_Ymd As Date) As Date
        Dim dtSetl As Date = DayInMonth(PI_Ymd.Year, CInt(gunyKESSAN_MD.Substring(0, 2)), CInt(gunyKESSAN_MD.Substring(2, 2)))
        ' The day is clamped again for the next year, so "0229" gives the 28th in a common year
        ' and the 29th in a leap year.
        Return If(dtSetl < PI_Ymd, DayInMonth(PI_Ymd.Year + 1, dtSetl.Month, CInt(gunyKESSAN_MD.Substring(2, 2))), dtSetl)
    End Function

    ' 年月の PI_Dd 日 (月末を超えれば末日)
    Private Function DayInMonth(ByVal PI_Year As Integer, ByVal PI_Month As Integer, ByVal PI_Dd As Integer) As Date
        ' Math.Min clamps the day to the month length, e.g. day 31 in April gives the 30th. A
        ' month outside 1 to 12 throws.
        Return New Date(PI_Year, PI_Month, Math.Min(PI_Dd, Date.DaysInMonth(PI_Year, PI_Month)))
    End Function

    ' "yyyyMMdd" と "yyyy/MM/dd" を日付にする
    Private Function ParseYmd(ByVal PI_Ymd As String, ByRef PO_Date As Date) As Boolean
        ' A null input is treated as "" and fails. InvariantCulture makes "/" the literal
        ' separator whatever the machine culture is.
        Return Date.TryParseExact(If(PI_Ymd, "").Trim(), New String() {"yyyyMMdd", "yyyy/MM/dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, PO_Date)
    End Function

End Module
