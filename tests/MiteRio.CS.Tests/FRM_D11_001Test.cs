/*
 * Tests for the sales-slip entry screen FRM_D11_001. They seed slip 11901, with two goods lines
 * and a separate tax line, plus two customers, the D11 permission and the slip-number counter. The
 * form is driven the way a user would drive it: F-key buttons, and Enter pressed in the
 * slip-number box. Private controls and methods are reached through reflection and checked that
 * way. xUnit builds a new instance for each test, so every test runs the constructor's
 * clean-then-insert pass and ends with Dispose.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    /// <summary>売上伝票入力 (D11): 伝票 11901 (得意先 011T1、伝票外税) を読んで表示・複写する。</summary>
    public class FRM_D11_001Test : IDisposable
    {
        /// <summary>
        /// Includes both public and non-public instance members, so Get and Call can reach the
        /// form's private controls, fields and methods.
        /// </summary>
        const BindingFlags F = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        readonly string kai;

        public FRM_D11_001Test()
        {
            Db.Start();
            kai = FK01.gstrKaiCd;
            // Dispose runs first so rows left by an aborted earlier run are removed before the
            // plain INSERTs into D11_URI_HD, D12_URI_BD and M32_TOKSK, which have no ON CONFLICT
            // clause.
            Dispose();
            // Dispose never deletes C06_DENKU, so these rows may already exist; DO NOTHING keeps
            // the insert from failing on a second run.
            Db.Exec("INSERT INTO C06_DENKU (KAISYA_CD, DENKU_CD, DENKU_RM, DEN_BNR, GENKAKE_FL) VALUES (@p0, '510', '外売', '5', 1), (@p0, '961', '消費税', '5', 1) ON CONFLICT DO NOTHING", kai);
            // The two customers differ in TAX_PROC_FL (1 and 4) and SIME_YMD1 (20 and 99); the
            // copy test expects 011T2 to give 行外税 and a closing date of 20240531.
            Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, SEQSK_CD, SIME_TYPE, SIME_YMD1, TAX_PROC_FL, GENKAKE_FL) VALUES " +
                    "(@p0, '011T1', '旧得意先', '011T1', 0, 20, 1, 1), (@p0, '011T2', '新得意先', '011T2', 0, 99, 4, 1)", kai);
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, SEQSK_CD, TOKSK_CD, TOKSK_NM1, GENBA_CD, GENBA_NM1, TELNO, TAX_PROC_FL, GENKAKE_FL, KEIJO_FL, KENMEI) " +
                    "VALUES (@p0, 11901, 11901, '20240510', '20240520', '011T1', '011T1', '旧得意先', 'G1', '新宿現場', '03-1', 1, 1, 1, '改修')", kai);
            Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, KIN, ZEIRIT, ZEIOFF, ZEI, IKKATUZEI, KIHON_KIN, KIHON_ZEIOFF, KIHON_ZEI, KIHON_ZEIRIT) VALUES " +
                    "(@p0, 11901, 1, 1, '510', '011H1', '足場板', 10, 300, 3000, 10, 3000, 300, 0, 500, 500, 50, 10), " +
                    "(@p0, 11901, 2, 2, '510', '011H2', 'ネット', 2, 1250, 2500, 10, 2500, 250, 0, 0, 0, 0, 0), " +
                    "(@p0, 11901, 3, 999, '961', 'ZEI', '消費税', 0, 0, 0, 0, 0, 0, 600, 0, 0, 0, 0)", kai);
            // Upsert so that KENGEN is back to 15 on every run even after the view-only test
            // lowered it to 1.
            Db.Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KENGEN) VALUES (@p0, @p1, 'D11', 15) ON CONFLICT (KAISYA_CD, TAN_CD, PG_ID) DO UPDATE SET KENGEN = 15", kai, FK01.gstrInpMan);
            // Sets the counter for kind '5' to 500, so the copy test expects the next number to be
            // 501; SAIBANHOU is reset to 0 only when the row already exists.
            Db.Exec("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN, DEN_NO) VALUES (@p0, '5', 500) ON CONFLICT (KAISYA_CD, SAIBAN_KBN) DO UPDATE SET DEN_NO = 500, SAIBANHOU = 0", kai);
        }

        public void Dispose()
        {
            // Also deletes 11902, which only the order test inserts; that slip has no body rows,
            // so D12_URI_BD is cleared for 11901 alone.
            Db.Exec("DELETE FROM D12_URI_BD WHERE DATA_NO = 11901; DELETE FROM D11_URI_HD WHERE DATA_NO IN (11901, 11902); DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE '011T%'; " +
                    "DELETE FROM M30_KENGEN WHERE PG_ID = 'D11'");
            // Clears the start mode and data number held in FK01 so a value set through
            // StartUp.Init in one test does not reach the next form that opens.
            FK01.gstrKidoMode = FK01.gstrKidoDataNo = "";
        }

        /// <summary>
        /// GetField returns null for an unknown name, so a misspelt field name fails here with a
        /// NullReferenceException rather than an assertion.
        /// </summary>
        static T Get<T>(object o, string name) => (T)o.GetType().GetField(name, F).GetValue(o);
        /// <summary>
        /// Invoke writes ref and out results back into the args array, which is how the error tests
        /// read the message after the call.
        /// </summary>
        static object Call(object o, string name, params object[] args) => o.GetType().GetMethod(name, F).Invoke(o, args);

        static FRM_D11_001 Open()
        {
            var frm = new FRM_D11_001();
            frm.Show();
            // Lets Load and any queued messages run before the test reads or drives controls.
            Application.DoEvents();
            return frm;
        }

        // 伝票Noを入れて Enter
        static void EnterDenNo(FRM_D11_001 frm, string denNo)
        {
            var txt = Get<Control>(frm, "txtDenNo");
            txt.Text = denNo;
            // OnKeyDown is protected on Control; invoking it raises KeyDown with Enter, which is
            // what makes the form look up the typed slip number.
            typeof(Control).GetMethod("OnKeyDown", F).Invoke(txt, new object[] { new KeyEventArgs(Keys.Enter) });
        }

        [Fact]
        public void EditModeShowsHeaderLinesSlipTypesAndTotalsAsStoredUntilAnotherNumberIsAskedFor()
        {
            using (var frm = Open())
            {
                frm.btnF8.PerformClick();
                EnterDenNo(frm, "11901");
                Assert.Equal("修正", Get<Label>(frm, "lblMode").Text);
                Assert.Equal("011T1", Get<Control>(frm, "txtTokskCd").Text);
                Assert.Equal("20240510", Get<Control>(frm, "txtDenYmd").Text);
                Assert.Equal("20240520", Get<Control>(frm, "txtSimeYmd").Text);
                Assert.Equal("新宿現場", Get<Control>(frm, "txtGenbaNm1").Text);
                Assert.Equal("伝票外税", Get<Control>(frm, "cboTaxProcFl").Text);
                var sht = Get<SheetView>(frm, "spdMeisai_Sheet1");
                // Only the two 510 lines become grid rows; the 961 row is kept out of the list.
                Assert.Equal(2, sht.RowCount);                           //消費税行は一覧に出ない
                Assert.Equal("510:外売", sht.Cells[0, 1].Value);
                // Column 11 of the first row shows 500, which matches the line's KIHON_KIN rather
                // than its KIN of 3000.
                Assert.Equal(500m, Convert.ToDecimal(sht.Cells[0, 11].Value));
                Assert.Equal("510:外売", Get<Ctl_GcColorCombo>(frm, "cboEditor_Denku").Items[0].Text);
                // Equals the IKKATUZEI 600 stored on the tax row.
                Assert.Equal(600m, Get<Ctl_GcColorNum>(frm, "txtZeiSum").Value);
                Assert.Equal("6,600", Get<Label>(frm, "lblGokeiKin").Text);  //税抜 6,000 + 外税 600
                Assert.True(Get<Panel>(frm, "pnlHd").Enabled);
                // In edit mode both the header panel and grid column 3 accept input; the view and
                // delete test checks the opposite.
                Assert.False(sht.Columns[3].Locked);
                frm.btnF8.PerformClick();                                 //次の伝票Noへ: 前の伝票の表示は消える
                foreach (var name in new[] { "txtTokskCd", "txtDenYmd", "txtGenbaNm1", "txtKenmei", "lblGokeiKin", "lblMemo" })
                    Assert.Equal("", Get<Control>(frm, name).Text);
                // After clearing, the tax total is null rather than 0.
                Assert.Null(Get<Ctl_GcColorNum>(frm, "txtZeiSum").Value);
                Assert.Equal(0, sht.RowCount);
            }
        }

        [Fact]
        public void SlipWithoutOrderAfterAnOrderSlipHasDeliveryDateAndTimeEditable()
        {
            // Slip 11902 has JDATA_NO set and no body rows; only this column separates it from
            // 11901 for the delivery-date rule.
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, JDATA_NO, DEN_YMD, SIME_YMD, SEQSK_CD, TOKSK_CD, TOKSK_NM1, TAX_PROC_FL, GENKAKE_FL, KEIJO_FL) " +
                    "VALUES (@p0, 11902, 11902, 11902, '20240510', '20240520', '011T1', '011T1', '旧得意先', 1, 1, 1)", kai);
            using (var frm = Open())
            {
                frm.btnF8.PerformClick();
                EnterDenNo(frm, "11902");                                 //受注から作った伝票: 配達日・配達時間は変更不可
                Assert.False(Get<Control>(frm, "txtHaitYmd").Enabled);
                frm.btnF8.PerformClick();
                EnterDenNo(frm, "11901");                                 //受注のない伝票
                Assert.True(Get<Control>(frm, "txtHaitYmd").Enabled);
                Assert.True(Get<Control>(frm, "txtHaitTime").Enabled);
            }
        }

        [Fact]
        public void ViewOnlyAndDeleteModesLockEditing()
        {
            // With KENGEN 1 the form opens in 照会 without any F-key, so the slip number can be
            // entered straight away.
            Db.Exec("UPDATE M30_KENGEN SET KENGEN = 1 WHERE KAISYA_CD = @p0 AND TAN_CD = @p1 AND PG_ID = 'D11'", kai, FK01.gstrInpMan);
            using (var frm = Open())
            {
                EnterDenNo(frm, "11901");
                Assert.Equal("照会", Get<Label>(frm, "lblMode").Text);
                Assert.False(Get<Panel>(frm, "pnlHd").Enabled);
                Assert.True(Get<SheetView>(frm, "spdMeisai_Sheet1").Columns[3].Locked);
                // F9 switches to 削除; the slip is still loaded and shown, but editing stays locked.
                frm.btnF9.PerformClick();
                EnterDenNo(frm, "11901");
                Assert.Equal("削除", Get<Label>(frm, "lblMode").Text);
                Assert.Equal("011T1", Get<Control>(frm, "txtTokskCd").Text);
                Assert.False(Get<Panel>(frm, "pnlHd").Enabled);
                Assert.True(Get<SheetView>(frm, "spdMeisai_Sheet1").Columns[3].Locked);
            }
        }

        [Fact]
        public void ImmediateEditStartOpensTheSlipOfDataNo()
        {
            string err = "";
            // StartUp.Init returns 0 here; the last two arguments are the start mode 即時修正 and data
            // number 11901, and the form opened afterwards loads that slip with no key entry.
            Assert.Equal(0, StartUp.Init("D11", new[] { kai, FK01.gstrInpMan, "T01", "TERM01", "0", "即時修正", "11901" }, ref err));
            using (var frm = Open())
            {
                Assert.Equal("11901", Get<Control>(frm, "txtDenNo").Text);
                Assert.Equal("修正", Get<Label>(frm, "lblMode").Text);
                Assert.Equal("改修", Get<Control>(frm, "txtKenmei").Text);
            }
        }

        [Fact]
        public void CopyMakesANewSlipForTheOtherCustomer()
        {
            using (var frm = Open())
            {
                EnterDenNo(frm, "11901");
                // CopyTo is called by reflection with the target customer code, after slip 11901
                // has been loaded.
                Call(frm, "CopyTo", "011T2");
                Assert.Equal("新規", Get<Label>(frm, "lblMode").Text);
                // The counter was set to 500 in the constructor, so the first number drawn is 501.
                Assert.Equal("501", Get<Control>(frm, "txtDenNo").Text);         //採番 (仮の伝票No)
                Assert.Equal("011T2", Get<Control>(frm, "txtTokskCd").Text);
                Assert.Equal("新得意先", Get<Control>(frm, "txtTokskNm1").Text);
                Assert.Equal("行外税", Get<Control>(frm, "cboTaxProcFl").Text);
                // Taken from the slip date 20240510 and the new customer's month-end closing.
                Assert.Equal("20240531", Get<Control>(frm, "txtSimeYmd").Text);  //新得意先の締日 (末日)
                Assert.Equal("", Get<Control>(frm, "txtGenbaNm1").Text);
                Assert.Equal("", Get<Control>(frm, "txtTelNo").Text);
                // m_UriNew is the slip held in memory; DATA_NO stays 0 because nothing has been
                // saved yet.
                var uri = Get<CLS_D11_Uri.gtypUriHd>(frm, "m_UriNew");
                Assert.Equal(0, uri.DATA_NO);
                Assert.Equal(2, uri.Bd.Count);                                    //消費税行は作り直し
                // Under 行外税 each line gets its own tax: 3000 × 10% = 300 on the first line.
                Assert.Equal(300m, uri.Bd[0].IKKATUZEI);                          //行外税
                Assert.Equal("6,600", Get<Label>(frm, "lblGokeiKin").Text);
            }
        }

        [Fact]
        public void UnknownSlipNumberIsReported()
        {
            using (var frm = Open())
            {
                Get<Control>(frm, "txtDenNo").Text = "11999";
                // Slots: the control to focus (filled by the check), the message (filled by the
                // check), and a flag passed as true.
                object[] args = { null, "", true };
                Assert.Equal(-255, Call(frm, "ErrCheck_Edit_1", args));
                Assert.Equal("指定された伝票は存在しません。", args[1]);
                // No F-key was pressed, yet the form shows 修正; a failed number check leaves that
                // mode and keeps the header panel disabled.
                Assert.Equal("修正", Get<Label>(frm, "lblMode").Text);
                Assert.False(Get<Panel>(frm, "pnlHd").Enabled);
            }
        }
    }
}
