Imports System.Globalization

''' <summary>
''' LG04 仕入機材確認表: 期間に掛かる、仕入先から調達した機材の受注明細 (D07_JYU_BD.SIRSK_CD あり) と
''' 見積明細 (D02_MIT_BD.SIRSK_CD あり、見積状態 1:見積) と期間の日の一覧。
''' 状況: 見積、返却済 (返却の記録あり)、出荷済、予約 (未出荷で配達日が本日より後)、受注残 (未出荷)。
''' 見積の DATA_NO は 0 (ダブルクリックで受注入力を開かない)、JYU_NO は見積No。
''' </summary>
Module MDL_LG04_001

    Public m_dtJyu As DataTable                         '受注明細 (GetData)
    ''' <summary>
    ''' Rebuilt on each GetData call with one entry per day from KikanFr to KikanTo inclusive.
    ''' </summary>
    Public m_kikanList As New List(Of typKikan)         '期間の日 (列)

    Public Structure typKikan
        Public dateYmd As Date
        Public Ymd As String        'yyyyMMdd
        Public Youbi As String      '日～土
        Public ColSpan As Integer   '年月の見出しの列数 (月の最初の列だけ、他は -1)
    End Structure

    ' m_Joken の期間・条件で m_dtJyu と m_kikanList を作る。0 = 正常 (0 件も)、-255 = エラー (PO_ErrMsg)
    Public Function GetData(ByRef PO_ErrMsg As String) As Integer
        Dim dtFr, dtTo As Date
        PO_ErrMsg = ""
        With MDL_LG04_Main.m_Joken
            ' Both ends must be exact yyyyMMdd strings. A start after the end is not rejected: the
            ' day list stays empty and the query still runs.
            If Not Date.TryParseExact(.KikanFr, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtFr) OrElse
               Not Date.TryParseExact(.KikanTo, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtTo) Then
                PO_ErrMsg = "期間を指定してください"
                Return -255
            End If

            m_kikanList.Clear()
            Dim d As Date = dtFr
            While d <= dtTo
                ' DayOfWeek counts from Sunday = 0, which indexes "日月火水木金土".
                Dim k As New typKikan With {.dateYmd = d, .Ymd = d.ToString("yyyyMMdd", CultureInfo.InvariantCulture), .Youbi = "日月火水木金土".Substring(d.DayOfWeek, 1), .ColSpan = -1}
                ' Only the first day and each 1st of a month carry a span, up to month end or
                ' dtTo, whichever comes first. Example: from the 28th of a 30-day month to the 3rd
                ' of the next, the 28th gets 3 and the 1st gets 3, six columns in all.
                If d = dtFr OrElse d.Day = 1 Then
                    ' Back to the 1st, forward a month, back a day: the last day of d's month.
                    Dim dtMonthEnd As Date = d.AddDays(1 - d.Day).AddMonths(1).AddDays(-1)
                    k.ColSpan = (If(dtTo < dtMonthEnd, dtTo, dtMonthEnd) - d).Days + 1
                End If
                m_kikanList.Add(k)
                d = d.AddDays(1)
            End While

            Dim ds As New DataSet
            Dim strSql As String =
                "SELECT B.SIRSK_CD, IsNull(SK.SIRSK_RM, '') AS SIRSK_RM, B.HIN_CD, B.HIN_NM1, H.HAIT_YMD, H.HAIT_TIME, B.HENK_YMD, " &
                " H.JDATA_NO AS DATA_NO, H.JYU_NO, IsNull(TK.TOKSK_RM, '') AS TOKSK_RM, " &
                " CASE WHEN B.SYUKKA_FL = 1 AND EXISTS (SELECT 1 FROM D08_SYUKKA AS SY INNER JOIN D13_HENKYAK AS HE ON HE.SYUKKA_DATA_NO = SY.SYUKKA_DATA_NO AND HE.KAISYA_CD = SY.KAISYA_CD " &
                "   WHERE SY.JDATA_NO = B.JDATA_NO AND SY.JMEI_SEQ = B.JMEI_SEQ AND SY.KAISYA_CD = B.KAISYA_CD) THEN '返却済' " &
                "  WHEN B.SYUKKA_FL = 1 THEN '出荷済' WHEN H.HAIT_YMD > @p3 THEN '予約' ELSE '受注残' END AS DATA_SYU " &
                "FROM D06_JYU_HD AS H " &
                " INNER JOIN D07_JYU_BD AS B ON B.JDATA_NO = H.JDATA_NO AND B.KAISYA_CD = H.KAISYA_CD AND B.GYO_SYU_FL = 0 "
            ' Shared by both halves of the UNION ALL, so the same joins and filters apply to
            ' orders and estimates. A row is kept when delivery is on or before KikanTo and it is
            ' unreturned or returned on or after KikanFr.
            Dim strJoinWhere As String =
                " LEFT JOIN M42_SIRSK AS SK ON SK.SIRSK_CD = B.SIRSK_CD AND SK.KAISYA_CD = B.KAISYA_CD " &
                " LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = H.KAISYA_CD " &
                " LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = B.KAISYA_CD " &
                "WHERE H.KAISYA_CD = @p0 AND B.SIRSK_CD <> '' AND H.HAIT_YMD <> '' AND H.HAIT_YMD <= @p2 AND (B.HENK_YMD = '' OR B.HENK_YMD >= @p1) " &
                " AND (@p4 = '' OR HN.HIN_BNR_CD1 = @p4) AND (@p5 = '' OR H.JIGYOU_CD = @p5)"
            '見積明細 (見積状態 1:見積)
            strSql &= strJoinWhere & " UNION ALL " &
                "SELECT B.SIRSK_CD, IsNull(SK.SIRSK_RM, ''), B.HIN_CD, B.HIN_NM1, H.HAIT_YMD, H.HAIT_TIME, B.HENK_YMD, 0, H.MIT_NO, IsNull(TK.TOKSK_RM, ''), '見積' " &
                "FROM D01_MIT_HD AS H " &
                " INNER JOIN D02_MIT_BD AS B ON B.MDATA_NO = H.MDATA_NO AND B.KAISYA_CD = H.KAISYA_CD AND B.GYO_SYU_FL = 0 " &
                strJoinWhere & " AND H.MIT_STATE = 1"
            ' @p3 is the server time with slashes removed, compared as a string with HAIT_YMD for
            ' 予約; a Nothing HinBnrCd1 or denJigyouCd becomes "", which turns that filter off. The
            ' estimate half's columns follow the first SELECT's order, which names them.
            If gcnnMain.ExecuteAdapter(strSql, ds, "Jyu", gstrKaiCd, .KikanFr, .KikanTo, gcnnMain.GetSvrTime(True).Replace("/", ""),
                                       If(.HinBnrCd1, ""), If(.denJigyouCd, "")) < 0 Then
                PO_ErrMsg = "受注データの読み込みに失敗しました"
                Return -255
            End If
            ' Replaced only on success; zero rows still return 0.
            m_dtJyu = ds.Tables("Jyu")
        End With
        Return 0
    End Function

End Module
