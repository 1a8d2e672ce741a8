Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' Drives the purchase order and quote request issue form through reflection on its private fields.
''' Run collects every message box a button raises, and Flags reads back the header state the issue
''' writes.
''' </summary>
Public Class FRM_DL21_001Test

    Public Sub New()
        Db.Start()
        ' Headers and details in the 1001–1099 range, suppliers and staff with the 001 prefix, and
        ' saved DL21 options are cleared, so every test starts from the four headers below.
        Db.Exec("DELETE FROM D21_HTU_HD WHERE HDATA_NO BETWEEN 1001 AND 1099")
        Db.Exec("DELETE FROM D22_HTU_BD WHERE HDATA_NO BETWEEN 1001 AND 1099")
        Db.Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE '001%'")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD LIKE '001%'")
        Db.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'DL21'")
        Db.Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1) VALUES (@p0, '001S1', 'ミテ001東京'), (@p0, '001S2', 'ミテ001大阪')", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, '001A', '山田 太郎', '山田')", gstrKaiCd)
        ' 1001,1002: 未発行の注文書、1003: 発行済の注文書、1004: 未発行の見積依頼書
        For Each r In {({1001, 2, 0, 20240501, 1}), ({1002, 2, 0, 20240503, 2}), ({1003, 2, 1, 20240420, 1}), ({1004, 1, 0, 20240502, 1})}
            Db.Exec("INSERT INTO D21_HTU_HD (KAISYA_CD, HDATA_NO, HTU_NO, HTU_STATE, DENHA_FL, DEN_YMD, SIRSK_CD, SIRSK_NM1, TAN_CD, CHG_YMD) " &
                    "VALUES (@p0, @p1, @p1::text, @p2, @p3, @p4::text, '001S' || @p5, 'ミテ001仕入先' || @p5, '001A', '2024/05/01 10:00:00')",
                    gstrKaiCd, r(0), r(1), r(2), r(3), r(4))
        Next
        ' 1001: 商品 2 行、合計行 (伝区 091)、消費税行 (行No 999)。1004: 商品と値引 (伝区 012)
        For Each r In {({1001, 1, 11, "001H1"}), ({1001, 2, 11, "001H2"}), ({1001, 3, 91, ""}), ({1001, 999, 11, "TAX"}),
                       ({1002, 1, 11, "001H3"}), ({1003, 1, 11, "001H1"}), ({1004, 1, 11, "001H1"}), ({1004, 2, 12, ""})}
            Db.Exec("INSERT INTO D22_HTU_BD (KAISYA_CD, HDATA_NO, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, KIN) VALUES (@p0, @p1, @p2, @p3, @p4, 'N' || @p4, 1, @p2 * 150, @p2 * 150)",
                    gstrKaiCd, r(0), r(1), r(2), r(3))
        Next
    End Sub

    Private Shared Function Fld(Of T)(ByVal o As Object, ByVal name As String) As T
        ' Reads a private instance field by name. A wrong name makes GetField return Nothing and
        ' the call fails rather than yielding a default.
        Return CType(o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o), T)
    End Function

    ' F キーのボタンを押し、出た MessageBox の文言を集めて閉じる (Mono の MessageBoxForm)
    Private Shared Function Run(ByVal frm As Form, ByVal PI_Btn As Button) As List(Of String)
        Dim lst As New List(Of String)
        ' MessageBox.Show blocks inside PerformClick, but its message loop still runs this timer
        ' every 50 ms. Each box is read and closed, so the click can return.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' OpenForms is copied first because closing a form changes the
                                 ' collection during the loop.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If f.GetType().Name = "MessageBoxForm" Then
                                         lst.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            PI_Btn.PerformClick()
        Finally
            ' Disposing stops the timer so no ticks reach later tests.
            tmr.Dispose()
        End Try
        Return lst
    End Function

    Private Shared Function NewForm() As FRM_DL21_001
        ' The form is created through the lookup by program id DL21 rather than with New.
        Dim frm = CType(Activator.CreateInstance(StartUp.FindForm("DL21")), FRM_DL21_001)
        frm.Show()
        ' The supplier-name filter ミテ001 limits every search to the headers inserted here. Preview
        ' off makes F10 print only to files.
        Fld(Of Ctl_GcColorText)(frm, "txtSirskNm").Text = "ミテ001"
        Fld(Of Ctl_ColorCheck)(frm, "chkPreview").Checked = False
        Return frm
    End Function

    Private Shared Function Listed(ByVal frm As Form, Optional ByVal spd As String = "spdDenpyo", Optional ByVal col As Integer = 2) As String()
        ' Returns the text of one column for all rows of a sheet. The default column 2 is the
        ' order number in the header list.
        Dim sht As SheetView = Fld(Of FpSpread)(frm, spd).ActiveSheet
        Return Enumerable.Range(0, sht.RowCount).Select(Function(i) sht.Cells(i, col).Text).ToArray()
    End Function

    Private Shared Function Flags(ByVal PI_HDataNo As Integer) As String
        Dim ds As New DataSet
        gcnnMain.ExecuteAdapter("SELECT DENHA_FL, CHECK_FL FROM D21_HTU_HD WHERE HDATA_NO = @p0", ds, "T", PI_HDataNo)
        ' Returns DENHA_FL and CHECK_FL as "DENHA,CHECK", for example "1,0" after an order is
        ' issued.
        Return ds.Tables(0).Rows(0)(0) & "," & ds.Tables(0).Rows(0)(1)
    End Function

    <Fact>
    Public Sub SearchListsHeadersByTypeIssueStateAndConditions()
        Using frm = NewForm()
            ' No message box appears when rows are found.
            Assert.Empty(Run(frm, frm.btnF1))
            Assert.Equal({"1002", "1001"}, Listed(frm))             '注文書・未発行、発注日の新しい順
            Assert.Equal("山田", Listed(frm, col:=6)(0))

            ' Issued-only lists just 1003, the one header inserted with DENHA_FL 1.
            Fld(Of Ctl_ColorRadio)(frm, "radHakkoAlready").Checked = True
            Run(frm, frm.btnF1)
            Assert.Equal({"1003"}, Listed(frm))

            ' The request type lists 1004, the only header with HTU_STATE 1.
            Fld(Of Ctl_ColorRadio)(frm, "radIrai").Checked = True
            Fld(Of Ctl_ColorRadio)(frm, "radHakkoYet").Checked = True
            Run(frm, frm.btnF1)
            Assert.Equal({"1004"}, Listed(frm))

            Fld(Of Ctl_ColorRadio)(frm, "radChumon").Checked = True
            Fld(Of Ctl_ColorRadio)(frm, "radHakkoAll").Checked = True
            ' Both date bounds are inclusive. 1003 and 1001 sit exactly on the two ends, and 1002
            ' falls outside.
            Fld(Of Ctl_GcColorDate)(frm, "txtHtuYmdFr").Text = "20240420"
            Fld(Of Ctl_GcColorDate)(frm, "txtHtuYmdTo").Text = "20240501"
            Run(frm, frm.btnF1)
            Assert.Equal({"1001", "1003"}, Listed(frm))

            Fld(Of Ctl_GcColorText)(frm, "txtHinCd").Text = "001H2"   '明細の条件
            Run(frm, frm.btnF1)
            Assert.Equal({"1001"}, Listed(frm))

            Fld(Of Ctl_GcColorDate)(frm, "txtHtuYmdFr").Text = ""
            Fld(Of Ctl_GcColorDate)(frm, "txtHtuYmdTo").Text = ""
            Fld(Of Ctl_GcColorText)(frm, "txtHinCd").Text = ""
            ' 001S2 matches only 1002, the header built with suffix 2.
            Fld(Of Ctl_GcColorText)(frm, "txtSirskCd").Text = "001S2"
            Run(frm, frm.btnF1)
            Assert.Equal({"1002"}, Listed(frm))

            Fld(Of Ctl_GcColorText)(frm, "txtSirskCd").Text = "001S9"
            Assert.Equal({"該当するデータはありません"}, Run(frm, frm.btnF1))
            Assert.Empty(Listed(frm))
        End Using
    End Sub

    ' 印刷した頁 (伝票ごと) の セル → 値
    Private Shared Function Printed(ByVal PI_Doc As String, ParamArray PI_Cells As String()) As String()()
        Using wb As New ClosedXML.Excel.XLWorkbook(MDL_DL21_001.m_XlsxReport1.GetDocument(PI_Doc).FilePath)
            Return wb.Worksheets.Select(Function(ws) PI_Cells.Select(Function(c) ws.Cell(c).GetFormattedString().Trim).ToArray()).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub IssuePrintsChosenOrdersWithTheirLinesAndMarksThem()
        gKetaTANKA_SYOSU_DISP = 2
        ' The old PNG is removed so the existence check proves this issue wrote it.
        IO.File.Delete(IO.Path.Combine(gstrPrintOutDirNm, "注文書_2.png"))
        Using frm = NewForm()
            Run(frm, frm.btnF1)
            ' In the newest-first list, rows 0 and 1 hold 1002 and 1001.
            Fld(Of FpSpread)(frm, "spdDenpyo").ActiveSheet.Cells(0, 0).Value = True       '1002
            Fld(Of FpSpread)(frm, "spdDenpyo").ActiveSheet.Cells(1, 0).Value = True       '1001
            ' The 3 lines are the one line of 1002 plus the two item lines of 1001. The total row
            ' and tax row of 1001 are not counted.
            Assert.Equal({"2 件を発行しました（明細 3 行）"}, Run(frm, frm.btnF10))
            ' Issuing an order sets DENHA_FL only.
            Assert.Equal("1,0", Flags(1001))
            Assert.Equal("1,0", Flags(1002))
            Assert.Equal({"1", "1", "2"}, Listed(frm, "spdMeisai", 1))       '合計行と消費税行は読まない
            Assert.Equal({"001H3", "001H1", "001H2"}, Listed(frm, "spdMeisai", 2))
            Assert.Empty(Listed(frm))                                         '発行済は未発行の一覧から消える
            '伝票ごとの頁: 発注No、仕入先、明細 (品名の後に品番、単価、金額)
            Assert.Equal({({"1002", "ミテ001仕入先2", "N001H3 001H3", "150", "150", ""}), ({"1001", "ミテ001仕入先1", "N001H1 001H1", "150", "150", "N001H2 001H2"})},
                         Printed("注文書", "B11", "A4", "B20", "E20", "F20", "B21"))
            Assert.True(IO.File.Exists(IO.Path.Combine(gstrPrintOutDirNm, "注文書_2.png")))

            '単価・金額を印刷しない
            Fld(Of Ctl_ColorCheck)(frm, "chkChumonNotPrintTnkKin").Checked = True
            ' 1001 is now issued, so only the all-states list shows it again, at row 1 between
            ' 1002 and 1003.
            Fld(Of Ctl_ColorRadio)(frm, "radHakkoAll").Checked = True
            Run(frm, frm.btnF1)
            Fld(Of FpSpread)(frm, "spdDenpyo").ActiveSheet.Cells(1, 0).Value = True       '1001
            Run(frm, frm.btnF10)
            Assert.Equal({({"1001", "N001H1 001H1", "", "", "N001H2 001H2", "", ""})}, Printed("注文書", "B11", "B20", "E20", "F20", "B21", "E21", "F21"))
        End Using
    End Sub

    <Fact>
    Public Sub IssueRequestSetsCheckFlagAndDropsDiscountLinesOnlyWhenSet()
        Using frm = NewForm()
            Fld(Of Ctl_ColorRadio)(frm, "radIrai").Checked = True
            Fld(Of Ctl_ColorRadio)(frm, "radHakkoAll").Checked = True
            Run(frm, frm.btnF1)
            Dim sht As SheetView = Fld(Of FpSpread)(frm, "spdDenpyo").ActiveSheet
            Fld(Of Ctl_ColorCheck)(frm, "chkIraiNotPrintNebiki").Checked = True
            sht.Cells(0, 0).Value = True
            Run(frm, frm.btnF10)
            ' Issuing a request sets CHECK_FL, not DENHA_FL.
            Assert.Equal("0,1", Flags(1004))
            Assert.Equal({"1"}, Listed(frm, "spdMeisai", 1))

            Fld(Of Ctl_ColorCheck)(frm, "chkIraiNotPrintNebiki").Checked = False
            ' The same row is ticked again before the second issue.
            sht.Cells(0, 0).Value = True
            Run(frm, frm.btnF10)
            Assert.Equal({"1", "2"}, Listed(frm, "spdMeisai", 1))
        End Using
    End Sub

    <Fact>
    Public Sub SharedPrintSettingsAreKeptForTheNextStart()
        Using frm = NewForm()
            ' These are the defaults when no options are saved.
            Assert.False(Fld(Of Ctl_ColorCheck)(frm, "chkChumonNotPrintTnkKin").Checked)
            Assert.True(Fld(Of Ctl_ColorCheck)(frm, "chkInjiHinCd").Checked)
            Assert.True(Fld(Of Ctl_ColorCheck)(frm, "chkIraiNotPrintNebiki").Checked)
            Fld(Of Ctl_ColorCheck)(frm, "chkChumonNotPrintTnkKin").Checked = True
            Fld(Of Ctl_ColorCheck)(frm, "chkInjiHinCd").Checked = False
            Fld(Of Ctl_GcColorCombo)(frm, "cboSurDecZero").SelectedIndex = 1
            Fld(Of Ctl_GcColorText)(frm, "txtComment").Text = "至急"
            Run(frm, frm.btnF1)
            Fld(Of FpSpread)(frm, "spdDenpyo").ActiveSheet.Cells(0, 0).Value = True
            Run(frm, frm.btnF10)
        End Using
        ' A new form reads the values back. cboTankaDecZero was not touched and is expected at
        ' index 2.
        Using frm = NewForm()
            Assert.True(Fld(Of Ctl_ColorCheck)(frm, "chkChumonNotPrintTnkKin").Checked)
            Assert.False(Fld(Of Ctl_ColorCheck)(frm, "chkInjiHinCd").Checked)
            Assert.Equal(1, Fld(Of Ctl_GcColorCombo)(frm, "cboSurDecZero").SelectedIndex)
            Assert.Equal(2, Fld(Of Ctl_GcColorCombo)(frm, "cboTankaDecZero").SelectedIndex)
            Assert.Equal("至急", Fld(Of Ctl_GcColorText)(frm, "txtComment").Text)
        End Using
    End Sub

    <Fact>
    Public Sub IssueWithNothingChosenStopsWithMessage()
        Using frm = NewForm()
            Run(frm, frm.btnF1)
            ' With nothing ticked there is a message, no flag change and no detail lines.
            Assert.Equal({"発行する伝票を選択してください"}, Run(frm, frm.btnF10))
            Assert.Equal("0,0", Flags(1001))
            Assert.Empty(Listed(frm, "spdMeisai"))
        End Using
    End Sub

    ' 1 件でも削除されていれば全体を取り消す
    <Fact>
    Public Sub IssueRollsBackAllWhenAHeaderWasDeleted()
        ' The selection table is built by hand so UpdateFl_DENHA_FL can be called without the
        ' form. 1098 lies in the cleared range, so it has no header.
        MDL_DL21_001.m_dtPrintOn = New DataTable
        MDL_DL21_001.m_dtPrintOn.Columns.Add("HDATA_NO_CSV")
        MDL_DL21_001.m_dtPrintOn.Rows.Add("1001")
        MDL_DL21_001.m_dtPrintOn.Rows.Add("1098")
        Dim strErr As String = ""
        ' The expected result is -255 with the missing number in the message, while 1001, listed
        ' first, still reads "0,0".
        Assert.Equal(-255, MDL_DL21_001.UpdateFl_DENHA_FL(strErr))
        Assert.Equal("他の端末または他の処理により削除されています（受注データNo= 1098）", strErr)
        Assert.Equal("0,0", Flags(1001))
    End Sub

End Class
