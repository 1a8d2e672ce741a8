Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread

''' <summary>
''' xUnit creates a new instance for each fact, so the constructor's delete-then-insert fixture runs
''' before every test and Dispose runs after it.
''' </summary>
Public Class FRM_LG04_001Test
    Implements IDisposable

    ''' <summary>
    ''' Captured once when the type is first used, so every Ymd call in a run counts from the same
    ''' day even if the run crosses midnight.
    ''' </summary>
    Private Shared ReadOnly m_Today As Date = Date.Today

    ''' <summary>
    ''' Turns a day offset from today into a yyyyMMdd string; the invariant culture keeps the digits
    ''' and calendar fixed whatever the thread culture is. For example, -5 gives the date five days
    ''' before today.
    ''' </summary>
    Private Shared Function Ymd(ByVal PI_Days As Integer) As String
        Return m_Today.AddDays(PI_Days).ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Sub New()
        Db.Start()
        ' Recreates the two offices Q1 and Q2 under the current company (@p0 is gstrKaiCd), so the
        ' office combo has a Q2 entry to select.
        Db.Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD IN ('Q1', 'Q2')")
        Db.Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@p0, 'Q1', '本社'), (@p0, 'Q2', '大阪')", gstrKaiCd)
        ' gstrPgID is set before FK01_ReadPgNm is called; Dispose repeats the same pair with
        ' "TEST" to put the program ID back.
        gstrPgID = "LG04"
        FK01_ReadPgNm("")
        ' Data numbers 1701 to 1799 belong to this test, so clearing the range lets a rerun insert
        ' the same keys without conflicts.
        For Each t In {"D06_JYU_HD", "D07_JYU_BD", "D08_SYUKKA"}
            Db.Exec("DELETE FROM " & t & " WHERE JDATA_NO BETWEEN 1701 AND 1799")
        Next
        ' Shipment 1701 is the key that the return row inserted further down reuses.
        Db.Exec("DELETE FROM D13_HENKYAK WHERE SYUKKA_DATA_NO = 1701")
        Db.Exec("DELETE FROM D01_MIT_HD WHERE MDATA_NO BETWEEN 1701 AND 1799")
        Db.Exec("DELETE FROM D02_MIT_BD WHERE MDATA_NO BETWEEN 1701 AND 1799")
        ' The '017' code prefix keeps these master rows apart from other tests' data.
        Db.Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE '017%'")
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE '017%'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE '017%'")
        Db.Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_CD = '017B'")
        Db.Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_RM) VALUES (@p0, '017S1', '東京リース'), (@p0, '017S2', '大阪機材')", gstrKaiCd)
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM) VALUES (@p0, '017T1', '山田建設')", gstrKaiCd)
        Db.Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@p0, '1', '017B', '重機')", gstrKaiCd)
        ' Only 017H1 carries product class 017B, so filtering by 017B leaves J1701 alone, as
        ' SearchNarrowsByProductClassAndSlipOffice expects.
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_BNR_CD1) VALUES (@p0, '017H1', '017B'), (@p0, '017H2', '')", gstrKaiCd)
        ' 受注 (データNo, 配達日, 事業所) と明細 (仕入先, 商品, 返却日, 出荷済)
        For Each r In {({1701, -3, "Q1"}), ({1702, 4, "Q1"}), ({1703, -5, "Q2"}), ({1704, -4, "Q1"}), ({1705, -3, "Q1"}), ({1706, 20, "Q1"}), ({1707, -20, "Q1"})}
            ' Each tuple is (data number, delivery-day offset, office). The order number is 'J'
            ' joined to the data number, so 1701 becomes J1701.
            Db.Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, HAIT_YMD, HAIT_TIME, TOKSK_CD, JIGYOU_CD) VALUES (@p0, @p1, 'J' || @p1, @p2, '09:00', '017T1', @p3)",
                    gstrKaiCd, r(0), Ymd(CInt(r(1))), r(2))
        Next
        ' Each tuple is (data number, supplier, product, return date, shipped flag). Over the
        ' period -5..10, J1701 runs from delivery -3 to return +2, which is days 2 to 7. J1702 has
        ' no return date and runs from +4 to the last day, days 9 to 15. The search test expects
        ' 1705 (no supplier), 1706 (delivery +20) and 1707 (delivery -20, return -10) not to
        ' appear.
        For Each r In {({1701, "017S1", "017H1", Ymd(2), 0}), ({1702, "017S1", "017H2", "", 0}), ({1703, "017S2", "017H2", Ymd(1), 1}),
                       ({1704, "017S2", "017H2", Ymd(-1), 1}), ({1705, "", "017H2", Ymd(2), 0}), ({1706, "017S1", "017H2", "", 0}), ({1707, "017S1", "017H2", Ymd(-10), 1})}
            Db.Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, GYO_SYU_FL, SIRSK_CD, HIN_CD, HIN_NM1, HENK_YMD, SYUKKA_FL) VALUES (@p0, @p1, 1, 0, @p2, @p3, 'N' || @p3, @p4, @p5)",
                    gstrKaiCd, r(0), r(1), r(2), r(3), r(4))
        Next
        Db.Exec("INSERT INTO D08_SYUKKA (KAISYA_CD, SYUKKA_DATA_NO, JDATA_NO, JMEI_SEQ) VALUES (@p0, 1701, 1704, 1)", gstrKaiCd)
        Db.Exec("INSERT INTO D13_HENKYAK (KAISYA_CD, SYUKKA_DATA_NO, HENK_YMD, HENK_SUR) VALUES (@p0, 1701, @p1, 1)", gstrKaiCd, Ymd(-1))
        ' 見積 (見積状態 1:見積、0:失注 は出ない)
        Db.Exec("INSERT INTO D01_MIT_HD (KAISYA_CD, MDATA_NO, MIT_NO, HAIT_YMD, HAIT_TIME, TOKSK_CD, JIGYOU_CD, MIT_STATE) VALUES (@p0, 1701, 'M1701', @p1, '10:00', '017T1', 'Q1', 1), (@p0, 1702, 'M1702', @p1, '10:00', '017T1', 'Q1', 0)",
                gstrKaiCd, Ymd(-2))
        ' Both quotes share supplier 017S2 and return +3. Only MDATA 1701, with state 1, is
        ' expected to show, as M1701 on days 3 to 8 (delivery -2 to +3).
        Db.Exec("INSERT INTO D02_MIT_BD (KAISYA_CD, MDATA_NO, MMEI_SEQ, GYO_SYU_FL, SIRSK_CD, HIN_CD, HIN_NM1, HENK_YMD) VALUES (@p0, 1701, 1, 0, '017S2', '017H2', 'N017H2', @p1), (@p0, 1702, 1, 0, '017S2', '017H2', 'N017H2', @p1)",
                gstrKaiCd, Ymd(3))
    End Sub

    ''' <summary>
    ''' Fixture rows are left in place; the next constructor's deletes remove them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gstrPgID = "TEST"
        FK01_ReadPgNm("")
    End Sub

    ''' <summary>
    ''' Reads a member by name, public or not. If the name is wrong, GetProperty returns Nothing and
    ''' the call fails with NullReferenceException.
    ''' </summary>
    Private Shared Function Fld(Of T)(ByVal o As Object, ByVal name As String) As T
        Return CType(o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)  'WithEvents
    End Function

    ' 処理を実行し、出た MessageBox の文言を集めて閉じる (Mono の MessageBoxForm)
    Private Shared Function Run(ByVal frm As Object, ByVal PI_Method As String, ParamArray PI_Args As Object()) As List(Of String)
        Dim lst As New List(Of String)
        ' A Windows Forms timer ticks only while messages are pumped, which includes the modal
        ' loop of a message box opened during the invoked method. Polling every 50 ms lets it
        ' close each box so Invoke can return.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' The open forms are copied first because closing a form changes
                                 ' Application.OpenForms during the loop.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If f.GetType().Name = "MessageBoxForm" Then
                                         lst.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            ' Exceptions thrown by the invoked method arrive wrapped in TargetInvocationException.
            ' The Finally disposes the timer so it does not go on closing boxes after this call.
            frm.GetType().GetMethod(PI_Method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(frm, PI_Args)
        Finally
            tmr.Dispose()
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Sets the period as day offsets from today, inclusive at both ends, and returns the messages
    ''' the search raised.
    ''' </summary>
    Private Shared Function Search(ByVal frm As Form, ByVal PI_Fr As Integer, ByVal PI_To As Integer) As List(Of String)
        Fld(Of Ctl_GcColorDate)(frm, "txtKikanFr").Text = Ymd(PI_Fr)
        Fld(Of Ctl_GcColorDate)(frm, "txtKikanTo").Text = Ymd(PI_To)
        ' Clicking through Run means a message box shown during the search is captured instead of
        ' blocking the test.
        Return Run(Fld(Of Button)(frm, "btnSearch"), "PerformClick")
    End Function

    Private Shared Function NewForm() As FRM_LG04_001
        ' The form type is looked up by the program ID "LG04" and created through reflection.
        Dim frm = CType(Activator.CreateInstance(StartUp.FindForm("LG04")), FRM_LG04_001)
        ' Show raises the form's Load handling before the test touches its controls.
        frm.Show()
        Return frm
    End Function

    ' 行ごとの (状況, 受注No) と、色の付いた日の列 (期間の何日目か)
    Private Shared Function Rows(ByVal frm As Form) As List(Of String)
        ' Each row becomes "status|order no|coloured days". Day numbers are sheet columns minus 6,
        ' so column 8 is day 2. Supplier header rows have no order number and no coloured days.
        Dim sht As SheetView = Fld(Of FpSpread)(frm, "spdMain").ActiveSheet
        Dim lst As New List(Of String)
        For r As Integer = 0 To sht.RowCount - 1
            Dim days = Enumerable.Range(6, sht.ColumnCount - 6).Where(Function(c) sht.Cells(r, c).BackColor <> Color.Empty).Select(Function(c) (c - 6).ToString)
            lst.Add(sht.Cells(r, 1).Text & "|" & sht.Cells(r, 4).Text & "|" & String.Join(",", days))
        Next
        Return lst
    End Function

    <Fact>
    Public Sub SearchLaysOutOrdersBySupplierDayByDayInTheirColours()
        Using frm = NewForm()
            ' The period -5..10 holds 16 days inclusive, giving 6 fixed columns plus 16 day
            ' columns; day 5 is today.
            Assert.Empty(Search(frm, -5, 10))      '期間 16 日: 0 日目 = 5 日前、5 日目 = 本日
            Dim sht As SheetView = Fld(Of FpSpread)(frm, "spdMain").ActiveSheet
            Assert.Equal(6 + 16, sht.ColumnCount)
            ' Header row 1 of the first day column shows the day of the month of the period's
            ' start.
            Assert.Equal(m_Today.AddDays(-5).ToString("dd"), sht.ColumnHeader.Cells(1, 6).Text)
            Dim all As String = String.Join(",", Enumerable.Range(0, 16))
            Assert.Equal({"017S1 東京リース||",
                          "受注残|J1701|2,3,4,5,6,7", "予約|J1702|" & String.Join(",", Enumerable.Range(9, 7)),
                          "017S2 大阪機材||",
                          "出荷済|J1703|" & String.Join(",", Enumerable.Range(0, 7)), "返却済|J1704|1,2,3,4", "見積|M1701|3,4,5,6,7,8"}, Rows(frm))
            ' Row 0 is the 017S1 supplier header. The remaining checks sample the status and
            ' day-cell colours of the order and quote rows.
            Assert.Equal(Color.Khaki, sht.Rows(0).BackColor)
            Assert.Equal(Color.Pink, sht.Cells(1, 8).BackColor)
            Assert.Equal(Color.SandyBrown, sht.Cells(2, 1).BackColor)
            Assert.Equal(Color.Gold, sht.Cells(4, 6).BackColor)
            Assert.Equal(Color.LightBlue, sht.Cells(5, 7).BackColor)
            Assert.Equal(Color.Aqua, sht.Cells(6, 1).BackColor)
            ' Column 6 + 3 is day 3, the quote's delivery day (-2 from today).
            Assert.Equal(Color.Aqua, sht.Cells(6, 6 + 3).BackColor)
            Assert.Equal("1701", sht.Cells(1, 0).Text)
            Assert.Equal("山田建設", sht.Cells(1, 5).Text)
            Assert.True(frm.btnF10.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SearchNarrowsByProductClassAndSlipOffice()
        Using frm = NewForm()
            Fld(Of Ctl_GcCdBox)(frm, "txtHinBnrCd1").Text = "017B"
            Search(frm, -5, 10)
            Assert.Equal({"017S1 東京リース||", "受注残|J1701|2,3,4,5,6,7"}, Rows(frm))

            Fld(Of Ctl_GcCdBox)(frm, "txtHinBnrCd1").Text = ""
            ' Clears the product-class filter first, so only the office filter narrows this second
            ' search to Q2's J1703.
            FK04.FK04_GetComboSelectIndex(Fld(Of Ctl_GcColorCombo)(frm, "cboDenJigyou"), "Q2", True, -1, 0)
            Search(frm, -5, 10)
            Assert.Equal({"017S2 大阪機材||", "出荷済|J1703|" & String.Join(",", Enumerable.Range(0, 7))}, Rows(frm))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyPeriodSaysSoAndShowsNoChart()
        Using frm = NewForm()
            Search(frm, -5, 10)
            ' A successful search runs first, so the checks show that an empty result turns the
            ' chart panel and F10 back off, not merely that they start off.
            Assert.Equal({"集計結果は０件でした。"}, Search(frm, -60, -50))
            Assert.False(Fld(Of Panel)(frm, "pnl2").Visible)
            Assert.False(frm.btnF10.Enabled)
        End Using
    End Sub

    ' F10 の出力 (ExcelOut): テンプレートに書いてファイルに保存する (開くのは Process.Start、ここには開くプログラムが無い)
    <Fact>
    Public Sub ExcelOutWritesFilledWorkbook()
        ' The fixed file is deleted first so a file left by an earlier run cannot satisfy the
        ' assertions.
        Dim strXlsx As String = IO.Path.Combine(IO.Path.GetTempPath(), "lg04test.xlsx")
        IO.File.Delete(strXlsx)
        Using frm = NewForm()
            Search(frm, -5, 10)
            ' A progress form is assigned before ExcelOut; the assertion after the call expects it
            ' to be cleared to Nothing.
            MDL_LG04_Main.m_frmSyori = New FRM_COM09_001(frm, True, {"データ出力中"})
            Run(frm, "ExcelOut", strXlsx)
            Assert.Null(MDL_LG04_Main.m_frmSyori)
        End Using
        Using wb As New XLWorkbook(strXlsx)
            Dim ws = wb.Worksheet(1)
            Assert.Equal("01", ws.Cell("B2").GetText)
            Assert.StartsWith("期間：" & Com06.Com06_DayFmt(Ymd(-5)) & "～" & Com06.Com06_DayFmt(Ymd(10)), ws.Cell("B3").GetText)
            ' The sheet is written 10 rows down and 1 column right of the grid. Header day 0 (grid
            ' column 6) lands in column 7, and grid cell (1, 8), the Pink cell, lands in Excel
            ' cell (11, 9).
            Assert.Equal(m_Today.AddDays(-5).ToString("dd"), ws.Cell(8, 7).GetText)
            Assert.Equal(m_Today.AddDays(10).ToString("dd"), ws.Cell(8, 7 + 15).GetText)
            Assert.Equal("017S1 東京リース", ws.Cell("B10").GetText)
            Assert.Equal("受注残", ws.Cell("B11").GetText)
            Assert.Equal("J1701", ws.Cell("E11").GetText)
            Assert.Equal("山田建設", ws.Cell("F11").GetText)
            Assert.Equal(Color.Pink.ToArgb, ws.Cell(11, 7 + 2).Style.Fill.BackgroundColor.Color.ToArgb)
            ' Grid rows 5 (J1704) and 6 (M1701) map to Excel rows 15 and 16.
            Assert.Equal("返却済", ws.Cell("B15").GetText)
            Assert.Equal("見積", ws.Cell("B16").GetText)
        End Using
    End Sub

End Class
