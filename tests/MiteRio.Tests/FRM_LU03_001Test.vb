Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' A new instance runs per fact. The timer started in the constructor closes every message box for
''' the whole test and records its text in msgs.
''' </summary>
Public Class FRM_LU03_001Test
    Implements IDisposable

    Private ReadOnly msgs As New List(Of String)
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on tmr_Tick receives its ticks.
    ''' </summary>
    Private WithEvents tmr As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Db.Start()
        ' Every delete is limited to the current company and the 190100–190199 range, or to the
        ' 'T019' codes.
        Db.Exec("DELETE FROM D01_MIT_HD WHERE KAISYA_CD = @p0 AND MDATA_NO BETWEEN 190100 AND 190199", gstrKaiCd)
        Db.Exec("DELETE FROM D02_MIT_BD WHERE KAISYA_CD = @p0 AND MDATA_NO BETWEEN 190100 AND 190199", gstrKaiCd)
        Db.Exec("DELETE FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND TOKSK_CD LIKE 'T019%'", gstrKaiCd)
        ' Clears the saved condition sets for LU03, so the second set saved in
        ' SavedConditionSetLoadsBackWithEveryFlag gets number 2.
        Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'LU03'", gstrKaiCd)
        Db.Exec("DELETE FROM C06_DENKU WHERE KAISYA_CD = @p0 AND DENKU_CD = '192'", gstrKaiCd)
        Db.Exec("INSERT INTO C06_DENKU (KAISYA_CD, DENKU_CD, DENKU_RM) VALUES (@p0, '192', '見積')", gstrKaiCd)
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM, HOSYO_SEIQ_FL) VALUES (@p0, 'T019A', '西建設', 0), (@p0, 'T019B', '中央工務店', 1)", gstrKaiCd)
        ' 190101 見積 T019A、190102 仮見積 T019B (入庫時)、190103 失注 T019A
        Db.Exec("INSERT INTO D01_MIT_HD (KAISYA_CD, MDATA_NO, MIT_NO, DEN_YMD, MIT_STATE, TOKSK_CD, GENBA_NM1) VALUES " &
                "(@p0, 190101, 'M1901', '20240901', 1, 'T019A', '駅前'), (@p0, 190102, 'M1902', '20240905', 10, 'T019B', '河川'), (@p0, 190103, 'M1903', '20240910', 0, 'T019A', '倉庫')", gstrKaiCd)
        Db.Exec("INSERT INTO D02_MIT_BD (KAISYA_CD, MDATA_NO, MMEI_SEQ, GYO_SYU_FL, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, KIN, ZEIOFF, GEN_ZEIOFF) VALUES " &
                "(@p0, 190101, 1, 0, 1, '192', 'P1', 'ハウス', 2, 30000, 60000, 60000, 40000), (@p0, 190101, 1, 1, 1, '192', 'P1', '基本料', 2, 5000, 10000, 10000, 0)," &
                "(@p0, 190101, 2, 0, 2, '192', 'S1', 'ロープ', 5, 1000, 5000, 5000, 3000), (@p0, 190102, 1, 0, 1, '192', 'S1', 'ロープ', 3, 1000, 3000, 3000, 1800)," &
                "(@p0, 190103, 1, 0, 1, '192', 'S2', 'コーン', 10, 500, 5000, 5000, 2000)", gstrKaiCd)
        gusrFK12_ColSelect = {}     ' 出力設定は前回の選択で開くので、初回 (全列、見積No 順) から
        ' The timer starts last, once the fixture is in place.
        tmr.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the timer is released here; each test disposes its forms through Using.
        tmr.Dispose()
    End Sub

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' The forms are copied into a list because closing one changes OpenForms while the loop
        ' runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                msgs.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    ' 9 月の見積で F キーの処理を実行する
    Private Shared Function Open() As FRM_LU03_001
        ' The September 2024 period covers all three quote dates: 09/01, 09/05 and 09/10.
        Dim frm As New FRM_LU03_001
        frm.Show()
        frm.txtDenYmdFr.Value = New Date(2024, 9, 1)
        frm.txtDenYmdTo.Value = New Date(2024, 9, 30)
        Return frm
    End Function

    ''' <summary>
    ''' Joins the text of the chosen columns with "|" for each sheet row, in row order.
    ''' </summary>
    Private Shared Function Lines(ByVal frm As FRM_LU03_001, ParamArray PI_Cols As Integer()) As String()
        Dim sht = frm.spdList_Sheet1
        Return Enumerable.Range(0, sht.RowCount).Select(Function(r) String.Join("|", PI_Cols.Select(Function(c) sht.Cells(r, c).Text))).ToArray()
    End Function

    <Fact>
    Public Sub ListsQuotationLinesByDateCustomerAndConditions()
        Using frm = Open()
            frm.btnF5.PerformClick()
            ' 得意先別見積明細表: 得意先略名, 現場名１, 見積No, 見積日, …, 品名 (列 6), 数量, 単価, 金額 (列 10)、失注は出さない
            Assert.Equal({"西建設|M1901|2024/09/01|ハウス|60,000", "西建設|M1901|2024/09/01|ロープ|5,000", "中央工務店|M1902|2024/09/05|ロープ|3,000"}, Lines(frm, 0, 2, 3, 6, 10))
            frm.txtTokskCdFr.Text = "T019B"
            ' Including lost quotes still yields only M1902, because customer T019B has no other
            ' quote.
            frm.chkSittyu.Checked = True
            frm.btnF5.PerformClick()
            Assert.Equal({"中央工務店|M1902"}, Lines(frm, 0, 2))
            ' 並び 現場: 現場は得意先ごと (同じ現場ｺｰﾄﾞの得意先が交ざらない)
            frm.txtTokskCdFr.Text = ""
            ' chkSittyu is still checked from the previous step, which is why the lost quote M1903
            ' appears in this result.
            frm.cboKey1.SelectedIndex = 2
            frm.cboKey2.SelectedIndex = 1       ' 見積日
            frm.btnF5.PerformClick()
            Assert.Equal({"西建設|M1901", "西建設|M1901", "西建設|M1903", "中央工務店|M1902"}, Lines(frm, 0, 2))
        End Using
        Assert.Empty(msgs)
    End Sub

    <Fact>
    Public Sub TotalsByTheirKeysWithSubtotals()
        Using frm = Open()
            ' Trace for T019A: quantity 2 + 5 = 7, amount 60,000 + 5,000 = 65,000, plus the 10,000
            ' row, totals 75,000. The lost quote M1903 is left out.
            frm.chkGokei.Checked = True
            frm.btnF5.PerformClick()
            ' 名称の無いキー (現場マスタの無い現場、見積No) はコードで、総合計の行は見出しで
            Assert.Equal({"T019A.|西建設|M1901|7|65,000|10,000|75,000|32,000", "T019A.|計||7|65,000|10,000|75,000|32,000", "計|||7|65,000|10,000|75,000|32,000",
                          "T019B.|中央工務店|M1902|3|3,000|0|3,000|1,200", "T019B.|計||3|3,000|0|3,000|1,200", "計|||3|3,000|0|3,000|1,200",
                          "＊" & gstrKaiRyk & "計＊|||10|68,000|10,000|78,000|33,200"},
                         Lines(frm, 0, 1, 2, 3, 4, 5, 6, 7))
            ' 見積合計表 (キー 見積No のみ)
            frm.cboJoken.Text = "見積合計表"
            ' F7 loads the condition set named in cboJoken. The period is entered after the load,
            ' so the search uses September whatever the loaded set holds.
            frm.btnF7.PerformClick()
            frm.txtDenYmdFr.Value = New Date(2024, 9, 1)
            frm.txtDenYmdTo.Value = New Date(2024, 9, 30)
            frm.btnF5.PerformClick()
            Assert.Equal({"M1901|75,000", "M1902|3,000", "＊" & gstrKaiRyk & "計＊|78,000"}, Lines(frm, 0, 6))
            ' 続けて明細の表示: 品名 (列 6) は合計表の右寄せを引き継がない
            frm.cboJoken.Text = "得意先別見積明細表"
            frm.btnF7.PerformClick()
            frm.txtDenYmdFr.Value = New Date(2024, 9, 1)
            frm.txtDenYmdTo.Value = New Date(2024, 9, 30)
            frm.btnF5.PerformClick()
            Assert.Equal("品名", frm.spdList_Sheet1.Columns(6).Label)
            Assert.Equal(FarPoint.Win.Spread.CellHorizontalAlignment.General, frm.spdList_Sheet1.Columns(6).HorizontalAlignment)
        End Using
    End Sub

    <Fact>
    Public Sub SavedConditionSetLoadsBackWithEveryFlag()
        Using frm = Open()
            frm.cboJoken.Text = "T019条件"
            frm.txtTokskCdFr.Text = "T019A"
            frm.chkNyukoji.Checked = False
            frm.chkSyukkoji.Checked = False
            frm.chkMukou.Checked = False
            frm.chkSittyu.Checked = True
            frm.chkGokei.Checked = True
            ' F6 saves under the name in cboJoken. Each save is expected to report its own
            ' message, which the timer collects.
            frm.btnF6.PerformClick()
            frm.cboJoken.Text = "T019条件2"
            frm.btnF6.PerformClick()
        End Using
        ' A fresh form shows that the flags come back from the saved set and not from the earlier
        ' form's state.
        Using frm As New FRM_LU03_001
            frm.Show()
            frm.cboJoken.Text = "T019条件"
            frm.btnF7.PerformClick()
            Assert.Equal({False, False, False, True, True}, {frm.chkNyukoji.Checked, frm.chkSyukkoji.Checked, frm.chkMukou.Checked, frm.chkSittyu.Checked, frm.chkGokei.Checked})
            Assert.Equal("T019A", frm.txtTokskCdFr.Text)
            Assert.Contains("T019条件2", frm.cboJoken.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        End Using
        ' GetJokenNo is expected to return 0 and to place the set number in no.
        Dim no As Integer, strErr As String = ""
        Assert.Equal(0, GetJokenNo("T019条件2", no, strErr))
        Assert.Equal(2, no)
        Assert.Equal({"条件「T019条件」を保存しました。", "条件「T019条件2」を保存しました。"}, msgs.ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheLinesTheModuleBuilds()
        Using frm = Open()
            frm.chkSittyu.Checked = True
            ' The callback receives the modal dialog opened by F10 and presses F5 in it through
            ' OnKeyDown.
            Using New Modal(Sub(f) Modal.CallMethod(f, "OnKeyDown", New KeyEventArgs(Keys.F5)))
                frm.btnF10.PerformClick()
            End Using
            ' Code page 932 is Shift_JIS; the export file is read with the same encoding.
            Dim lines = IO.File.ReadAllLines(frm.m_strExportFile, Text.Encoding.GetEncoding(932))
            Assert.Equal("MIT_NO,DEN_YMD,TOKSK_CD,TOKSK_RM,HIN_CD,HIN_NM1,SUR,TANKA,KIN", lines(0))
            ' Takes fields 0 (MIT_NO) and 5 (HIN_NM1). The lost quote M1903 is included because
            ' chkSittyu is checked.
            Assert.Equal({"""M1901"",""ハウス""", """M1901"",""ロープ""", """M1902"",""ロープ""", """M1903"",""コーン"""},
                         lines.Skip(1).Select(Function(l) l.Split(","c)(0) & "," & l.Split(","c)(5)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ExportTakesTheChosenColumnsAndSortKeys()
        ' The dialog callback walks through three F5 presses. The first, with no column chosen, is
        ' refused. The second sorts on MIT_NO, which is not exported, and is refused. The third
        ' sorts on customer code and then amount, and succeeds.
        Using frm = Open(), dlg As New Modal(Sub(f)
                                                 Dim d = CType(f, FRM_LU03_002)
                                                 For Each chk In d.chkCol : chk.Checked = False : Next
                                                 Modal.CallMethod(d, "OnKeyDown", New KeyEventArgs(Keys.F5))
                                                 d.chkCol(2).Checked = True       ' 得意先ｺｰﾄﾞ
                                                 d.chkCol(8).Checked = True       ' 金額
                                                 d.cboSortCol(0).SelectedIndex = 3
                                                 d.cboSortType(0).SelectedIndex = 1
                                                 d.cboSortCol(1).SelectedIndex = 1    ' 見積No (出力しない列)
                                                 Modal.CallMethod(d, "OnKeyDown", New KeyEventArgs(Keys.F5))
                                                 d.cboSortCol(1).SelectedIndex = 9
                                                 Modal.CallMethod(d, "OnKeyDown", New KeyEventArgs(Keys.F5))
                                             End Sub)
            ' The class timer is stopped so it does not take the dialog's messages, leaving dlg to
            ' collect them in order.
            tmr.Stop()      ' メッセージは出た順に dlg で受ける
            frm.chkSittyu.Checked = True
            frm.btnF10.PerformClick()
            ' 得意先ｺｰﾄﾞ 降順、金額 昇順 (同じ金額は見積の順)
            Assert.Equal({"TOKSK_CD,KIN", """T019B"",""3000""", """T019A"",""5000""", """T019A"",""5000""", """T019A"",""60000"""},
                         IO.File.ReadAllLines(frm.m_strExportFile, Text.Encoding.GetEncoding(932)))
            ' The two refusals come before the success message, matching the order of the three F5
            ' presses.
            Assert.Equal({"出力する列を選んでください。", "並びは出力する列から、重ならないように選んでください。", frm.m_strExportFile & " に出力しました。"}, dlg.Messages.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub NoLinesSaysSo()
        Using frm = Open()
            ' No customer has code T019Z, so the search finds nothing and reports so.
            frm.txtTokskCdFr.Text = "T019Z"
            frm.txtTokskCdTo.Text = "T019Z"
            frm.btnF5.PerformClick()
            Assert.Equal(0, frm.spdList_Sheet1.RowCount)
        End Using
        Assert.Equal({"該当するデータがありません。"}, msgs.ToArray())
    End Sub

End Class
