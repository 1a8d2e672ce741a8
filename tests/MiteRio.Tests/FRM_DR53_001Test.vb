Imports System.Windows.Forms
Imports System.Reflection
Imports FarPoint.Win.Spread

' 検収更新履歴照会 (DR53): 伝票 014101 は履歴 2 版 + 現在 (3 版)、014102 は同じ番号で削除済み、014103 は現在のみ
Public Class FRM_DR53_001Test
    Implements IDisposable

    ''' <summary>
    ''' Column list shared by the current header table and its log table, so one values tuple fills
    ''' either; log inserts add LOG_FL as the last column.
    ''' </summary>
    Private Const HD_COLS As String = "KAISYA_CD, KENSYU_DATA_NO, KENSYU_NO, TOKSK_CD, TOKSK_NM1, SIME_TYPE, GENBA_CD, SOUKO_CD, HENK_YMD, KENSYU_YMD, TAN_CD, " &
                                      "HANBAI_1_HIN_CD, HANBAI_1_SUR, MEMO, MNT_PG_ID, MNT_PC_NM, MNT_YMD, INPMAN"
    ''' <summary>
    ''' Holds no form until Open runs, which is why Dispose checks it for Nothing.
    ''' </summary>
    Private m_frm As FRM_COM01_001

    ''' <summary>
    ''' The constructor runs before each test. It calls Clean first so that rows left by a failed
    ''' earlier run cannot collide with the seeded keys. The seed gives data number 14101 two log
    ''' versions plus a current row, 14102 a log-only row that reuses slip number 014101, and 14103
    ''' a current row only.
    ''' </summary>
    Public Sub New()
        Db.Start()
        Clean()
        ' Quantities are shown with 0 decimals and unit prices with 2, so the loss dialog is
        ' expected to show 3,200.00.
        gKetaSUR_SYOSU_DISP = 0
        gKetaTANKA_SYOSU_DISP = 2
        Db.Exec("INSERT INTO M33_GENBA (KAISYA_CD, TOKSK_CD, GENBA_CD, GENBA_NM1) VALUES (@p0, 'T014', 'G014', '第一現場')", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_RM) VALUES (@p0, '0141', '山田')", gstrKaiCd)
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, SEIBI_BNR_CD) VALUES (@p0, 'H014', '足場板', 'S014')", gstrKaiCd)
        Db.Exec("INSERT INTO M72_SEIBI_BNR (KAISYA_CD, SEIBI_BNR_CD, SEIBI_BNR_NM) VALUES (@p0, 'S014', '足場整備')", gstrKaiCd)
        ' The tuple is left open so that callers can close it with ", n)" for a log row or ")" for
        ' a current row. In order, @p1 to @p7 are data number, slip number, customer name 1,
        ' inspection date, HANBAI_1_SUR, memo and MNT_YMD.
        Dim hd As String = "(@p0, @p1, @p2, 'T014', @p3, 0, 'G014', 'S014', '20240501', @p4, '0141', 'H014', @p5, @p6, 'DR51', 'PC-A', @p7, '0141'"
        ' The tests expect LOG_FL 1 to show as 新規 and LOG_FL 2 as 修正後.
        Db.Exec("INSERT INTO DR53_KENSYU_HD_LOG (" & HD_COLS & ", LOG_FL) VALUES " & hd & ", 1)", gstrKaiCd, 14101, "014101", "検収商事", "20240502", 2, "", New DateTime(2024, 5, 2, 10, 0, 0))
        Db.Exec("INSERT INTO DR53_KENSYU_HD_LOG (" & HD_COLS & ", LOG_FL) VALUES " & hd & ", 2)", gstrKaiCd, 14101, "014101", "検収商事", "20240503", 3, "傷あり", New DateTime(2024, 5, 3, 11, 0, 0))
        ' The current row differs from the newest log row in memo, date, quantity and MNT_YMD, so
        ' it counts as a third version.
        Db.Exec("INSERT INTO D53_KENSYU_HD (" & HD_COLS & ") VALUES " & hd & ")", gstrKaiCd, 14101, "014101", "検収商事", "20240504", 4, "傷あり 再検収", New DateTime(2024, 5, 4, 12, 0, 0))
        ' This row is log-only, with LOG_FL 3, under the same slip number 014101. That gives the
        ' picker two candidates, and the tests expect it to show as 削除前.
        Db.Exec("INSERT INTO DR53_KENSYU_HD_LOG (" & HD_COLS & ", LOG_FL) VALUES " & hd & ", 3)", gstrKaiCd, 14102, "014101", "旧検収商事", "20240401", 1, "", New DateTime(2024, 4, 2, 9, 0, 0))
        Db.Exec("INSERT INTO D53_KENSYU_HD (" & HD_COLS & ") VALUES " & hd & ")", gstrKaiCd, 14103, "014103", "検収商事", "20240601", 1, "", New DateTime(2024, 6, 1, 9, 0, 0))
        Db.Exec("INSERT INTO DR54_KENSYU_BD_LOG (KAISYA_CD, KENSYU_DATA_NO, KENSYU_MEI_SEQ, HIN_CD, KIKAKU, SUR, BIKOU, MNT_YMD) VALUES " &
                "(@p0, 14101, 1, 'H014', 'K-01', 10, '初回', '2024-05-02 10:00:00'), (@p0, 14101, 1, 'H014', 'K-01', 10, '修正', '2024-05-03 11:00:00'), " &
                "(@p0, 14101, 2, 'H014', 'K-02', 5, '', '2024-05-03 11:00:00')", gstrKaiCd)
        Db.Exec("INSERT INTO D54_KENSYU_BD (KAISYA_CD, KENSYU_DATA_NO, KENSYU_MEI_SEQ, HIN_CD, KIKAKU, SUR, BIKOU, MESSON_SUR, MESSON_HIN_NM, MESSON_TANKA, " &
                "MESSON_BIKOU, SYANAI_SEIBI_1_SUR, SYANAI_SEIBI_1_BIKOU) VALUES (@p0, 14101, 1, 'H014', 'K-01', 10, '修正', 1, '足場板 滅失', 3200, '紛失', 2, '洗浄'), " &
                "(@p0, 14101, 2, 'H014', 'K-02', 5, '', 0, '', 0, '', 0, '')", gstrKaiCd)
        Db.Exec("INSERT INTO D54_KENSYU_BD_SEIBI (KAISYA_CD, KENSYU_DATA_NO, KENSYU_MEI_SEQ, KENSYU_LINE_NO, HIN_CD, HIN_NM, SUR, TANKA) VALUES " &
                "(@p0, 14101, 1, 1, 'H014', '溶接補修', 2, 800), (@p0, 14101, 1, 2, 'H014', '塗装', 1, 500)", gstrKaiCd)
    End Sub

    ''' <summary>
    ''' Deletes by data-number range and by the test master codes, so that rows seeded here, or left
    ''' by a failed run, are removed.
    ''' </summary>
    Private Sub Clean()
        For Each tbl In {"D53_KENSYU_HD", "DR53_KENSYU_HD_LOG", "D54_KENSYU_BD", "DR54_KENSYU_BD_LOG", "D54_KENSYU_BD_SEIBI", "DR54_KENSYU_BD_SEIBI_LOG"}
            Db.Exec("DELETE FROM " & tbl & " WHERE KENSYU_DATA_NO BETWEEN 14101 AND 14199")
        Next
        Db.Exec("DELETE FROM M33_GENBA WHERE TOKSK_CD = 'T014'")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD = '0141'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD = 'H014'")
        Db.Exec("DELETE FROM M72_SEIBI_BNR WHERE SEIBI_BNR_CD = 'S014'")
    End Sub

    ''' <summary>
    ''' Teardown order: the form is disposed first, then FK03Ken.EndSansyo runs whether or not a
    ''' search dialog was opened, then the seeded rows are removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_frm IsNot Nothing Then m_frm.Dispose()
        FK03Ken.EndSansyo()
        Clean()
    End Sub

    ' 画面の部品・private メンバー
    Private Function Ctl(Of T)(ByVal PI_Name As String) As T
        ' The designer exposes controls as properties, because VB turns WithEvents fields into
        ' properties, so both public and non-public properties are searched. An unknown name makes
        ' GetProperty return Nothing, and GetValue then throws.
        Return CType(m_frm.GetType().GetProperty(PI_Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(m_frm), T)
    End Function
    Private Function Txt(ByVal PI_Name As String) As String
        Return Ctl(Of Control)(PI_Name).Text
    End Function
    ' 一覧のセルをクリックする
    Private Sub ClickCell(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        Dim spd As FpSpread = Ctl(Of FpSpread)("spd1")
        ' Gets the cell's rectangle in viewport (0, 0); offsetting by 2 pixels lands the click
        ' inside the cell rather than on its border.
        Dim rc As Drawing.Rectangle = spd.GetCellRectangle(0, 0, PI_Row, PI_Col)
        ' OnMouseDown is protected, so it is invoked through reflection to simulate a click
        ' without real input. DoEvents then lets any messages the click posted be processed before
        ' the caller asserts.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(spd, {New MouseEventArgs(MouseButtons.Left, 1, rc.X + 2, rc.Y + 2, 0)})
        Application.DoEvents()
    End Sub
    Private Sub Key(ByVal PI_Ctl As Control, ByVal PI_Key As Keys)
        ' Sends the key to the given control only. Form-level shortcuts are therefore tested by
        ' passing m_frm.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(PI_Ctl, {New KeyEventArgs(PI_Key)})
        Application.DoEvents()
    End Sub

    ' 次に開くダイアログ T に PI_Act をさせる (モーダルの間にタイマーで)
    Private Sub OnDialog(Of T As Form)(ByVal PI_Act As Action(Of T))
        ' Must be called before the action that opens the dialog, because ShowDialog blocks the
        ' test thread. The timer still ticks inside the modal message loop, polling every 50 ms
        ' for a visible form of type T. It stops before acting so that the action runs once.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible Then
                                        tm.Stop()
                                        PI_Act(CType(f, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    Private Sub Open()
        ' The form type is looked up by program ID through StartUp.FindForm and created
        ' reflectively, then handled through its FRM_COM01_001 base.
        m_frm = CType(Activator.CreateInstance(StartUp.FindForm("DR53")), FRM_COM01_001)
        m_frm.Show()
        Application.DoEvents()
    End Sub

    Private Sub TypeDenNo(ByVal PI_DenNo As String)
        Dim txt = Ctl(Of GrapeCity.Win.Editors.GcTextBox)("txtDenNo")
        txt.Text = PI_DenNo
        ' Text is set and Modified raised as typed input would leave them, and then Enter triggers
        ' the lookup.
        txt.Modified = True
        Key(txt, Keys.Enter)
    End Sub

    ' 同じ番号が 2 件 (現在と削除済み) の伝票: 選択画面で 1 行目 (現在の伝票) を選ぶ
    Private Sub TypeDenNoPickFirst(ByVal PI_DenNo As String)
        ' The picker opens only when a number matches more than one slip. Its handler is therefore
        ' queued before typing, since the picker is modal and TypeDenNo does not return until it
        ' closes.
        OnDialog(Of FRM_FK05_Sansyo)(Sub(f) f.btnOk.PerformClick())
        TypeDenNo(PI_DenNo)
    End Sub

    Private Function Sheet() As SheetView
        Return Ctl(Of SheetView)("spd1_Main")
    End Function

    <Fact>
    Public Sub TypedNumberShowsNewestVersion()
        Open()
        ' Slip 014103 has no lines, so the expected result is a single version, 1 of 1, with an
        ' empty sheet.
        TypeDenNo("014103")
        Assert.True(Ctl(Of GroupBox)("grpHd").Visible)
        Assert.Equal("2024/06/01", Txt("lblKensyuYmd"))
        Assert.Equal("検収商事", Txt("lblTokskNm1"))
        Assert.Equal("第一現場", Txt("lblGenbaNm1"))
        Assert.Equal("山田", Txt("lblTanRm"))
        Assert.Equal("1", Txt("lblRirekiPos"))
        Assert.Equal("1", Txt("lblRirekiCnt"))
        Assert.Equal("現在", Txt("lblLogFl"))
        Assert.Equal(0, Sheet().RowCount)
    End Sub

    <Fact>
    Public Sub SearchScreenPicksSlip()
        Open()
        ' F4 on the number box opens the search dialog. The queued action searches for 014103 and
        ' confirms, and the test expects the chosen number to be copied back and loaded.
        OnDialog(Of FRM_FK03Ken_Sansyo)(Sub(f)
                                             f.txtDenNo.Text = "014103"
                                             f.btnSearch.PerformClick()
                                             f.btnOk.PerformClick()
                                         End Sub)
        Key(Ctl(Of Control)("txtDenNo"), Keys.F4)
        Assert.Equal("014103", Txt("txtDenNo"))
        Assert.Equal("2024/06/01", Txt("lblKensyuYmd"))
        Assert.True(Ctl(Of Panel)("pnlRireki").Visible)
    End Sub

    <Fact>
    Public Sub StepsThroughThreeVersions()
        Open()
        TypeDenNoPickFirst("014101")
        ' Choosing the current slip lands on the newest version, here 3 of 3. The 4 sheet rows for
        ' 2 lines imply two sheet rows per detail line.
        Assert.Equal("3", Txt("lblRirekiPos"))
        Assert.Equal("3", Txt("lblRirekiCnt"))
        Assert.Equal("メモ 有", Txt("btnMemo"))
        Assert.Equal(4, Sheet().RowCount)
        Assert.Equal("\3,200", Sheet().Cells(0, 7).Value)
        ' Ctrl+Left steps back one version. Version 2 has no loss data, so cell (0, 7) is expected
        ' to be blank.
        Key(m_frm, Keys.Control Or Keys.Left)
        Assert.Equal("2", Txt("lblRirekiPos"))
        Assert.Equal("修正後", Txt("lblLogFl"))
        Assert.Equal("2024/05/03", Txt("lblKensyuYmd"))
        Assert.Equal("", Sheet().Cells(0, 7).Value)
        ' Version 1 has an empty memo, which the test expects to show as メモ 無. It has one line,
        ' giving 2 sheet rows, and its note 初回 sits on the second row, column 6.
        Ctl(Of Button)("btnMoveFirst").PerformClick()
        Assert.Equal("1", Txt("lblRirekiPos"))
        Assert.Equal("新規", Txt("lblLogFl"))
        Assert.Equal("メモ 無", Txt("btnMemo"))
        Assert.Equal(2, Sheet().RowCount)
        Assert.Equal("初回", Sheet().Cells(1, 6).Value)
        Ctl(Of Button)("btnMoveNext").PerformClick()
        Assert.Equal("2", Txt("lblRirekiPos"))
        ' Ctrl+Down is expected to step forward just as btnMoveNext does, going from 2 to 3.
        ' lblMntYmd then shows the current row's MNT_YMD.
        Key(m_frm, Keys.Control Or Keys.Down)
        Assert.Equal("3", Txt("lblRirekiPos"))
        Assert.Equal("現在", Txt("lblLogFl"))
        Assert.Equal("2024/05/04 12:00:00", Txt("lblMntYmd"))
    End Sub

    <Fact>
    Public Sub OpensMemoLossDetailAndMaintenanceList()
        Open()
        TypeDenNoPickFirst("014101")
        Dim strMemo As String = Nothing
        ' Each dialog handler copies its values into locals and closes the dialog, so that the
        ' button click returns and the assertions can run.
        OnDialog(Of FRM_DR53_002)(Sub(f)
                                       strMemo = f.lblMemo.Text
                                       f.Close()
                                   End Sub)
        Ctl(Of Button)("btnMemo").PerformClick()
        Assert.Equal("傷あり 再検収", strMemo)

        Dim strLoss As String = Nothing
        OnDialog(Of FRM_DR53_003)(Sub(f)
                                       strLoss = f.lblHinNm.Text & "/" & f.lblTanka.Text & "/" & f.lblBikou.Text
                                       f.Close()
                                   End Sub)
        ' Column 7 is the loss column; btnEditor opens the loss detail for the active line, with
        ' the price formatted to the 2 decimals set in the constructor.
        ClickCell(0, 7)
        Ctl(Of Button)("btnEditor").PerformClick()
        Assert.Equal("足場板 滅失/3,200.00/紛失", strLoss)

        Dim lstSeibi As List(Of FRM_DR53_001.typBd_Seibi) = Nothing
        Dim strBnr As String = Nothing
        OnDialog(Of FRM_DR53_004)(Sub(f)
                                       lstSeibi = f.m_SeibiInfo.lstSeibi
                                       strBnr = f.m_SeibiInfo.SeibiBnrNm
                                       f.Close()
                                   End Sub)
        ' Column 10 is the maintenance column. The classification name is expected to come from
        ' M72 through the product's SEIBI_BNR_CD, and the list is expected to keep the line order
        ' 1, 2.
        ClickCell(0, 10)
        Ctl(Of Button)("btnEditor_Seibi").PerformClick()
        Assert.Equal("足場整備", strBnr)
        Assert.Equal({"溶接補修", "塗装"}, lstSeibi.ConvertAll(Function(s) s.HIN_NM))
    End Sub

    ' 明細のボタンは、次の伝票で明細の行が消えると消える
    <Fact>
    Public Sub F6ReturnsToKeyEntry()
        Open()
        TypeDenNoPickFirst("014101")
        ClickCell(0, 7)
        Assert.True(Ctl(Of Button)("btnEditor").Visible)
        ' F6 is expected to hide the header and history panels and re-enable number entry.
        Key(m_frm, Keys.F6)
        Assert.False(Ctl(Of GroupBox)("grpHd").Visible)
        Assert.False(Ctl(Of Panel)("pnlRireki").Visible)
        Assert.True(Ctl(Of Control)("txtDenNo").Enabled)
        TypeDenNo("014103")                 ' 明細の無い伝票
        Assert.False(Ctl(Of Button)("btnEditor").Visible)
    End Sub

    <Fact>
    Public Sub UnknownNumberShowsNothing()
        Open()
        Dim blnSansyo As Boolean
        OnDialog(Of FRM_FK03Ken_Sansyo)(Sub(f)
                                             blnSansyo = True
                                             f.btnCancel.PerformClick()
                                         End Sub)
        ' No slip matches 014199, so the box is expected to be cleared and the search dialog
        ' opened. Cancelling it leaves the form in key entry.
        TypeDenNo("014199")     ' 見つからないと番号を消して検索画面を開く (取消)
        Assert.True(blnSansyo)
        Assert.Equal("", Txt("txtDenNo"))
        Assert.False(Ctl(Of GroupBox)("grpHd").Visible)
        Assert.True(Ctl(Of Control)("txtDenNo").Enabled)
    End Sub

    ' 同じ番号が複数: 選択画面で削除伝票 (履歴だけの伝票) を選ぶと、その履歴を削除前として表示
    <Fact>
    Public Sub PickerChoosesDeletedSlip()
        Open()
        Dim intRows As Integer
        OnDialog(Of FRM_FK05_Sansyo)(Sub(f)
                                          intRows = f.spdList.ActiveSheet.RowCount
                                          ' Row index 1 is the second candidate, the log-only slip
                                          ' 14102, so its single log row is shown as the only
                                          ' version.
                                          f.spdList.ActiveSheet.SetActiveCell(1, 0)
                                          f.btnOk.PerformClick()
                                      End Sub)
        TypeDenNo("014101")
        Assert.Equal(2, intRows)
        Assert.Equal("旧検収商事", Txt("lblTokskNm1"))
        Assert.Equal("1", Txt("lblRirekiCnt"))
        Assert.Equal("削除前", Txt("lblLogFl"))
    End Sub

    ' 現在の伝票が最新の履歴と同じなら、現在の版は数えない
    <Fact>
    Public Sub CurrentEqualToNewestLogIsDropped()
        ' Copies current row 14103 into the log as LOG_FL 2, so the newest log equals the current
        ' row and the test expects only 1 version, shown as 修正後.
        Db.Exec("INSERT INTO DR53_KENSYU_HD_LOG (" & HD_COLS & ", LOG_FL) SELECT " & HD_COLS & ", 2 FROM D53_KENSYU_HD WHERE KENSYU_DATA_NO = 14103")
        Open()
        TypeDenNo("014103")
        Assert.Equal("1", Txt("lblRirekiCnt"))
        Assert.Equal("修正後", Txt("lblLogFl"))
        ' Changing the memo makes the current row differ from the log. After F6 and retyping, the
        ' test expects 2 versions, with the newest shown as 現在.
        Db.Exec("UPDATE D53_KENSYU_HD SET MEMO = '変更' WHERE KENSYU_DATA_NO = 14103")
        Key(m_frm, Keys.F6)
        TypeDenNo("014103")
        Assert.Equal("2", Txt("lblRirekiCnt"))
        Assert.Equal("現在", Txt("lblLogFl"))
    End Sub

End Class
