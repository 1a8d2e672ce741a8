Imports MiteRio.CLS_M54_TokskTnk

Public Class CLS_M54_TokskTnkTest

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor resets the data before every
    ''' test. It deletes the price rows for the test customer before the item, customer and group
    ''' rows those codes name, and then inserts fresh ones.
    ''' </summary>
    Public Sub New()
        ' Start runs the startup step only once, so gstrKaiCd and gcnnMain are set before the
        ' inserts use them.
        Db.Start()
        Db.Exec("DELETE FROM M54_TOKSK_HIN_TNK WHERE TOKSK_CD LIKE 'T54%'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'H54%'")
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T54%'")
        Db.Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_CD = 'B54'")
        Db.Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@p0, '1', 'B54', '足場')", gstrKaiCd)
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM) VALUES (@p0, 'T54', '山田建設')", gstrKaiCd)
        ' Both items get identical price columns. Only H54-1 gets a row in the table below, so the
        ' tests can compare an item that has its own price row with one that has none.
        For Each hin In {"H54-1", "H54-2"}
            Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_RM, HIN_KM, HIN_BNR_CD1, HGEN_TNK_NUKI, HURI_TNK_NUKI, URI_TNK1_NUKI, " &
                    "HURI_TNK_NUKI_RENT, HGEN_TNK_NUKI_RENT, URI_TNK1_NUKI_RENT, URI_TNK1_NUKI_HI, URI_TNK1_NUKI_TUKI, HURI_TNK_NUKI_KIHON) " &
                    "VALUES (@p0, @p1, '単管', 'タンカン', 'B54', 700, 1200, 1001, 500, 650, 450, 55, 3000, 800)", gstrKaiCd, hin)
        Next
        ' The counter starts at 3. An update is expected to raise it to 4, and the lock test
        ' passes 3 along with the record.
        Db.Exec("INSERT INTO M54_TOKSK_HIN_TNK (KAISYA_CD, TOKSK_CD, HIN_CD, URI_TNK_NUKI, URI_TNK_NUKI_RENT, TRK_YMD, MNT_YMD, INPMAN, CNTER) " &
                "VALUES (@p0, 'T54', 'H54-1', 950, 400, '2026/12/01 09:00:00', '2026/12/01 09:00:00', 'U1', 3)", gstrKaiCd)
    End Sub

    ''' <summary>
    ''' Sales use price type HyojunUri at PI_Rate (85 by default) and rental uses UriTka1 at 90,
    ''' with Kirisute rounding. gKetaTANKA_SYOSU_DISP is a global, so each test resets it to 0 here.
    ''' A test that wants decimals sets it again after this call.
    ''' </summary>
    Private Function NewCls(Optional ByVal PI_Rate As Integer = 85) As CLS_M54_TokskTnk
        Dim cls As New CLS_M54_TokskTnk(gcnnMain)
        cls.m_Joken.Initialize()
        cls.m_Joken.TokskCd = "T54"
        cls.m_tokTKA_SYURUI = FKDef.genmTokskTkaSyurui.HyojunUri
        cls.m_tokTKA_KAKE_RATE = PI_Rate
        cls.m_tokTKA_SYURUI_RENT = FKDef.genmTokskTkaSyurui.UriTka1
        cls.m_tokTKA_KAKE_RATE_RENT = 90
        cls.m_tokKNG_HSU_FL = FKDef.genmKngHsuFl.Kirisute
        gKetaTANKA_SYOSU_DISP = 0
        Return cls
    End Function

    <Fact>
    Public Sub ListsCustomerPricesWithListPrices()
        Dim lst As New List(Of gtypTokskTnk)
        Dim strErr As String = ""
        Assert.Equal(0, NewCls().GetTokskTnk(lst, strErr))
        ' Without AllHin, only items with their own price row are listed, so H54-2 is absent.
        Dim rec = Assert.Single(lst)
        Assert.Equal("H54-1", rec.HIN_CD)
        Assert.Equal(950D, rec.URI_TNK_NUKI)
        Assert.Equal("山田建設", rec.TOKSK_RM)
        Assert.Equal("足場", rec.HIN_BNR_NM1)
        ' HyojunUri reads the 1200 column. Rental reads URI_TNK1_NUKI_RENT (450) under UriTka1.
        Assert.Equal(1020D, rec.HIN_TNK_NUKI)          ' 1200 * 85%
        Assert.Equal(405D, rec.HIN_TNK_NUKI_RENT)      ' 450 * 90%
        ' The basic charge is scaled by the rental rate (90), not the sales rate (85).
        Assert.Equal(720D, rec.HIN_TNK_NUKI_KIHON)     ' 800 * 90%
        Assert.Equal("2026/12/01 09:00:00", rec.TRK_YMD)
        Assert.Equal(3, rec.CNTER)

        Dim cls = NewCls()
        cls.m_Joken.TokskCd = "T54X"
        ' An unknown customer returns 15, not an exception. The list still holds the record from
        ' the first call and comes back empty, so each call clears it first.
        Assert.Equal(15, cls.GetTokskTnk(lst, strErr))
        Assert.Empty(lst)
    End Sub

    <Fact>
    Public Sub ListsAllItemsIntoDataSet()
        Dim cls = NewCls()
        ' With AllHin set and the code range H54 to H54-9, items without a price row are listed as
        ' well.
        cls.m_Joken.AllHin = True
        cls.m_Joken.HinCd1 = "H54"
        cls.m_Joken.HinCd2 = "H54-9"
        Dim ds As New DataSet
        Dim strErr As String = ""
        Assert.Equal(0, cls.GetTokskTnk(ds, "M54", strErr))
        Dim rows = ds.Tables("M54").Rows
        Assert.Equal(2, rows.Count)
        Assert.Equal("H54-1", rows(0)("HIN_CD"))
        Assert.Equal(3, CInt(rows(0)("CNTER_Tok")))
        Assert.Equal("H54-2", rows(1)("HIN_CD"))
        ' -1 in CNTER_Tok marks an item that has no price row. Rows come back in item-code order.
        Assert.Equal(-1, CInt(rows(1)("CNTER_Tok")))
    End Sub

    <Fact>
    Public Sub ReadsOnePrice()
        Dim rec As gtypTokskTnk = Nothing
        Dim strErr As String = ""
        Dim cls = NewCls()
        Assert.Equal(0, cls.GetOneTokskTnk("T54", "H54-1", rec, strErr))
        Assert.Equal(400D, rec.URI_TNK_NUKI_RENT)
        ' 15 is the same not-found result a list call gives for an unknown customer.
        Assert.Equal(15, cls.GetOneTokskTnk("T54", "H54-2", rec, strErr))
    End Sub

    <Fact>
    Public Sub InsertsAndRejectsDuplicateKey()
        Dim cls = NewCls()
        Dim rec As New gtypTokskTnk
        rec.Initialize()
        rec.TOKSK_CD = "T54"
        rec.HIN_CD = "H54-2"
        rec.URI_TNK_NUKI = 1111
        rec.INPMAN = "U2"
        Dim strErr As String = ""
        Assert.Equal(0, cls.FncInsert(rec, True, strErr))
        Dim got As gtypTokskTnk = Nothing
        Assert.Equal(0, cls.GetOneTokskTnk("T54", "H54-2", got, strErr))
        Assert.Equal(1111D, got.URI_TNK_NUKI)
        ' A fresh insert stores counter 0, whatever the record held.
        Assert.Equal(0, got.CNTER)
        ' Inserting the same customer and item again returns -100, and the message names the
        ' duplicate key.
        Assert.Equal(-100, cls.FncInsert(rec, True, strErr))
        Assert.Contains("同じ主キー", strErr)
    End Sub

    <Fact>
    Public Sub UpdatesWithChangeCounter()
        Dim cls = NewCls()
        Dim rec As gtypTokskTnk = Nothing
        Dim strErr As String = ""
        cls.GetOneTokskTnk("T54", "H54-1", rec, strErr)
        rec.URI_TNK_NUKI = 990
        ' A successful update raises the stored counter from 3 to 4. The stale copy in rec is then
        ' refused.
        Assert.Equal(0, cls.FncUpdate(rec, True, strErr))
        Dim got As gtypTokskTnk = Nothing
        cls.GetOneTokskTnk("T54", "H54-1", got, strErr)
        Assert.Equal(990D, got.URI_TNK_NUKI)
        Assert.Equal(4, got.CNTER)
        ' rec still holds counter 3: another terminal has changed the row since
        Assert.Equal(-100, cls.FncUpdate(rec, True, strErr))
        Assert.Contains("他の端末", strErr)
    End Sub

    <Fact>
    Public Sub DeletesAndReportsDeletedRow()
        Dim cls = NewCls()
        Dim rec As gtypTokskTnk = Nothing
        Dim strErr As String = ""
        cls.GetOneTokskTnk("T54", "H54-1", rec, strErr)
        Assert.Equal(0, cls.FncDelete(rec, True, strErr))
        ' After the delete, a read of the same key falls into the not-found result.
        Assert.Equal(15, cls.GetOneTokskTnk("T54", "H54-1", rec, strErr))
        ' Locking the deleted row gives -150, a result separate from the read's 15.
        Assert.Equal(-150, cls.FncLockMyRec(rec, strErr))
    End Sub

    <Fact>
    Public Sub LockedRowIsRefused()
        ' A second, separate connection holds the lock. The update through gcnnMain therefore
        ' meets a row locked by another session rather than by itself.
        Dim other As New Com01
        Dim strErr As String = ""
        Dim strIni = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiteRio.ini")
        Dim v = Function(k As String)
                    Dim s As String = ""
                    Com05.Com05_IniGet(strIni, "DB", k, s)
                    Return s
                End Function
        ' The connection string comes from the same INI section that Db.Exec uses.
        Assert.Equal(0, other.Connect(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}", v("Host"), v("Port"), v("Database"), v("User"), v("Password")), strErr))
        Dim holder As New CLS_M54_TokskTnk(other)
        Dim rec As gtypTokskTnk = Nothing
        NewCls().GetOneTokskTnk("T54", "H54-1", rec, strErr)
        ' The lock lives inside this transaction. The Finally rollback releases it even when an
        ' assert fails, so later tests are not blocked.
        other.BeginTrans()
        Assert.Equal(0, holder.FncLockMyRec(rec, strErr, 3))
        Try
            rec.URI_TNK_NUKI = 1
            Assert.Equal(-255, NewCls().FncUpdate(rec, True, strErr))
            Assert.Contains("処理中", strErr)
        Finally
            other.RollBack()
        End Try
    End Sub

    <Fact>
    Public Sub ComputesListPriceByTypeRateAndRounding()
        Dim lst As New List(Of gtypTokskTnk)
        Dim strErr As String = ""
        ' The lambda captures lst, reruns the list with the current settings of cls, and returns
        ' the first record.
        Dim price = Function(cls As CLS_M54_TokskTnk)
                        cls.GetTokskTnk(lst, strErr)
                        Return lst(0)
                    End Function
        ' 1001 * 33% = 330.33 (UriTka1), one decimal kept
        Dim c = NewCls(33)
        c.m_tokTKA_SYURUI = FKDef.genmTokskTkaSyurui.UriTka1
        gKetaTANKA_SYOSU_DISP = 1
        ' With one decimal kept, Kirisute drops the 0.03 of 330.33.
        Assert.Equal(330.3D, price(c).HIN_TNK_NUKI)
        c.m_tokKNG_HSU_FL = FKDef.genmKngHsuFl.Kiriage
        ' Kiriage raises any remainder: 330.33 becomes 330.4.
        Assert.Equal(330.4D, price(c).HIN_TNK_NUKI)
        c.m_tokTKA_KAKE_RATE = 45                     ' 450.45
        c.m_tokKNG_HSU_FL = FKDef.genmKngHsuFl.Sisyagonyu
        ' Sisyagonyu rounds half up at the kept digit: 450.45 becomes 450.5.
        Assert.Equal(450.5D, price(c).HIN_TNK_NUKI)
        ' price type UriGenTka: 700 for sales, 650 for rental
        c.m_tokTKA_SYURUI = FKDef.genmTokskTkaSyurui.UriGenTka
        c.m_tokTKA_SYURUI_RENT = FKDef.genmTokskTkaSyurui.UriGenTka
        ' With UseKakeRate off, prices pass through unscaled.
        c.m_Joken.UseKakeRate = False
        Dim rec = price(c)
        Assert.Equal(700D, rec.HIN_TNK_NUKI)
        Assert.Equal(650D, rec.HIN_TNK_NUKI_RENT)
        ' The basic charge stays 800 here, against 720 when the 90 rental rate applies.
        Assert.Equal(800D, rec.HIN_TNK_NUKI_KIHON)
    End Sub

End Class
