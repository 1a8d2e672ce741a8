''' <summary>
''' 売上・出荷が使う共通処理: 端数処理と消費税 (Com07)、締日・決算日 (FK01)、採番 (C10_SAIBAN)、税率 (FK14)。
''' </summary>
Public Class SalesCommonTest

    Public Sub New()
        Db.Start()
    End Sub

    <Fact>
    Public Sub RoundingFollowsKindAndSignRule()
        Assert.Equal(3D, COM07_RoundDecimal(2.5D, 0, Com07_RoundKbn.UpDown, True))
        Assert.Equal(2D, COM07_RoundDecimal(2.9D, 0, Com07_RoundKbn.Down, True))
        Assert.Equal(3D, COM07_RoundDecimal(2.1D, 0, Com07_RoundKbn.Up, True))
        Assert.Equal(1.3D, COM07_RoundDecimal(1.25D, 1, Com07_RoundKbn.UpDown, True))
        ' With True the absolute value is rounded, so -2.5 becomes -3; with False rounding is on
        ' the number line, so -2.5 becomes -2 and Down takes -2.1 to -3.
        Assert.Equal(-3D, COM07_RoundDecimal(-2.5D, 0, Com07_RoundKbn.UpDown, True))     '絶対値で
        Assert.Equal(-2D, COM07_RoundDecimal(-2.5D, 0, Com07_RoundKbn.UpDown, False))    '数直線上で
        Assert.Equal(-3D, COM07_RoundDecimal(-2.1D, 0, Com07_RoundKbn.Down, False))
        Dim zeioff, zei As Decimal
        ' Outer tax on 1005 at 10 percent is 100.5, cut down to 100; the tax-excluded amount stays
        ' 1005.
        COM07_CalcZeiOff(1005D, 10, Com07_Zeikbn.Soto, Com07_RoundKbn.Down, zeioff, zei)
        Assert.Equal({1005D, 100D}, {zeioff, zei})
    End Sub

    <Fact>
    Public Sub ClosingDateByClosingDayMonthEndSettlementAndPerSlip()
        Dim s As String = ""
        ' s is captured by the lambda, so each check returns the date just computed.
        Dim check = Function(ymd As String, type As FKDef.genmSimeType, dd As Integer, ket As String)
                        Assert.Equal(0, FK01_CalcSimeYmd(ymd, type, dd, ket, s))
                        Return s
                    End Function
        ' 10 May is before closing day 20, so it closes on 20 May; 25 May is past it, so the next
        ' case moves to 20 June, and slashes in the input are accepted.
        Assert.Equal("20240520", check("20240510", 0, 20, ""))
        Assert.Equal("20240620", check("2024/05/25", 0, 20, ""))
        ' Closing day 99 yields month end, here 29 Feb of the leap year 2024.
        Assert.Equal("20240229", check("20240210", 0, 99, ""))
        ' Settlement date 15 May falls before closing day 20, so it closes on the settlement date.
        Assert.Equal("20240515", check("20240510", 0, 20, "0515"))     '締日の前に決算日
        Assert.Equal("20240510", check("20240510", FKDef.genmSimeType.Tudo, 20, ""))
        Assert.Equal(-255, FK01_CalcSimeYmd("2024/13/01", 0, 20, "", s))
    End Sub

    <Fact>
    Public Sub SettlementDateAndPeriodsBeforeTheStart()
        Dim s As String = ""
        ' Globals read by the FK01 functions; only the start date is reset afterwards.
        gunyKESSAN_MD = "0331"
        gunyKAISI_YMD = "20230401"
        Try
            ' The next 31 Mar on or after 10 May 2024 is 31 Mar 2025; a date on 31 Mar is its own
            ' settlement day.
            Assert.Equal(0, FK01_CalcKessanYmd("20240510", s))
            Assert.Equal("20250331", s)
            Assert.Equal(0, FK01_CalcKessanYmd("20240331", s))
            Assert.Equal("20240331", s)
            ' A date before the start date 20230401 returns -100.
            Assert.Equal(-100, FK01_CalcKessanYmd("20230301", s))
            Assert.Equal(0, FK01_CalcMonSimYmd("20240210", s))
            Assert.Equal("20240229", s)
        Finally
            gunyKAISI_YMD = ""
        End Try
    End Sub

    <Fact>
    Public Sub NumberingPeeksTakesAndWrapsAtTheMaximum()
        Db.Exec("DELETE FROM C10_SAIBAN WHERE SAIBAN_KBN = 'T1'")
        ' Last data number 7 and slip number 98, with slip numbers running from 10 to 99.
        Db.Exec("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN, DATA_NO, DEN_NO, MIN_NO, MAX_NO) VALUES (@p0, 'T1', 7, 98, 10, 99)", gstrKaiCd)
        Dim hou As FKDef.genmSaibanHou, dataNo, denNo, minNo, maxNo As Integer, err As String = ""
        ' False only reads the next numbers, so the following True call gets the same 8 and 99 and
        ' stores them.
        Assert.Equal(0, FK01_GetSaiban(False, "T1", "", hou, dataNo, denNo, err, minNo, maxNo))
        Assert.Equal({8, 99}, {dataNo, denNo})
        Assert.Equal(0, FK01_GetSaiban(True, "T1", "", hou, dataNo, denNo, err, minNo, maxNo))
        Assert.Equal({8, 99}, {dataNo, denNo})
        Assert.Equal(0, FK01_GetSaiban(True, "T1", "", hou, dataNo, denNo, err, minNo, maxNo))
        ' Slip 99 plus one exceeds 99, so it wraps to the minimum 10 while the data number simply
        ' goes on to 9.
        Assert.Equal({9, 10}, {dataNo, denNo})                         '最大を超えたら最小へ
        Assert.Equal(0, FK01_GetSaiban_Oya(True, "T2", 0, dataNo, err, 0, 0))   '無い区分は 1 から
        Assert.Equal(1, dataNo)
        Db.Exec("DELETE FROM C10_SAIBAN WHERE SAIBAN_KBN IN ('T1', 'T2')")
    End Sub

    <Fact>
    Public Sub TaxRateIsTheLatestStartedOnTheDate()
        Db.Exec("DELETE FROM M01_KAZEI_HD WHERE KAZEI = 'T1'; DELETE FROM M01_KAZEI_BD WHERE ZEIRIT_KBN = 'T'")
        Db.Exec("INSERT INTO M01_KAZEI_HD (KAZEI, ZEIRIT_KBN) VALUES ('T1', 'T'); INSERT INTO M01_KAZEI_BD (ZEIRIT_KBN, TEKIYO_YMD, ZEIRIT) VALUES ('T', '20140401', 8), ('T', '20191001', 10)")
        Dim dt As DataTable = Nothing, err As String = ""
        Assert.Equal(0, FK14_ReadKazei(dt, err))
        ' The rate is the one with the latest start date on or before the given date; before any
        ' start, or for an unknown class, 0 comes back.
        Assert.Equal(8, FK14_GetZeirit(dt, "T1", "20190930"))
        Assert.Equal(10, FK14_GetZeirit(dt, "T1", "2019/10/01"))
        Assert.Equal(0, FK14_GetZeirit(dt, "T1", "20140331"))
        Assert.Equal(0, FK14_GetZeirit(dt, "XX", "20240101"))
        Db.Exec("DELETE FROM M01_KAZEI_HD WHERE KAZEI = 'T1'; DELETE FROM M01_KAZEI_BD WHERE ZEIRIT_KBN = 'T'")
    End Sub

End Class
