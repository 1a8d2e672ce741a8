Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Public Class FRM_FK26_SEIQTest
    Implements IDisposable

    ''' <summary>
    ''' Closing date used in both the seed rows and the lookups.
    ''' </summary>
    Private Const SIME As String = "20240531"
    ''' <summary>
    ''' Filled by tmr_Tick with the text of every message box it closes.
    ''' </summary>
    Private ReadOnly msgs As New List(Of String)
    Private WithEvents tmr As New System.Windows.Forms.Timer With {.Interval = 50}

    ''' <summary>
    ''' Clearing C14_ACTIVE_PG for the company lets the double-click test start with no registered
    ''' running programs.
    ''' </summary>
    Public Sub New()
        Db.Start("FK26")
        gKetaSUR_SYOSU_DISP = 2
        For Each t In {"D11_URI_HD", "D12_URI_BD", "D13_HENKYAK"}
            Db.Exec("DELETE FROM " & t & " WHERE KAISYA_CD = @p0 AND " & If(t = "D13_HENKYAK", "SYUKKA_DATA_NO", "DATA_NO") & " BETWEEN 500100 AND 500199", gstrKaiCd)
        Next
        For Each t In {"M32_TOKSK", "M33_GENBA", "D14_IDLE_KIKAN"}
            Db.Exec("DELETE FROM " & t & " WHERE KAISYA_CD = @p0 AND TOKSK_CD LIKE 'T005%'", gstrKaiCd)
        Next
        Db.Exec("DELETE FROM LU10_SEIQ WHERE KAISYA_CD = @p0 AND SEQSK_CD LIKE 'T005%'", gstrKaiCd)
        Db.Exec("DELETE FROM M62_HIN_SYU WHERE KAISYA_CD = @p0 AND HIN_SYU_CD LIKE '05%'", gstrKaiCd)
        Db.Exec("DELETE FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0", gstrKaiCd)
        Db.Exec("DELETE FROM M30_KENGEN WHERE KAISYA_CD = @p0 AND PG_ID = 'D11'", gstrKaiCd)
        ' T005S is the billing party for both itself and T005T, so lines from both customers
        ' appear on one bill.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM, TOKSK_NM1, TOKSK_NM2, SEQSK_CD, SEIQ_FL, SEIQ_SIM_YMD) VALUES " &
                "(@p0, 'T005S', '北建設', '北建設', '東京支店', 'T005S', 1, '20240599'), (@p0, 'T005T', '南工業', '南工業', '', 'T005S', 0, '')", gstrKaiCd)
        Db.Exec("INSERT INTO M33_GENBA (KAISYA_CD, TOKSK_CD, GENBA_CD, GENBA_NM1, GENBA_NM2) VALUES (@p0, 'T005S', '0051', '渋谷', 'ビル'), (@p0, 'T005T', '0052', '新宿', '')", gstrKaiCd)
        Db.Exec("INSERT INTO M62_HIN_SYU (KAISYA_CD, HIN_SYU_CD, HIN_SYU_BNR, HIN_SYU_RM) VALUES (@p0, '05R', 121, '月極'), (@p0, '05I', 101, '一括'), (@p0, '05H', 1, '販売')", gstrKaiCd)
        ' Of the two idle periods, only the one inside the billing month appears in the site
        ' heading (05/10～05/15).
        Db.Exec("INSERT INTO D14_IDLE_KIKAN (KAISYA_CD, TOKSK_CD, GENBA_CD, IDLE_KIKAN_FROM, IDLE_KIKAN_TO) VALUES (@p0, 'T005S', '0051', '20240510', '20240515'), (@p0, 'T005S', '0051', '20240301', '20240310')", gstrKaiCd)
        ' 伝票: 500101 リース (継続、基本料付き)、500102 販売、500103 整備 (検収)、500104 別の得意先の販売、500105 一括レンタル (出荷)、500106 一括レンタルの同月一括返却
        Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, KENSYU_DATA_NO, DEN_YMD, SIME_YMD, SEQSK_CD, TOKSK_CD, GENBA_CD, TAX_PROC_FL, KEIZOKU_FL, HENK_YMD) VALUES " &
                "(@p0, 500101, 500101, 0, '20240501', @p1, 'T005S', 'T005S', '0051', 4, 1, ''), (@p0, 500102, 500102, 0, '20240510', @p1, 'T005S', 'T005S', '0051', 4, 0, '')," &
                "(@p0, 500103, 500103, 9, '20240520', @p1, 'T005S', 'T005S', '0051', 4, 0, ''), (@p0, 500104, 500104, 0, '20240515', @p1, 'T005S', 'T005T', '0052', 4, 0, '')," &
                "(@p0, 500105, 500105, 0, '20240502', @p1, 'T005S', 'T005S', '0051', 0, 0, ''), (@p0, 500106, 500106, 0, '20240503', @p1, 'T005S', 'T005S', '0051', 0, 1, '20240520')", gstrKaiCd, SIME)
        ' Trace of the expected totals: the 渋谷ビル site is 2,000 + 60,000 + 10,000 base fee + 3,000
        ' + 8,000 = 83,000, with tax 6,000 + 1,000 + 300 + 800 = 8,100. The expected list has no
        ' row for 500106, and 500104 falls under 南工業.
        Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, GYO_SYU_FL, HIN_CD, HIN_NM1, KIKAKU, HIN_SYU_CD, KIKAN_FROM, KIKAN_TO, TUKISU, SUR, TANKA, KIN, ZEIOFF, IKKATUZEI, SYUKKA_DATA_NO) VALUES " &
                "(@p0, 500101, 1, 1, 0, 'P1', 'ハウス', '2間', '05R', '20240501', '20240531', 1, 2, 30000, 60000, 60000, 6000, 0), (@p0, 500101, 2, 1, 1, 'P1', '基本料', '', '05R', '', '', 0, 2, 5000, 10000, 10000, 1000, 0)," &
                "(@p0, 500102, 1, 1, 0, 'S1', 'ロープ', '10m', '05H', '', '', 0, 3, 1000, 3000, 3000, 300, 0), (@p0, 500103, 1, 1, 0, 'M1', '修理費', '', '05H', '', '', 0, 1, 8000, 8000, 8000, 800, 0)," &
                "(@p0, 500104, 1, 1, 0, 'S2', '安全帯', '', '05H', '', '', 0, 5, 2000, 10000, 10000, 1000, 0), (@p0, 500105, 1, 1, 0, 'I1', 'ポンプ', '', '05I', '', '', 0, 4, 500, 2000, 2000, 200, 500105)," &
                "(@p0, 500106, 1, 1, 0, 'I1', 'ポンプ', '', '05I', '', '', 0, 1, 500, 500, 500, 50, 500106)", gstrKaiCd)
        ' By the closing date only 3 of the 4 shipped units are returned. Moving the later return
        ' to within the month brings the total to 4.
        Db.Exec("INSERT INTO D13_HENKYAK (KAISYA_CD, SYUKKA_DATA_NO, HENK_YMD, HENK_SUR) VALUES (@p0, 500105, '20240520', 3), (@p0, 500105, '20240610', 1)", gstrKaiCd)
        ' The header labels are expected to match this summary: 102,300 − 9,300 = 93,000 for sales
        ' before tax.
        Db.Exec("INSERT INTO LU10_SEIQ (KAISYA_CD, SEQSK_CD, SIME_YMD, ZENZAN, NYU_KIN, KURIKOSI, URI_KIN, IKKATUZEI, KONZAN) VALUES (@p0, 'T005S', @p1, 50000, 50000, 0, 102300, 9300, 102300)", gstrKaiCd, SIME)
        MDL_LU11_Main.m_Joken.SimeYmd = SIME
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Dispose()
    End Sub

    ' メッセージボックスは本文を記録して閉じる
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' OpenForms is copied with ToList because closing a form changes the collection during
        ' iteration. The text is read from the message box's private msgbox_text field.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                msgs.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Private Function Open(Optional ByVal PI_SeqskCd As String = "T005S") As FRM_FK26_SEIQ
        Dim dr As DataRow = Nothing
        Dim strErr As String = ""
        ' GetSeqskRow returns 0 and fills dr on success. The timer starts before the form is
        ' built, so that any message box it raises is closed instead of blocking the test.
        Assert.Equal(0, MDL_LU11_Main.GetSeqskRow(PI_SeqskCd, SIME, dr, strErr))
        tmr.Start()
        Return New FRM_FK26_SEIQ(dr)
    End Function

    ' 一覧の行を "品名|売上金額|備考" で
    Private Shared Function Lines(ByVal PI_Frm As FRM_FK26_SEIQ) As List(Of String)
        Dim sht As SheetView = PI_Frm.spd1_Sheet1
        ' Columns 4, 15 and 18 hold the item name, the sales amount and the note.
        Return Enumerable.Range(0, sht.RowCount).Select(Function(r) sht.Cells(r, 4).Text & "|" & sht.Cells(r, 15).Text & "|" & sht.Cells(r, 18).Text).ToList()
    End Function

    <Fact>
    Public Sub ShowsHeaderAndLinesGroupedByCustomerAndSiteWithTotals()
        Using frm = Open()
            Assert.Equal("2024/05/31", frm.lblSimeYmd.Text)
            Assert.Equal("北建設", frm.lblTokskRm.Text)
            Assert.Equal("93,000", frm.lblKonkaiUri_Nuki.Text)
            Assert.Equal("9,300", frm.lblKonkaiZei.Text)
            Assert.Equal("102,300", frm.lblKonkaiZan.Text)
            Assert.Equal("発行済", frm.lblHakkoKbn.Text)
            Assert.Equal("(5月31日締切分)", frm.lblTokskSeiqSimYmd.Text)
            Dim lst = Lines(frm)
            Assert.Equal({"【渋谷ビル】遊休期間：05/10～05/15||", "【リース】||", "ポンプ|2,000|", "ハウス 2間|60,000|", "【リース合計】|62,000|", "||",
                          "【販売】||", "ロープ 10m|3,000|", "【販売合計】|3,000|", "||", "【整備】||", "修理費  |8,000|", "【整備合計】|8,000|", "||",
                          "【渋谷ビル 合計】|83,000|(消費税　8,100)", "||", "【北建設東京支店 合計】|83,000|(消費税　8,100)",
                          "【新宿】||", "【リース】||", "【リース合計】|0|", "||", "【販売】||", "安全帯 |10,000|", "【販売合計】|10,000|", "||", "【整備】||", "【整備合計】|0|", "||",
                          "【新宿 合計】|10,000|(消費税　1,000)", "【南工業 合計】|10,000|(消費税　1,000)"}, lst.ToArray())
            ' リースの数量と基本料、返却済の一括レンタル
            Dim sht As SheetView = frm.spd1_Sheet1
            ' Row 2 is the lump-rental pump, and row 3 is the lease house, whose 10,000 base fee
            ' shows in column 17 instead of on a separate line.
            Assert.Equal({"出荷", "1.00", "4.00", "1.00", "4.00"}, {5, 6, 7, 8, 9}.Select(Function(c) sht.Cells(2, c).Text).ToArray())
            Assert.Equal({"継続", "2.00", "0.00", "0.00", "2.00"}, {5, 6, 7, 8, 9}.Select(Function(c) sht.Cells(3, c).Text).ToArray())
            Assert.Equal("10,000", sht.Cells(3, 17).Text)
            Assert.Equal("5", sht.Cells(7, 0).Text)
            Assert.Equal("500102", sht.Cells(7, 1).Text)
        End Using
        Assert.Empty(msgs)
    End Sub

    <Fact>
    Public Sub LumpRentalIsReturnedOnlyWhenReturnsByClosingDateReachTheQuantity()
        Dim strErr As String = ""
        Assert.Equal(0, FK26_GetData_Meisai("T005S", SIME, strErr))
        Dim dr As DataRow = m_dsFK26_Seqsyo.Tables("SeqUriage").Select("DATA_NO = 500105")(0)
        Dim blnZumi As Boolean = True
        Assert.Equal(0, GetData_HenkyakuZumi(dr, blnZumi, strErr))
        Assert.False(blnZumi)       ' 締日までの返却 3 < 出荷 4
        Db.Exec("UPDATE D13_HENKYAK SET HENK_YMD = '20240530' WHERE KAISYA_CD = @p0 AND SYUKKA_DATA_NO = 500105 AND HENK_YMD = '20240610'", gstrKaiCd)
        Assert.Equal(0, GetData_HenkyakuZumi(dr, blnZumi, strErr))
        Assert.True(blnZumi)
        Using frm = Open()
            Assert.Equal("返却", frm.spd1_Sheet1.Cells(2, 5).Text)
        End Using
    End Sub

    <Fact>
    Public Sub WindowKeepsItsSizeAndPlace()
        ' Deleting the ini file stops an earlier run's saved bounds from affecting the test. The
        ' first form saves its bounds on closing, and the second is expected to restore them with
        ' Manual placement.
        IO.File.Delete(gstrMyPgIniFullPath)
        Using frm = Open()
            frm.Show()
            frm.WindowState = FormWindowState.Normal
            frm.SetBounds(120, 90, 800, 450)
            frm.Close()
        End Using
        Using frm = Open()
            Assert.Equal(FormStartPosition.Manual, frm.StartPosition)
            Assert.Equal(New Drawing.Rectangle(120, 90, 800, 450), frm.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub CustomerWithoutBillingDataSaysSo()
        Dim dr As DataRow = Nothing
        Dim strErr As String = ""
        Assert.Equal(15, MDL_LU11_Main.GetSeqskRow("T005X", SIME, dr, strErr))
        Assert.Equal("請求先 T005X の 2024/05/31 締の請求データがありません。", strErr)
    End Sub

    ' 起動 FK26 は Load の中でメッセージを出して閉じる: 起動処理の登録 (表示時) は閉じた画面に触れない
    <Fact>
    Public Sub StartThatClosesInLoadEndsWithoutError()
        ' The timer closes the message raised during Load. The test expects Show to leave the form
        ' disposed, with exactly one message recorded.
        tmr.Start()
        Using frm As New FK26
            FK01_EntryActivePg(frm)
            frm.Show()
            Assert.True(frm.IsDisposed)
        End Using
        Assert.Single(msgs)
    End Sub

    ' 売上行のダブルクリック: 権限なし・表示中・他の端末で起動中は起動しない
    <Fact>
    Public Sub DoubleClickOnSalesLineChecksPermissionAndRunningPrograms()
        Using frm = Open()
            frm.Show()
            ' Row 7, column 4 is the ロープ sales line of slip 500102.
            Dim rc As Drawing.Rectangle = frm.spd1.GetCellRectangle(0, 0, 7, 4)
            Dim dbl = Sub() Modal.CallMethod(frm.spd1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, rc.X + 2, rc.Y + 2, 0))
            Dim rows = Function()
                           Dim ds As New DataSet
                           gcnnMain.ExecuteAdapter("SELECT TANID || ':' || HWND AS R FROM C14_ACTIVE_PG WHERE KAISYA_CD = @p0 AND PG_ID = 'D11' ORDER BY TANID", ds, "", gstrKaiCd)
                           Return String.Join(" ", ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
                       End Function
            Db.Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KENGEN) VALUES (@p0, @p1, 'D11', 0)", gstrKaiCd, gstrInpMan)
            ' With KENGEN 0, nothing is registered and no message is expected.
            dbl()
            Assert.Equal("", rows())
            Db.Exec("UPDATE M30_KENGEN SET KENGEN = 1 WHERE KAISYA_CD = @p0 AND PG_ID = 'D11'", gstrKaiCd)
            Db.Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, PG_ID, TANID, HWND) VALUES (@p0, 'D11', @p1, 77)", gstrKaiCd, gstrTanmatu)
            ' With permission granted and an entry on this terminal, the first message in the
            ' expected list (売上入力画面は表示中です) is expected.
            dbl()
            Db.Exec("UPDATE C14_ACTIVE_PG SET TANID = 'T005OTHER' WHERE KAISYA_CD = @p0", gstrKaiCd)
            ' Once the entry belongs to another terminal, the other-terminal message is expected.
            ' The table still holding only T005OTHER:77 shows that nothing new was registered.
            dbl()
            Assert.Equal("T005OTHER:77", rows())
            Assert.Equal({"売上入力画面は表示中です。先に売上入力画面を閉じてください",
                          "他の端末で 『D11』 が起動されているため、" & vbCrLf & "この端末で 『売上入力』 を起動することはできません。"}, msgs.ToArray())
        End Using
    End Sub

End Class
