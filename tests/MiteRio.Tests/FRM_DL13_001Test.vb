Imports System.Windows.Forms
Imports System.IO
Imports ClosedXML.Excel

''' <summary>引取書 (DL13, part 008): 画面 FRM_DL13_001、詳細設定 FRM_DL13_002、MDL_DL13_001。</summary>
Public Class FRM_DL13_001Test

    ''' <summary>
    ''' Each test's data uses the T008, H008 and 08 codes and the 8000–8999 numbers. All are cleared
    ''' first so the inserts below never collide on a rerun.
    ''' </summary>
    Public Sub New()
        Db.Start()
        ' These four tables are all keyed by customer code, so one LIKE clears every row for both
        ' T008 and T008B.
        For Each t In {"D08_SYUKKA", "M33_GENBA", "M09_TOKSK_HIN_INSATU", "M32_TOKSK"}
            Db.Exec("DELETE FROM " & t & " WHERE TOKSK_CD LIKE 'T008%'")
        Next
        Db.Exec("DELETE FROM D13_HENKYAK WHERE SYUKKA_DATA_NO BETWEEN 8000 AND 8999")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'H008%'")
        Db.Exec("DELETE FROM M62_HIN_SYU WHERE HIN_SYU_CD LIKE '08%'")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD LIKE '08%'")
        Db.Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = '08'")
        ' Clearing the DL13 options makes DetailSettingsAreSavedAndKept start from the default
        ' space-fill style.
        Db.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'DL13'")
        Db.Exec("INSERT INTO M20_JIGYOUSYO VALUES (@p0, '08', '東京営業所', '東京', '〒100-0001', 'TEL 03-0000-0000', '')", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, JIGYOU_CD) VALUES (@p0, '0801', '佐藤 一郎', '佐藤', '08'), (@p0, '0802', '鈴木 次郎', '鈴木', '08')", gstrKaiCd)
        ' T008 prints pickup slips (HIKITORI_PRN_FL 1) and has a second name line, so its
        ' displayed name is both lines joined by a space. T008B has the flag at 0, which brings up
        ' the 不要 confirmation.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, KEISYO_NM, EIG_TNT_CD, GOTANTOU, JIGYOU_CD, HIKITORI_PRN_FL) VALUES " &
                "(@p0, 'T008', '山田建設株式会社', '東京支店', '御中', '0801', '山田 太郎', '08', 1), (@p0, 'T008B', '川口工業株式会社', '', '様', '0802', '川口', '08', 0)", gstrKaiCd)
        ' Site 000801 has its own contact and 000802 has none, which is what makes the contact
        ' fall back to the customer's.
        Db.Exec("INSERT INTO M33_GENBA (KAISYA_CD, TOKSK_CD, GENBA_CD, GENBA_NM1, GENBA_NM2, GENBA_RM, POST_NO, ADR1, TELNO, GOTANTOU) VALUES " &
                "(@p0, 'T008', '000801', '新宿ビル新築工事', '第二工区', '新宿ビル', '160-0022', '東京都新宿区新宿1-2-3', '03-1111-2222', '現場 花子'), " &
                "(@p0, 'T008', '000802', '品川倉庫改修', '', '品川倉庫', '140-0001', '東京都品川区北品川4-5', '03-3333-4444', '')", gstrKaiCd)
        ' Kind 0801 has HIN_SYU_BNR 101 and 0802 has 50. Only the first counts as rental, so
        ' shipment 8004 of kind 0802 never appears.
        Db.Exec("INSERT INTO M62_HIN_SYU VALUES (@p0, '0801', 101), (@p0, '0802', 50)", gstrKaiCd)
        ' H008-4 has NOUHIN_PRIN_FL 0, so shipment 8005 never prints.
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, NOUHIN_PRIN_FL) VALUES (@p0, 'H008-1', '単管パイプ', 1), (@p0, 'H008-2', '直交クランプ', 1), " &
                "(@p0, 'H008-3', 'コンパネ', 1), (@p0, 'H008-4', '印字なし品', 0)", gstrKaiCd)
        ' For T008, the clamp H008-2 prints with the customer's own code CL-90 and its own name
        ' instead of the master's.
        Db.Exec("INSERT INTO M09_TOKSK_HIN_INSATU VALUES (@p0, 'T008', 'H008-2', 'CL-90', '特注クランプ')", gstrKaiCd)
        ' Shipments 8001–8005 go to site 000801 before the pickup date set in NewForm. Shipment
        ' 8006 is dated far later and is cut off by the date.
        Db.Exec("INSERT INTO D08_SYUKKA (KAISYA_CD, SYUKKA_DATA_NO, TOKSK_CD, GENBA_CD, HAIT_YMD, HIN_CD, HIN_SYU_CD, HIN_NM1, KIKAKU, SYUKKA_SUR) VALUES (@p0, 8001, 'T008', '000801', '20240401', 'H008-1', '0801', '単管パイプ', '4m', 10), " &
                "(@p0, 8002, 'T008', '000801', '20240405', 'H008-1', '0801', '単管パイプ', '4m', 5), (@p0, 8003, 'T008', '000801', '20240405', 'H008-2', '0801', '直交クランプ', '', 20.5), " &
                "(@p0, 8004, 'T008', '000801', '20240405', 'H008-3', '0802', 'コンパネ', '', 30), (@p0, 8005, 'T008', '000801', '20240405', 'H008-4', '0801', '印字なし品', '', 3), " &
                "(@p0, 8006, 'T008', '000801', '29991231', 'H008-1', '0801', '単管パイプ', '4m', 99)", gstrKaiCd)
        ' 8001 gets 4 of its 10 back and 8002 all 5 of its 5. The 0.5 for 8003 comes a day after
        ' the NewForm pickup date. At that date 8001 leaves 6, 8002 leaves nothing and 8003 still
        ' leaves 20.5.
        Db.Exec("INSERT INTO D13_HENKYAK VALUES (@p0, 8001, '20240410', 4), (@p0, 8002, '20240411', 5), (@p0, 8003, '20240412', 0.5)", gstrKaiCd)
        File.Delete(gstrMyPgIniFullPath)
        If Directory.Exists(gstrPrintOutDirNm) Then Directory.Delete(gstrPrintOutDirNm, True)
        ' Two display decimals give the 6.00, 20.50 and padded forms checked in
        ' QuantityStylesAndPageBreak.
        gKetaSUR_SYOSU_DISP = 2
    End Sub

    Private Shared Sub Key(ByVal frm As FRM_DL13_001, ByVal PI_Ctl As String, ByVal PI_Key As Keys)
        ' Sends a key straight to the control's protected OnKeyDown. The control is reached
        ' through its underscore-prefixed private field, so PI_Ctl is the control name without the
        ' underscore.
        Modal.CallMethod(Modal.GetMember(frm, "_" & PI_Ctl), "OnKeyDown", New KeyEventArgs(PI_Key))
    End Sub

    ' 得意先・現場・日付を入れた画面 (出力は引取確認書だけ、プレビューなし)
    Private Shared Function NewForm(ByVal PI_TokskCd As String, ByVal PI_GenbaCd As String) As FRM_DL13_001
        Dim frm As New FRM_DL13_001
        frm.Show()
        frm.txtTokskCd.Text = PI_TokskCd
        ' Setting Text from code leaves Modified False, so it is raised here as it would be after
        ' typing.
        frm.txtTokskCd.Modified = True
        Key(frm, "txtTokskCd", Keys.Enter)
        frm.txtGenbaCd.Text = PI_GenbaCd
        ' Enter is sent only for a non-empty site. An empty customer code still gets Enter, and
        ' SearchesCustomerAndSiteThroughDialogs relies on that to open the customer search.
        If PI_GenbaCd <> "" Then Key(frm, "txtGenbaCd", Keys.Enter)
        frm.txtHiktoriYmd.Text = "20240411"
        ' Only the confirmation document is printed and preview is off, so F10 writes files
        ' without opening any window.
        frm.m_chkInsatuSei.Checked = True
        frm.m_chkInsatuHikae.Checked = False
        frm.chkPreview.Checked = False
        Return frm
    End Function

    <Fact>
    Public Sub EnteringCodesFillsNamesStaffAndContact()
        ' Site "801" comes back zero-padded to six digits as 000801, as the assertions below show.
        Using frm = NewForm("T008", "801")
            Assert.Equal("山田建設株式会社 東京支店", frm.lblTokskNm1_2.Text)
            Assert.Equal("東京支店", frm.txtTokskNm2.Text)
            ' The staff code comes from the customer's EIG_TNT_CD, and its short name from the
            ' staff master.
            Assert.Equal("0801", frm.txtTanCd.Text)
            Assert.Equal("佐藤", frm.lblTanRm.Text)
            Assert.Equal("000801", frm.txtGenbaCd.Text)
            Assert.Equal("新宿ビル新築工事", frm.lblGenbaNm1.Text)
            Assert.Equal("東京都新宿区新宿1-2-3", frm.lblGenbaAdr1.Text)
            Assert.Equal("現場 花子", frm.lblGotantou.Text)
            ' 担当者の無い現場はご担当者が得意先のものに戻り、無いコードは消える
            frm.txtGenbaCd.Text = "999"
            ' OnValidating is protected, so it is called by reflection. An unknown site code
            ' clears the site name.
            Modal.CallMethod(frm.txtGenbaCd, "OnValidating", New System.ComponentModel.CancelEventArgs())
            Assert.Equal("", frm.lblGenbaNm1.Text)
            frm.txtGenbaCd.Text = "000802"
            Key(frm, "txtGenbaCd", Keys.Enter)
            Assert.Equal("", frm.lblGotantou.Text)
            frm.txtGenbaCd.Text = ""
            Modal.CallMethod(frm.txtGenbaCd, "OnValidating", New System.ComponentModel.CancelEventArgs())
            Assert.Equal("山田 太郎", frm.lblGotantou.Text)
            ' Modified is raised again so the changed customer code is looked up. An unknown code
            ' clears the name and the staff code filled from the old customer.
            frm.txtTokskCd.Text = "T008X"
            frm.txtTokskCd.Modified = True
            Modal.CallMethod(frm.txtTokskCd, "OnValidating", New System.ComponentModel.CancelEventArgs())
            Assert.Equal("", frm.txtTokskNm1.Text)
            Assert.Equal("", frm.txtTanCd.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SearchesCustomerAndSiteThroughDialogs()
        Dim strFind As String = "山田建設"
        ' Every search dialog opened in this block gets strFind typed into txtFind and is
        ' confirmed through SubSelect. The lambda reads strFind when each dialog opens, so
        ' changing the variable sets the next search term.
        Using dlg As New Modal(Sub(f)
                                   CType(Modal.GetMember(f, "txtFind"), TextBox).Text = strFind
                                   Modal.CallMethod(f, "SubSelect")
                               End Sub)
            Using frm = NewForm("", "")
                Assert.Equal("T008", frm.txtTokskCd.Text)
                Assert.Equal("佐藤", frm.lblTanRm.Text)
                strFind = "品川"
                ' F4 on the site code opens the site search, where 品川 finds 000802.
                Key(frm, "txtGenbaCd", Keys.F4)
                Assert.Equal("000802", frm.txtGenbaCd.Text)
                Assert.Equal("品川倉庫改修", frm.lblGenbaNm1.Text)
                strFind = "0802"
                ' The staff code field gets F4 directly on txtTanCd rather than through Key.
                Modal.CallMethod(frm.txtTanCd, "OnKeyDown", New KeyEventArgs(Keys.F4))
                Assert.Equal("0802", frm.txtTanCd.Text)
                Assert.Equal("鈴木", frm.lblTanRm.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DetailSettingsAreSavedAndKept()
        ' The conditions are shared state. Initialize makes the dialog load from storage rather
        ' than from what an earlier test left.
        MDL_DL13_001.m_Joken.Initialize()
        Using frm As New FRM_DL13_002
            Assert.True(CType(Modal.GetMember(frm, "radSurDecInjiSpace"), RadioButton).Checked)
            CType(Modal.GetMember(frm, "radSurDecInjiZero"), RadioButton).Checked = True
            ' F5 saves and closes with OK. The decimal style goes to the operations table under
            ' DL13 and the printer to the ini file.
            Modal.CallMethod(frm, "OnKeyDown", New KeyEventArgs(Keys.F5))
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Dim v As String = "", s As String = ""
        Assert.Equal(0, FK01_GetUnyoInfoOne("DL13", "", "SUR_INJI_DEC_ZERO", v, s, s, s, s))
        Assert.Equal("1", v)
        Com05.Com05_IniGet(gstrMyPgIniFullPath, "FRM_DL13_001", "ZenkaiPrinter_HikDenKenSyu", v)
        Dim strDef As String = ""
        ' No printer was chosen, so the one saved is the first in FK04_GetPrinter's list.
        Assert.Equal(FK04.FK04_GetPrinter(strDef)(0), v)
        ' Reinitialising and opening a fresh dialog proves the Zero choice is read back from
        ' storage.
        MDL_DL13_001.m_Joken.Initialize()
        Using frm As New FRM_DL13_002
            Assert.True(CType(Modal.GetMember(frm, "radSurDecInjiZero"), RadioButton).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub IssuesBothDocumentsWithAndWithoutPreview()
        Using frm = NewForm("T008", "801")
            ' The copy checkbox adds the combined pickup slip and inspection form to the
            ' confirmation.
            frm.m_chkInsatuHikae.Checked = True
            frm.txtMemo1.Text = "第2ゲート"
            frm.txtMemo3.Text = "午前中"
            ' Nasi prints 6 and 20.5 with no padding.
            MDL_DL13_001.m_Joken.SurInjiDecZero = MDL_DL13_001.enmInjiDecimalZero.Nasi
            frm.btnF10.PerformClick()
            Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "引取確認書_1.png")))
            Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "引取伝票 兼 検収確認書_1.png")))

            Dim lstPreview As New List(Of String)
            frm.chkPreview.Checked = True
            ' Preview windows are recorded by title and closed. No message box may appear during
            ' the issue.
            Using dlg As New Modal(Sub(f)
                                       lstPreview.Add(f.Text)
                                       f.Close()
                                   End Sub)
                frm.btnF10.PerformClick()
                Assert.Empty(dlg.Messages)
            End Using
            Assert.Equal({"引取確認書", "引取伝票 兼 検収確認書"}, lstPreview)
            Using wb As New XLWorkbook(MDL_DL13_001.m_XlsxReport1.GetDocument("引取伝票 兼 検収確認書").FilePath)
                Dim ws = wb.Worksheet(1)
                Assert.Equal("引取伝票 兼 検収確認書", ws.Cell("A1").GetFormattedString())
                ' A3 shows the customer code in parentheses, and A4 shows both name lines plus the
                ' honorific. C4 is the office named by the customer's JIGYOU_CD.
                Assert.Equal("(T008)", ws.Cell("A3").GetFormattedString())
                Assert.Equal("山田建設株式会社 東京支店 御中", ws.Cell("A4").GetFormattedString())
                Assert.Equal("東京営業所", ws.Cell("C4").GetFormattedString())
                Assert.Equal("2024/04/11", ws.Cell("B13").GetFormattedString())
                Assert.Equal("佐藤 一郎", ws.Cell("B15").GetFormattedString())
                ' Memo 2 is empty and adds no blank line, so only memo 1 and memo 3 are joined by
                ' a line feed.
                Assert.Equal("第2ゲート" & vbLf & "午前中", ws.Cell("A48").GetFormattedString())
                ' 6 is the 10 shipped minus the 4 returned for 8001. Shipment 8002 is fully
                ' returned and gives no row, and the H008-2 row carries the customer's own print
                ' code and name.
                Assert.Equal({"H008-1", "単管パイプ 4m", "6"}, {ws.Cell("A20").GetFormattedString(), ws.Cell("B20").GetFormattedString(), ws.Cell("C20").GetFormattedString()})
                Assert.Equal({"CL-90", "特注クランプ ", "20.5"}, {ws.Cell("A21").GetFormattedString(), ws.Cell("B21").GetFormattedString(), ws.Cell("C21").GetFormattedString()})
                ' The row after the last item is empty because 8004, 8005 and 8006 are excluded.
                Assert.Equal("", ws.Cell("A22").GetFormattedString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CustomerWithNothingOutstandingSaysSo()
        ' Yes answers the 不要 confirmation, so the issue goes on and then finds nothing
        ' outstanding.
        Using dlg As New Modal(PI_MsgResult:=DialogResult.Yes)
            Using frm = NewForm("T008B", "")
                frm.btnF10.PerformClick()
            End Using
            Assert.Equal({"指定された得意先は引取書種類が「不要」に設定されていますがよろしいですか？", "指定された得意先・現場には返却残がありません"}, dlg.Messages)
        End Using
        ' Neither stop creates the output folder, which the constructor deleted.
        Assert.False(Directory.Exists(gstrPrintOutDirNm))
    End Sub

    <Fact>
    Public Sub EmptyCustomerCodeStops()
        Using dlg As New Modal()
            Using frm = NewForm("", "")
                frm.btnF10.PerformClick()
                ' Focus goes back to the customer code after the message.
                Assert.Same(frm.txtTokskCd, frm.ActiveControl)
            End Using
            Assert.Equal({"得意先を指定してください"}, dlg.Messages)
        End Using
        Assert.False(Directory.Exists(gstrPrintOutDirNm))
    End Sub

    <Fact>
    Public Sub ClosingKeepsWindowStateAndChecks()
        Dim frm As New FRM_DL13_001
        frm.Show()
        Assert.True(frm.m_chkInsatuSei.Checked)
        Assert.False(frm.m_chkInsatuHikae.Checked)
        Assert.True(frm.chkPreview.Checked)
        frm.m_chkInsatuSei.Checked = False
        frm.m_chkInsatuHikae.Checked = True
        frm.chkPreview.Checked = False
        ' The width and the three checkboxes are saved when the form closes. The width goes to the
        ' ini file as GamenWidth.
        frm.Width = 900
        frm.Close()
        Dim v As String = ""
        Com05.Com05_IniGet(gstrMyPgIniFullPath, "FRM_DL13_001", "GamenWidth", v)
        Assert.Equal("900", v)
        ' The second form is checked before Show, so the saved values are already applied after
        ' construction.
        Using frm2 As New FRM_DL13_001
            Assert.False(frm2.m_chkInsatuSei.Checked)
            Assert.True(frm2.m_chkInsatuHikae.Checked)
            Assert.False(frm2.chkPreview.Checked)
            Assert.Equal(900, frm2.Width)
        End Using
    End Sub

    ' 返却残: 引取日までの出荷 - 引取日までの返却、レンタル品 (種別分類 101 以上) で納品書に印字する商品だけ、得意先別の印刷用商品名
    <Fact>
    Public Sub OutstandingQuantitiesFollowReturnsKindsAndDate()
        Dim strErr As String = ""
        ' Setting the conditions directly bypasses the form, so GetData is checked on its own. It
        ' returns 0 and fills the first table of m_ds.
        MDL_DL13_001.m_Joken.Initialize()
        MDL_DL13_001.m_Joken.TokskCd = "T008"
        MDL_DL13_001.m_Joken.GenbaCd = "000801"
        MDL_DL13_001.m_Joken.HikitoriYmd = "20240411"
        Assert.Equal(0, MDL_DL13_001.GetData(strErr))
        Dim rows = MDL_DL13_001.m_ds.Tables(0).Rows
        ' Rows are per shipment, and only 8001 and 8003 remain. 8002 nets zero, 8004 has a
        ' non-rental kind, 8005 is not printed and 8006 is dated too late.
        Assert.Equal(2, rows.Count)
        ' OUTHIN_CD is empty when the customer has no print name for the item.
        Assert.Equal({"H008-1", "10", "4", ""}, {rows(0)("HIN_CD"), CDec(rows(0)("SYUKKA_SUR")).ToString("0.##"), CDec(rows(0)("HENK_SUR")).ToString("0.##"), rows(0)("OUTHIN_CD")})
        Assert.Equal({"H008-2", "20.5", "0", "特注クランプ"}, {rows(1)("HIN_CD"), CDec(rows(1)("SYUKKA_SUR")).ToString("0.##"), CDec(rows(1)("HENK_SUR")).ToString("0.##"), rows(1)("OUTHIN_NM")})
        ' One day later the 0.5 returned on 8003 is counted.
        MDL_DL13_001.m_Joken.HikitoriYmd = "20240412"
        MDL_DL13_001.GetData(strErr)
        Assert.Equal(0.5D, CDec(MDL_DL13_001.m_ds.Tables(0).Rows(1)("HENK_SUR")))
        ' Without a site code, no rows come back.
        MDL_DL13_001.m_Joken.GenbaCd = ""
        MDL_DL13_001.GetData(strErr)
        Assert.Equal(0, MDL_DL13_001.m_ds.Tables(0).Rows.Count)
    End Sub

    ' 数量の小数点以下が 0 のときの印字 (0を印字・ｽﾍﾟｰｽ埋め・右詰) と、26 行を超えたときの改ページ
    <Fact>
    Public Sub QuantityStylesAndPageBreak()
        ' Adds 27 extra items, 2 units each, all at site 000802, for the page-break check.
        For i As Integer = 10 To 36
            Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, NOUHIN_PRIN_FL) VALUES (@p0, @p1, '品', 1)", gstrKaiCd, "H008-" & i)
            Db.Exec("INSERT INTO D08_SYUKKA (KAISYA_CD, SYUKKA_DATA_NO, TOKSK_CD, GENBA_CD, HAIT_YMD, HIN_CD, HIN_SYU_CD, HIN_NM1, KIKAKU, SYUKKA_SUR) VALUES (@p0, @p1, 'T008', '000802', '20240401', @p2, '0801', '品', '', 2)", gstrKaiCd, 8000 + i, "H008-" & i)
        Next
        Using frm = NewForm("T008", "801")
            Dim cells As New List(Of String)
            ' The same document is reissued with each decimal style and rows 20 and 21 are read.
            ' Zero fills to two decimals, Space pads the missing digits with blanks, and Nasi
            ' drops them.
            For Each kbn In {MDL_DL13_001.enmInjiDecimalZero.Zero, MDL_DL13_001.enmInjiDecimalZero.Space, MDL_DL13_001.enmInjiDecimalZero.Nasi}
                MDL_DL13_001.m_Joken.SurInjiDecZero = kbn
                frm.btnF10.PerformClick()
                Using wb As New XLWorkbook(MDL_DL13_001.m_XlsxReport1.GetDocument("引取確認書").FilePath)
                    cells.Add(wb.Worksheet(1).Cell("C20").GetFormattedString())
                    cells.Add(wb.Worksheet(1).Cell("C21").GetFormattedString())
                End Using
            Next
            Assert.Equal({"6.00", "20.50", "6   ", "20.5 ", "6", "20.5"}, cells)

            frm.txtGenbaCd.Text = "000802"
            Key(frm, "txtGenbaCd", Keys.Enter)
            frm.btnF10.PerformClick()
            Dim doc = MDL_DL13_001.m_XlsxReport1.GetDocument("引取確認書")
            ' Of the 27 rows, page 1 holds 26 in rows 20 to 45. H008-10 to H008-35 fill it and
            ' H008-36 opens page 2, where D2 is the page number.
            Assert.Equal(2, doc.Pages.Length)
            Using wb As New XLWorkbook(doc.FilePath)
                Assert.Equal("H008-35", wb.Worksheet(1).Cell("A45").GetFormattedString())
                Assert.Equal("2", wb.Worksheet(2).Cell("D2").GetFormattedString())
                Assert.Equal("H008-36", wb.Worksheet(2).Cell("A20").GetFormattedString())
                Assert.Equal("", wb.Worksheet(2).Cell("A21").GetFormattedString())
            End Using
        End Using
    End Sub

End Class
