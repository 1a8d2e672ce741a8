/*
 * Tests for the purchase-slip entry screen FRM_D31_001. The constructor seeds supplier 012T1, the
 * kind '1' slip counter at 700, staff member 0128, and purchase order H12901 with its body lines.
 * Tests cover new-slip numbering and defaults, a new slip filled from that order, manual
 * numbering, switching to edit and delete, the help line, and key-entry errors. Dispose, which the
 * constructor also calls first, removes the seeded rows and puts the FK01 options INP_TAN_KBN and
 * USE_SOUKO back to Login and Nasi. Tests that change those options therefore do not affect one
 * another.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MiteRio.CS.Tests
{
    /// <summary>仕入伝票入力 (D31): 新規の採番と仕入先 012T1 による初期値、発注 12901 からの新規、修正・削除の伝票No入力、説明行。</summary>
    public class FRM_D31_001Test : IDisposable
    {
        /// <summary>
        /// Public and non-public instance members, so private controls, the mode field and check
        /// methods can be reached.
        /// </summary>
        const BindingFlags F = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        readonly string kai;

        public FRM_D31_001Test()
        {
            Db.Start();
            kai = FK01.gstrKaiCd;
            Dispose();
            // SIME_YMD1 99, staff code 0129 and GOTANTOU 佐藤 are the supplier defaults the new-slip
            // test expects to see on the header.
            Db.Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, SIME_YMD1, EIG_TNT_CD, GOTANTOU, GENKAKE_FL) VALUES (@p0, '012T1', 'リース商会', '本店', 99, '0129', '佐藤', 1)", kai);
            // The upsert also resets SAIBANHOU to 0 each run, undoing the manual-numbering test;
            // the form then shows 701 as the next number.
            Db.Exec("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN, DEN_NO) VALUES (@p0, '1', 700) ON CONFLICT (KAISYA_CD, SAIBAN_KBN) DO UPDATE SET DEN_NO = 700, SAIBANHOU = 0", kai);
            // Staff member named on the order; TAN_RM 発注 is expected in lblTanRm.
            Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, '0128', '発注 花子', '発注')", kai);
            Db.Exec("INSERT INTO D21_HTU_HD (KAISYA_CD, HDATA_NO, HTU_NO, HTU_STATE, SIRSK_CD, TAX_PROC_FL, TAN_CD, GOTANTOU, NOUNYU_CD, NOUNYU_NM1, ADR1, TEKI_NM, MEMO) " +
                    "VALUES (@p0, 12901, 'H12901', 2, '012T1', 1, '0128', '鈴木', 'N1', '大宮倉庫', 'さいたま市1-1', '至急', '午前着')", kai);
            // Two goods lines (3000 and 2500), a DENKU_CD 91 line of 5500 and a LINE_NO 999 tax
            // line of 550; the form should list only the two goods lines plus an empty input row,
            // totalling 5,500.
            Db.Exec("INSERT INTO D22_HTU_BD (KAISYA_CD, HDATA_NO, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, KIN) VALUES (@p0, 12901, 1, 11, '012H1', '足場板', 10, 300, 3000), " +
                    "(@p0, 12901, 2, 11, '012H2', 'ネット', 2, 1250, 2500), (@p0, 12901, 3, 91, '', '合計', 0, 0, 5500), (@p0, 12901, 999, 11, 'ZEI', '消費税', 0, 0, 550)", kai);
        }

        public void Dispose()
        {
            // C10_SAIBAN is not deleted here; the constructor's upsert resets it instead.
            Db.Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE '012T%'; DELETE FROM M29_TANTO WHERE TAN_CD = '0128'; DELETE FROM D21_HTU_HD WHERE HDATA_NO = 12901; DELETE FROM D22_HTU_BD WHERE HDATA_NO = 12901");
            // Restores the options that NewSlipGetsANumberAndTheSupplierDefaults and
            // HelpLineFollowsTheFieldAndTheGridColumn change.
            FK01.gunyINP_TAN_KBN = FKDef.genmInpTanKbn.Login;
            FK01.gunyUSE_SOUKO = FKDef.genmKyokaKbn.Nasi;
        }

        static T Get<T>(object o, string name) => (T)o.GetType().GetField(name, F).GetValue(o);
        static object Call(object o, string name, params object[] args) => o.GetType().GetMethod(name, F).Invoke(o, args);

        // 項目にコードを入れて Enter
        static void Enter(FRM_D31_001 frm, string name, string text)
        {
            var txt = Get<Control>(frm, name);
            txt.Text = text;
            // Raises the protected OnKeyDown with Enter, as if the user confirmed the field.
            typeof(Control).GetMethod("OnKeyDown", F).Invoke(txt, new object[] { new KeyEventArgs(Keys.Enter) });
        }

        static FRM_D31_001 Open()
        {
            var frm = new FRM_D31_001();
            frm.Show();
            Application.DoEvents();
            return frm;
        }

        [Fact]
        public void NewSlipGetsANumberAndTheSupplierDefaults()
        {
            // With Torihikisaki the staff code comes from the supplier (0129) instead of the
            // login.
            FK01.gunyINP_TAN_KBN = FKDef.genmInpTanKbn.Torihikisaki;
            using (var frm = Open())
            {
                Assert.Equal("701", Get<Control>(frm, "txtDenNo").Text);
                // Under automatic numbering the number is filled in and the box is disabled.
                Assert.False(Get<Control>(frm, "txtDenNo").Enabled);
                Enter(frm, "txtSirskCd", "012T1");
                // Entering a known supplier moves the mode from Add_1 to Add_2.
                Assert.Equal("Add_2", Get<FRM_D31_001.MyMode>(frm, "m_Mode").ToString());
                // Server date with the slashes removed, in yyyyMMdd form, matching the text the
                // form shows.
                string today = FK01.gcnnMain.GetSvrTime(true).Replace("/", "");
                Assert.Equal(today, Get<Control>(frm, "txtDenYmd").Text);
                Assert.Equal(today, Get<Control>(frm, "txtHaitYmd").Text);
                var dt = DateTime.ParseExact(today, "yyyyMMdd", null);
                // Expected closing date is the last day of today's month; for example 20240515
                // gives 20240531.
                Assert.Equal(new DateTime(dt.Year, dt.Month, DateTime.DaysInMonth(dt.Year, dt.Month)).ToString("yyyyMMdd"), Get<Control>(frm, "txtSimeYmd").Text);
                Assert.True(Get<Ctl_ColorCheck>(frm, "chkKeijoFl").Checked);
                Assert.Equal("リース商会", Get<Control>(frm, "txtSirskNm1").Text);
                Assert.Equal("0129", Get<Control>(frm, "txtTanCd").Text);            //仕入先の担当者
                Assert.Equal("佐藤", Get<Control>(frm, "txtGotantou").Text);
                Assert.Equal("外税(請求毎)", Get<Control>(frm, "cboTaxProcFl").Text);
                Assert.True(Get<Panel>(frm, "pnlHd").Enabled);
            }
        }

        [Fact]
        public void PurchaseOrderNumberFillsTheNewSlipFromTheOrder()
        {
            using (var frm = Open())
            {
                // No supplier is typed; the order number alone selects the supplier and moves to
                // Add_2, and staff comes from the order (0128) rather than the supplier.
                Enter(frm, "txtHtuNo", "H12901");
                Assert.Equal("Add_2", Get<FRM_D31_001.MyMode>(frm, "m_Mode").ToString());
                Assert.Equal("012T1", Get<Control>(frm, "txtSirskCd").Text);
                Assert.Equal("リース商会", Get<Control>(frm, "txtSirskNm1").Text);
                // Order TAX_PROC_FL 1 shows 外税(伝票毎), while the supplier defaults in the other test
                // give 外税(請求毎).
                Assert.Equal("外税(伝票毎)", Get<Control>(frm, "cboTaxProcFl").Text);
                Assert.Equal("0128", Get<Control>(frm, "txtTanCd").Text);            //発注の担当者
                Assert.Equal("発注", Get<Label>(frm, "lblTanRm").Text);
                Assert.Equal("鈴木", Get<Control>(frm, "txtGotantou").Text);
                Assert.Equal("大宮倉庫", Get<Control>(frm, "txtNounyuNm1").Text);
                Assert.Equal("さいたま市1-1", Get<Control>(frm, "txtAdr1").Text);
                Assert.Equal("至急", Get<Control>(frm, "txtTekiNm").Text);
                Assert.Equal("午前着", Get<Label>(frm, "lblMemo").Text);
                var sht = Get<FarPoint.Win.Spread.SheetView>(frm, "spdMeisai_Sheet1");
                Assert.Equal(3, sht.RowCount);                                       //合計行・消費税行を除く 2 行と入力行
                Assert.Equal("足場板", sht.Cells[0, (int)FRM_D31_001.e_iRow.iSHOMEI].Value);
                // The grid cell holds the decimal 2500, not the text "2,500".
                Assert.Equal(2500m, sht.Cells[1, (int)FRM_D31_001.e_iRow.iKINGAKU].Value);
                Assert.Equal("5,500", Get<Label>(frm, "lblGokeiKin").Text);
                Assert.False(Get<Ctl_GcColorNum>(frm, "txtZeiSum").ReadOnly);      //伝票外税: 外税計は訂正できる
            }
        }

        [Fact]
        public void ManualNumberingLeavesTheSlipNumberToType()
        {
            // SAIBANHOU 1 switches kind '1' to manual numbering, so no number is drawn and the box
            // stays open.
            Db.Exec("UPDATE C10_SAIBAN SET SAIBANHOU = 1 WHERE KAISYA_CD = @p0 AND SAIBAN_KBN = '1'", kai);
            using (var frm = Open())
            {
                Assert.Equal("", Get<Control>(frm, "txtDenNo").Text);
                Assert.True(Get<Control>(frm, "txtDenNo").Enabled);
                // The supplier is set without Enter so that only ErrCheck_Add_1 judges the empty
                // slip number.
                Get<Control>(frm, "txtSirskCd").Text = "012T1";
                object[] args = { null, "" };
                Assert.Equal(-255, Call(frm, "ErrCheck_Add_1", args));
                Assert.Equal("伝票Noを入力して下さい。", args[1]);
            }
        }

        [Fact]
        public void EditAndDeleteAskForASlipNumberAndClearTheShownSlip()
        {
            using (var frm = Open())
            {
                // Each pass starts with F7 and loads the order, so both F8 and F9 begin from a
                // filled new slip that must be cleared.
                foreach (var btn in new[] { frm.btnF8, frm.btnF9 })
                {
                    frm.btnF7.PerformClick();
                    Enter(frm, "txtHtuNo", "H12901");
                    btn.PerformClick();
                    Assert.Equal(btn == frm.btnF8 ? "修正" : "削除", Get<Label>(frm, "lblMode").Text);
                    foreach (var name in new[] { "txtGotantou", "txtNounyuNm1", "txtTekiNm", "lblTanRm", "lblMemo", "lblGokeiKin" })
                        Assert.Equal("", Get<Control>(frm, name).Text);
                    Assert.Equal(0, Get<FarPoint.Win.Spread.SheetView>(frm, "spdMeisai_Sheet1").RowCount);
                    Assert.Equal("", Get<Control>(frm, "txtDenNo").Text);
                    Assert.Equal("", Get<Control>(frm, "txtSirskCd").Text);
                    Assert.True(Get<Control>(frm, "txtDenNo").Enabled);
                    Assert.False(Get<Control>(frm, "txtSirskCd").Enabled);
                    // Focus moves to the slip-number box, the only key field left enabled.
                    Assert.True(Get<Control>(frm, "txtDenNo").ContainsFocus);
                }
            }
        }

        [Fact]
        public void HelpLineFollowsTheFieldAndTheGridColumn()
        {
            using (var frm = Open())
            {
                var lbl = Get<Label>(frm, "lblSetumei");
                Get<Control>(frm, "txtSirskCd").Focus();
                Application.DoEvents();
                Assert.Equal("【仕入先コード】新規時のみ必須項目です。伝票登録後の変更はできません", lbl.Text);
                // Arguments are the grid name, the row and the column index from e_iRow.
                Call(frm, "ShowSetumei", "spdMeisai", 0, (int)FRM_D31_001.e_iRow.iSURYO);
                Assert.Equal("【仕入数量】入力すると金額が自動的に再計算されます", lbl.Text);
                Call(frm, "ShowSetumei", "spdMeisai", 0, (int)FRM_D31_001.e_iRow.iSOUKOCD);
                // USE_SOUKO is Nasi here (set by the constructor's Dispose), so the warehouse
                // column has no help text.
                Assert.Equal("", lbl.Text);                                          //倉庫を使わない
                FK01.gunyUSE_SOUKO = FKDef.genmKyokaKbn.Ari;
                Call(frm, "ShowSetumei", "spdMeisai", 0, (int)FRM_D31_001.e_iRow.iSOUKOCD);
                Assert.StartsWith("【倉庫】", lbl.Text);
                Call(frm, "ShowSetumei", "spdMeisai", 0, (int)FRM_D31_001.e_iRow.iKAZEIKBN);
                Assert.StartsWith("【課税区分】", lbl.Text);
            }
        }

        [Fact]
        public void UnknownSupplierOrPurchaseOrderStopsTheKeyEntry()
        {
            using (var frm = Open())
            {
                Get<Control>(frm, "txtSirskCd").Text = "012XX";
                // Reused for both calls; args[0] receives the control that should take focus.
                object[] args = { null, "" };
                Assert.Equal(-255, Call(frm, "ErrCheck_Add_1", args));
                Assert.Equal("仕入先コード[012XX]は仕入先マスタに登録されていません。", args[1]);
                Assert.Same(Get<Control>(frm, "txtSirskCd"), args[0]);
                Get<Control>(frm, "txtHtuNo").Text = "H12999";
                // The supplier box still holds 012XX, yet the message and focus now name the order
                // number.
                Assert.Equal(-255, Call(frm, "ErrCheck_Add_1", args));
                Assert.Equal("発注No[H12999]の発注はありません。", args[1]);
                Assert.Same(Get<Control>(frm, "txtHtuNo"), args[0]);
                // After the failed checks the mode is still Add_1.
                Assert.Equal("Add_1", Get<FRM_D31_001.MyMode>(frm, "m_Mode").ToString());
            }
        }
    }
}
