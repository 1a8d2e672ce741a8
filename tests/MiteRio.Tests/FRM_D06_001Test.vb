Imports System.Windows.Forms

''' <summary>
''' 受注入力 (D06) の出荷: 受注 16901 (得意先 016T1、レンタル一括 + 基本料と販売の 2 明細) を出荷・再出荷・取消する。
''' </summary>
Public Class FRM_D06_001Test
    Implements IDisposable

    ''' <summary>
    ''' Dispose runs first to clear rows left by an earlier run that stopped midway. xUnit calls
    ''' Dispose again after each test.
    ''' </summary>
    Public Sub New()
        Db.Start()
        Dispose()
        ' Tax code T6 at 10 percent gives the taxes checked below, for example 2400 × 10% = 240.
        Db.Exec("INSERT INTO M01_KAZEI_HD (KAZEI, ZEIRIT_KBN) VALUES ('T6', 'T6'); INSERT INTO M01_KAZEI_BD (ZEIRIT_KBN, TEKIYO_YMD, ZEIRIT) VALUES ('T6', '20191001', 10)")
        ' The rental item uses T6R and the sales item uses T6S. With rental booking off, only the
        ' T6S item reaches the slips.
        Db.Exec("INSERT INTO M62_HIN_SYU (KAISYA_CD, HIN_SYU_CD, HIN_SYU_BNR) VALUES (@p0, 'T6R', 101), (@p0, 'T6S', 0)", gstrKaiCd)
        ' Closing day 20 gives a slip dated the 10th a closing date on the 20th of that month.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, SEQSK_CD, SIME_TYPE, SIME_YMD1, TAX_PROC_FL, TAX_HSU_FL, KNG_HSU_FL, GENKAKE_FL, KAISYU_CD_TUDO) " &
                "VALUES (@p0, '016T1', '出荷商事', '016T1', 0, 20, 4, 0, 0, 1, 'T6')", gstrKaiCd)
        ' Order 16901 starts with counter 3. Order 16902 holds only a 490 tax line, so it has
        ' nothing to ship.
        Db.Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, START_YMD, HAIT_YMD, TOKSK_CD, TOKSK_NM1, TAX_PROC_FL, GENKAKE_FL, JIGYOU_CD, CNTER) VALUES " &
                "(@p0, 16901, 'J16901', '20240510', '20240512', '016T1', '出荷商事', 4, 1, '', 3), (@p0, 16902, 'J16902', '20240510', '20240510', '016T1', '出荷商事', 4, 1, '', 0)", gstrKaiCd)
        ' Detail 1 of 16901 has two rows: the item (2 × 1000) and its basic-charge row with
        ' GYO_SYU_FL 1 (2 × 500). Detail 2 is a sales line of 3 × 800 = 2400. Three rows get
        ' flagged when shipped, but there are only two shipments, one per JMEI_SEQ.
        Db.Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, GYO_SYU_FL, JYU_NO, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, HIN_SYU_CD, KAZEI_CD, SUR, TANKA, HENK_YMD) VALUES " &
                "(@p0, 16901, 1, 0, 'J16901', 1, '410', '016H1', '発電機', 'T6R', 'T6', 2, 1000, '20240531'), (@p0, 16901, 1, 1, 'J16901', 1, '410', '016H1', '基本料', 'T6R', 'T6', 2, 500, ''), " &
                "(@p0, 16901, 2, 0, 'J16901', 2, '410', '016H2', '燃料', 'T6S', 'T6', 3, 800, ''), (@p0, 16902, 1, 0, 'J16902', 1, '490', 'ZEI', '消費税', 'T6S', '', 1, 100, '')", gstrKaiCd)
        ' These globals are reset for each test because one test turns rental booking off.
        gunyKAISI_YMD = ""
        g_UriAraikaeFl_Rental = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletion goes from dependants to parents: slip bodies are found through their headers
        ' before the headers are removed. M23 rows come from the collection-schedule test.
        Db.Exec("DELETE FROM R13_KAISYU_YOTEI WHERE SEQSK_CD LIKE '016T%'; DELETE FROM D12_URI_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D11_URI_HD WHERE JDATA_NO IN (16901, 16902))")
        Db.Exec("DELETE FROM D11_URI_HD WHERE JDATA_NO IN (16901, 16902); DELETE FROM R31_SOUKO_HIN WHERE HIN_CD LIKE '016H%'; DELETE FROM D08_SYUKKA WHERE JDATA_NO IN (16901, 16902)")
        Db.Exec("DELETE FROM D07_JYU_BD WHERE JDATA_NO IN (16901, 16902); DELETE FROM D06_JYU_HD WHERE JDATA_NO IN (16901, 16902); DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE '016T%'")
        Db.Exec("DELETE FROM M62_HIN_SYU WHERE HIN_SYU_CD LIKE 'T6%'; DELETE FROM M01_KAZEI_HD WHERE KAZEI = 'T6'; DELETE FROM M01_KAZEI_BD WHERE ZEIRIT_KBN = 'T6'; DELETE FROM M23_KAISYU WHERE KAISYU_CD = 'T6'")
        ' Clears the launch-mode globals so a later form does not start in a mode left by another
        ' test.
        gstrKidoMode = "" : gstrKidoDataNo = ""
    End Sub

    ''' <summary>
    ''' Shows the form and pumps messages, then types the number and raises the protected OnKeyDown
    ''' through reflection with Enter. The header label assert confirms the order loaded.
    ''' </summary>
    Private Function Open(Optional ByVal PI_JDataNo As Integer = 16901) As FRM_D06_001
        Dim frm As New FRM_D06_001
        frm.Show()
        Application.DoEvents()
        Dim txt As Control = frm.Controls.Find("txtJDataNo", True)(0)
        txt.Text = CStr(PI_JDataNo)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(txt, {New KeyEventArgs(Keys.Enter)})
        Assert.Contains("受注No", frm.Controls.Find("lblHd", True)(0).Text)
        Return frm
    End Function

    Private Function Rows(ByVal PI_Sql As String) As DataRowCollection
        Dim ds As New DataSet
        gcnnMain.ExecuteAdapter(PI_Sql, ds, "T")
        Return ds.Tables(0).Rows
    End Function

    ' 値を空白でつないだ文字列 (比べやすく)
    Private Function J(ParamArray PI_Values As Object()) As String
        Return String.Join(" ", PI_Values)
    End Function

    ' F キーのボタンを押し、出たメッセージを返す (確認には「はい」)
    Private Function Press(ByVal PI_Btn As Button) As List(Of String)
        ' Modal answers every confirmation with Yes and collects the message texts in order until
        ' it is disposed.
        Using dlg As New Modal(PI_MsgResult:=DialogResult.Yes)
            PI_Btn.PerformClick()
            Return dlg.Messages
        End Using
    End Function

    <Fact>
    Public Sub ShipMakesShipmentsSlipsWithTaxAndClosingDateAndFlags()
        Using frm = Open()
            Assert.Equal({"出荷しました。"}, Press(frm.btnF5))
        End Using
        Dim syukka = Rows("SELECT SYUKKA_DATA_NO, HIN_CD, SYUKKA_SUR, DENKU_CD FROM D08_SYUKKA WHERE JDATA_NO = 16901 ORDER BY JMEI_SEQ")
        Assert.Equal(2, syukka.Count)
        ' Order code 410 becomes B10 on the shipment row. On the slip row it becomes 510.
        Assert.Equal("016H1 B10", J(syukka(0)!HIN_CD, syukka(0)!DENKU_CD))
        Dim hd = Rows("SELECT DATA_NO, DEN_YMD, SIME_YMD, SETL_YMD, SEQSK_CD FROM D11_URI_HD WHERE JDATA_NO = 16901 ORDER BY DATA_NO")
        Assert.Equal(2, hd.Count)                                              'レンタルと販売で 1 伝票ずつ
        Assert.Equal("20240510 20240520 20250331", J(hd(0)!DEN_YMD, hd(0)!SIME_YMD, hd(0)!SETL_YMD))
        Dim bd = Rows("SELECT B.DENKU_CD, B.KIN, B.ZEI, B.IKKATUZEI, B.KIHON_KIN, B.KIHON_ZEI, B.SYUKKA_DATA_NO, B.KIKAN_TO FROM D12_URI_BD AS B " &
                      "INNER JOIN D11_URI_HD AS H ON H.DATA_NO = B.DATA_NO AND H.KAISYA_CD = B.KAISYA_CD WHERE H.JDATA_NO = 16901 ORDER BY B.JMEI_SEQ")
        ' 2 × 1000 = 2000 with tax 200, also booked as IKKATUZEI. The basic-charge row folds into
        ' the same slip row as 2 × 500 = 1000 with tax 100.
        Assert.Equal("510 2000 200 200 1000 100", J(bd(0)!DENKU_CD, bd(0)!KIN, bd(0)!ZEI, bd(0)!IKKATUZEI, bd(0)!KIHON_KIN, bd(0)!KIHON_ZEI))
        ' The slip row links to its shipment and carries the order row's HENK_YMD as KIKAN_TO.
        Assert.Equal(J(syukka(0)!SYUKKA_DATA_NO, "20240531"), J(bd(0)!SYUKKA_DATA_NO, bd(0)!KIKAN_TO))
        Assert.Equal("2400 240", J(bd(1)!KIN, bd(1)!ZEI))
        Assert.Equal(3, Rows("SELECT * FROM D07_JYU_BD WHERE JDATA_NO = 16901 AND SYUKKA_FL = 1").Count)
        Assert.Equal(1, CInt(Rows("SELECT SYUKKA_ALL_FL FROM D06_JYU_HD WHERE JDATA_NO = 16901")(0)(0)))
        ' Stock of 016H1 starts with no row, so shipping 2 leaves -2.
        Assert.Equal(-2D, CDec(Rows("SELECT SUR FROM R31_SOUKO_HIN WHERE HIN_CD = '016H1'")(0)(0)))
    End Sub

    <Fact>
    Public Sub ReShipAfterAChangeWarnsAndRebuildsTheSlipsNamingEachBilledSlip()
        Using frm = Open()
            Press(frm.btnF5)
        End Using
        ' The price change makes the rebuilt slip differ. The billing closing date falls on the
        ' slips, which triggers the confirmation message before re-shipping.
        Db.Exec("UPDATE D07_JYU_BD SET TANKA = 900 WHERE JDATA_NO = 16901 AND JMEI_SEQ = 2; UPDATE M32_TOKSK SET SEIQ_SIM_YMD = '20240520' WHERE TOKSK_CD = '016T1'")
        Dim msgs As List(Of String)
        Using frm = Open()
            msgs = Press(frm.btnF6)
        End Using
        Assert.Equal(2, msgs.Count)
        Assert.StartsWith("2024/05/20の請求締切済みです。", msgs(0))                         '確認
        Assert.StartsWith("再出荷しました。", msgs(1))
        Dim hd = Rows("SELECT DEN_NO FROM D11_URI_HD WHERE JDATA_NO = 16901 ORDER BY DEN_NO")
        Assert.Equal(2, hd.Count)                                                               '前の伝票は消えて作り直し
        For Each dr As DataRow In hd
            ' Every rebuilt slip number appears in the completion message.
            Assert.Contains("（売上伝票No＝" & CStr(dr!DEN_NO).Trim & "　再度請求締切処理を行って下さい。）", msgs(1))
        Next
        Assert.Equal(2, Rows("SELECT * FROM D08_SYUKKA WHERE JDATA_NO = 16901").Count)
        ' 3 × 900 = 2700 after the price change.
        Assert.Equal(2700D, CDec(Rows("SELECT KIN FROM D12_URI_BD WHERE JDATA_NO = 16901 AND JMEI_SEQ = 2")(0)(0)))
    End Sub

    <Fact>
    Public Sub AnOrderWithNothingToShipChangesNothingAndSaysSo()
        Using frm = Open(16902)
            Assert.Equal({"出荷する明細がありません。"}, Press(frm.btnF5))
        End Using
        Assert.Equal(0, Rows("SELECT * FROM D08_SYUKKA WHERE JDATA_NO = 16902").Count)
        Assert.Equal(0, Rows("SELECT * FROM D11_URI_HD WHERE JDATA_NO = 16902").Count)
        ' Neither the row flag nor the header counter moved.
        Assert.Equal("0 0", J(Rows("SELECT SYUKKA_FL FROM D07_JYU_BD WHERE JDATA_NO = 16902")(0)(0), Rows("SELECT CNTER FROM D06_JYU_HD WHERE JDATA_NO = 16902")(0)(0)))
    End Sub

    <Fact>
    Public Sub ShipAgainIsRefusedAndPointsToReShip()
        Using frm = Open()
            Press(frm.btnF5)
            Assert.Equal({"この受注は出荷済みです。出荷し直すときは再出荷 (F6) してください。"}, Press(frm.btnF5))
        End Using
        Assert.Equal(2, Rows("SELECT * FROM D08_SYUKKA WHERE JDATA_NO = 16901").Count)
        Assert.Equal(2, Rows("SELECT * FROM D11_URI_HD WHERE JDATA_NO = 16901").Count)
        ' -5 is -2 for 016H1 plus -3 for 016H2 from the first ship only. The refused second ship
        ' did not subtract again.
        Assert.Equal(-5D, CDec(Rows("SELECT SUM(SUR) FROM R31_SOUKO_HIN WHERE HIN_CD LIKE '016H%'")(0)(0)))
    End Sub

    <Fact>
    Public Sub StartWithTheOrderNumberShowsTheOrder()
        Dim err As String = ""
        ' A start with arguments passes the order number last. The form loads that order on Show
        ' without any key press.
        Assert.Equal(0, StartUp.Init("D06", {gstrKaiCd, gstrInpMan, "T01", "TERM01", "0", "即時修正", "16901"}, err))
        Using frm As New FRM_D06_001
            frm.Show()
            Application.DoEvents()
            Assert.Contains("受注No J16901", frm.Controls.Find("lblHd", True)(0).Text)
            ' Two list lines for 16901: one per detail, with the basic-charge row not shown on its
            ' own.
            Assert.Equal(2, CType(frm.Controls.Find("lstMeisai", True)(0), ListView).Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SlipTaxPerSlipGetsOneTaxLineWithoutShipment()
        ' TAX_PROC_FL 1 moves tax to one 961 line per slip, with no shipment link (0).
        Db.Exec("UPDATE D06_JYU_HD SET TAX_PROC_FL = 1 WHERE JDATA_NO = 16901")
        Using frm = Open()
            Assert.Equal({"出荷しました。"}, Press(frm.btnF5))
        End Using
        Dim tax = Rows("SELECT B.IKKATUZEI, B.SYUKKA_DATA_NO, B.MEI_SEQ FROM D12_URI_BD AS B INNER JOIN D11_URI_HD AS H ON H.DATA_NO = B.DATA_NO " &
                       "WHERE H.JDATA_NO = 16901 AND B.DENKU_CD = '961' ORDER BY B.DATA_NO")
        Assert.Equal(2, tax.Count)                                             '伝票ごとに 1 行
        Assert.Equal("300 0 2", J(tax(0)!IKKATUZEI, tax(0)!SYUKKA_DATA_NO, tax(0)!MEI_SEQ))
    End Sub

    <Fact>
    Public Sub SalesAreBookedWhenRentalBookingIsOff()
        ' With rental booking off, only the sales item 016H2 is booked.
        g_UriAraikaeFl_Rental = False
        Using frm = Open()
            Assert.Equal({"出荷しました。"}, Press(frm.btnF5))
        End Using
        Dim hd = Rows("SELECT B.HIN_CD FROM D12_URI_BD AS B INNER JOIN D11_URI_HD AS H ON H.DATA_NO = B.DATA_NO WHERE H.JDATA_NO = 16901")
        Assert.Equal("016H2", Assert.Single(hd.Cast(Of DataRow)())!HIN_CD)
    End Sub

    <Fact>
    Public Sub PerSlipCustomerGetsACollectionScheduleInItsRange()
        Db.Exec("UPDATE M32_TOKSK SET SIME_TYPE = 2 WHERE TOKSK_CD = '016T1'; INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KIN_TO, KAISYU_SYU_FL_1) VALUES (@p0, 'T6', 1, 3000, 0), (@p0, 'T6', 2, 99999999, 1)", gstrKaiCd)
        Using frm = Open()
            Assert.Equal({"出荷しました。"}, Press(frm.btnF5))
        End Using
        Dim r13 = Rows("SELECT GYO_NO, KAISYU_KIN, KAISYU_YMD FROM R13_KAISYU_YOTEI WHERE SEQSK_CD = '016T1' ORDER BY KAISYU_KIN")
        ' The sales slip is 2400 + 240 = 2640, within the 3000 band.
        Assert.Equal("1 2640 20240510", J(r13(0)!GYO_NO, r13(0)!KAISYU_KIN, r13(0)!KAISYU_YMD))   '都度締: 締日は売上日
        ' The rental slip is 2000 + 200 + 1000 + 100 = 3300.
        Assert.Equal("2 3300", J(r13(1)!GYO_NO, r13(1)!KAISYU_KIN))                          '上限 3000 を超える伝票は次の行
    End Sub

    <Fact>
    Public Sub CancelIsRefusedAfterBillingIsConfirmed()
        Using frm = Open()
            Press(frm.btnF5)
        End Using
        ' A billing-confirmed date set after shipping makes cancel (F9) refuse.
        Db.Exec("UPDATE M32_TOKSK SET SEIQ_KAKUTEI_YMD = '20240520' WHERE TOKSK_CD = '016T1'")
        Using frm = Open()
            Assert.Equal({"2024/05/20の請求確定済みのため、出荷取消はできません。"}, Press(frm.btnF9))
            Assert.Equal({"再出荷しました。"}, Press(frm.btnF6))            '再出荷は確定を見ない
        End Using
    End Sub

End Class
