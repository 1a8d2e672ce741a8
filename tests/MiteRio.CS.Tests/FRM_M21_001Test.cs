/*
 * Drives the subsidiary-class registration form through reflection on its non-public fields and
 * methods. The constructor resets codes starting T6 in nine master tables and seeds rows for each
 * list. It installs a WindowsForms synchronization context, starts a timer that records each
 * message box and answers OK, and then opens the form. Input edits a cell through the form's own
 * editor, TypeEnter types into an editor and presses Enter, and Save clicks F5 and pumps messages
 * until the background update ends. Rows and Row read codes from column 2 and names from column 3.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using ClosedXML.Excel;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    // 補助分類登録 (M21, 006 FRM_M21_001)
    public class FRM_M21_001Test : IDisposable
    {
        /// <summary>
        /// Covering public and non-public instance members lets one flag set serve every reflection
        /// helper.
        /// </summary>
        const BindingFlags F = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        readonly FRM_M21_001 frm;
        readonly List<string> msgs = new List<string>();
        readonly System.Windows.Forms.Timer tmr = new System.Windows.Forms.Timer { Interval = 50 };
        /// <summary>
        /// A SQL literal used as both registration and maintenance time for every seeded row.
        /// </summary>
        const string T = "'2026/12/01 09:00:00'";

        public FRM_M21_001Test()
        {
            Db.Start();
            foreach (var (tbl, cd) in new[] { ("M31_TOKSK_BNR", "TOKSK_BNR_CD"), ("M41_SIRSK_BNR", "SIRSK_BNR_CD"), ("M51_HIN_BNR", "HIN_BNR_CD"), ("M72_SEIBI_BNR", "SEIBI_BNR_CD"),
                                              ("M37_HAIHEN", "HAIHEN_CD"), ("M36_MIT_TEKIYO", "MITTEKI_CD"), ("M38_TEKIYOU", "TEKI_CD"), ("M39_TANI", "TANI_CD"), ("M27_KEISYO", "KEISYO_CD") })
            {
                Db.Exec($"DELETE FROM {tbl} WHERE {cd} LIKE 'T6%'");
                // Product classes and delivery types need extra key columns, so they get their own
                // inserts below.
                if (tbl == "M51_HIN_BNR" || tbl == "M37_HAIHEN") continue;
                // The name column is derived from the code column, for example TOKSK_BNR_CD gives
                // TOKSK_BNR_NM.
                Db.Exec($"INSERT INTO {tbl} (KAISYA_CD, {cd}, {cd.Replace("_CD", "_NM")}, TRK_YMD, MNT_YMD) VALUES (@p0, 'T6A', '{tbl}名', {T}, {T})", FK01.gstrKaiCd);
            }
            // The same code T6A appears twice, told apart by HAIHEN_FL 0 and 1, so it shows once
            // under delivery and once under return.
            Db.Exec($"INSERT INTO M37_HAIHEN (KAISYA_CD, HAIHEN_FL, HAIHEN_CD, HAIHEN_NM, TRK_YMD) VALUES (@p0, 0, 'T6A', '配達', {T}), (@p0, 1, 'T6A', '返却', {T})", FK01.gstrKaiCd);
            // Class 1 T6A is the parent of class 2 T6B, whose child is class 3 T6D. Class 2 T6C
            // hangs under a different parent, T6X.
            Db.Exec($"INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD1, HIN_BNR_CD2, HIN_BNR_CD, HIN_BNR_NM, TRK_YMD) VALUES " +
                    $"(@p0, '1', '', '', 'T6A', '足場', {T}), (@p0, '2', 'T6A', '', 'T6B', '単管', {T}), (@p0, '2', 'T6X', '', 'T6C', '別の親', {T}), (@p0, '3', 'T6A', 'T6B', 'T6D', '2m', {T})", FK01.gstrKaiCd);
            Db.Exec($"INSERT INTO M31_TOKSK_BNR (KAISYA_CD, TOKSK_BNR_CD, TOKSK_BNR_NM, TRK_YMD, CNTER) VALUES (@p0, 'T6B', '建設', {T}, 3)", FK01.gstrKaiCd);
            Db.Exec($"INSERT INTO M27_KEISYO (KAISYA_CD, KEISYO_CD, KEISYO_NM, TRK_YMD) VALUES (@p0, 'T6B', '殿', {T})", FK01.gstrKaiCd);
            // BackgroundWorker captures the current SynchronizationContext when it starts. With
            // this context, its completion callbacks are posted to the message loop that Save
            // pumps with DoEvents.
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            var tMsg = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
            tmr.Tick += (s, e) =>
            {
                // OpenForms is copied into a list before looping because closing a box changes the
                // collection; Cast here binds to FormsExt.Cast. Setting DialogResult on a modal
                // form closes it.
                foreach (Form f in new List<Form>(Application.OpenForms.Cast()))
                    if (f.GetType() == tMsg)
                    {
                        msgs.Add((string)tMsg.GetField("msgbox_text", F).GetValue(f));
                        f.DialogResult = DialogResult.OK;
                    }
            };
            tmr.Start();
            frm = new FRM_M21_001();
            frm.Show();
            // DoEvents lets the form process its pending startup messages before any test step
            // runs.
            Application.DoEvents();
        }

        public void Dispose()
        {
            tmr.Stop();
            frm.Dispose();
        }

        /// <summary>
        /// Get reads a field and Call invokes a method by name on the form under test. A wrong name
        /// makes GetField or GetMethod return null, and the call then fails with a
        /// NullReferenceException.
        /// </summary>
        T2 Get<T2>(string name) => (T2)typeof(FRM_M21_001).GetField(name, F).GetValue(frm);
        object Call(string name, params object[] args) => typeof(FRM_M21_001).GetMethod(name, F).Invoke(frm, args);
        /// <summary>
        /// The sheet is fetched from the form's m_sht field on every access, so it always reflects
        /// the form's current sheet.
        /// </summary>
        SheetView Sht => Get<SheetView>("m_sht");
        List<string> Rows()
        {
            var l = new List<string>();
            for (int r = 0; r < Sht.RowCount; r++) l.Add(Sht.Cells[r, 2].Text + ":" + Sht.Cells[r, 3].Text);
            // Only seeded or test-added codes and the blank new row (":") are kept, so any other
            // data in the tables cannot disturb the comparisons.
            return l.FindAll(s => s.StartsWith("T6") || s == ":");
        }
        void Input(int row, int col, string text)
        {
            // Opening the editor, setting its text and closing it with false takes the same path
            // as a user edit, rather than writing the cell directly.
            Call("ShowEditor", row, col);
            Get<Control>("m_curEditor").Text = text;
            Call("HideEditor", false);
        }
        void TypeEnter(string editor, string text)
        {
            Get<Control>(editor).Text = text;
            // OnKeyDown is protected, so it is invoked through reflection with the Enter key to
            // act as though the user pressed it.
            typeof(Control).GetMethod("OnKeyDown", F).Invoke(Get<Control>(editor), new object[] { new KeyEventArgs(Keys.Enter) });
        }
        void Save()
        {
            frm.btnF5.PerformClick();
            // Waits at most 200 rounds of 20 ms (about 4 s) while the update worker is busy or the
            // form is disabled, stopping early once both conditions clear.
            for (int i = 0; i < 200 && (Get<BackgroundWorker>("bgWorkerKousin").IsBusy || !frm.Enabled); i++)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Application.DoEvents();
        }
        int Row(string cd)
        {
            for (int r = 0; r < Sht.RowCount; r++) if (Sht.Cells[r, 2].Text == cd) return r;
            // -1 means the code is not on the sheet.
            return -1;
        }

        [Fact]
        public void ShowsEachList()
        {
            // exp lines up with rads by index. The null entries for classes 2 and 3 skip those
            // lists, which need parent codes before anything is shown.
            string[] exp = { "M31_TOKSK_BNR名", "M41_SIRSK_BNR名", "足場", null, null, "M72_SEIBI_BNR名", "配達", "返却", "M36_MIT_TEKIYO名", "M38_TEKIYOU名", "M39_TANI名", "M27_KEISYO名" };
            var rads = new[] { "radTkBnr", "radSkBnr", "radHnBnr1", "radHnBnr2", "radHnBnr3", "radSeibiBnr", "radHaitatu", "radHenkyaku", "radMitTekiyo", "radTekiyou", "radTani", "radKeisyo" };
            for (int i = 0; i < rads.Length; i++)
            {
                if (exp[i] == null) continue;
                Get<RadioButton>(rads[i]).Checked = true;
                Assert.Contains("T6A:" + exp[i], Rows());
                Assert.Equal("", Sht.Cells[Sht.RowCount - 1, 2].Text);            // 最後は新規の空行
            }
        }

        [Fact]
        public void AddsChangesDeletesHonorificsAndCustomerClasses()
        {
            foreach (var rad in new[] { "radKeisyo", "radTkBnr" })
            {
                Get<RadioButton>(rad).Checked = true;
                Input(Row("T6A"), 3, "変更後");
                // Setting the check value does not raise the cell's click handling. So the active
                // cell is moved there and CheckCellClicked is called directly, marking T6B for
                // deletion.
                Sht.Cells[Row("T6B"), 1].Value = true;
                Sht.SetActiveCell(Row("T6B"), 1);
                Call("CheckCellClicked");
                // Typing a code into the blank last row adds a fresh blank row, so the name goes
                // into the row that is now second from last.
                Input(Sht.RowCount - 1, 2, "T6N");
                Input(Sht.RowCount - 2, 3, "新規");
                Save();
                Assert.Empty(msgs);
                // After saving, T6A is renamed, T6B is gone, T6N has been added, and a blank row
                // comes last.
                Assert.Equal(new[] { "T6A:変更後", "T6N:新規", ":" }, Rows());               // 読み直した
                Assert.Equal("1", Sht.Cells[Row("T6A"), 7].Text);
            }
        }

        [Fact]
        public void ProductClasses2And3UnderTheirParents()
        {
            Get<RadioButton>("radHnBnr2").Checked = true;
            Get<Ctl_GcCdBox>("txtHinBnrCd1").Text = "T6A";
            Get<Button>("btnHyoji").PerformClick();
            Assert.Equal(new[] { "T6B:単管", ":" }, Rows());
            // Once the list is shown, the parent code box becomes read-only.
            Assert.True(Get<Ctl_GcCdBox>("txtHinBnrCd1").ReadOnly);
            // T6C already exists as a class 2 code under T6X, yet the test expects it to be saved
            // under T6A as well.
            Input(1, 2, "T6C");                                                       // 別の親の下にあるコード
            Input(1, 3, "単管2");
            Save();
            Assert.Empty(msgs);
            Assert.Equal(new[] { "T6B:単管", "T6C:単管2", ":" }, Rows());
            Get<RadioButton>("radHnBnr3").Checked = true;
            Get<Ctl_GcCdBox>("txtHinBnrCd1").Text = "T6A";
            Get<Button>("btnHyoji").PerformClick();
            // Class 3 needs both parents. With only the first one given, the form shows a message
            // instead of a list.
            Assert.Equal(new[] { FK01.gstrHIN_BNR2 + "を入力して下さい。" }, msgs);
            Get<Ctl_GcCdBox>("txtHinBnrCd2").Text = "T6B";
            Get<Button>("btnHyoji").PerformClick();
            Assert.Equal(new[] { "T6D:2m", ":" }, Rows());
            Input(1, 2, "T6E");
            Input(1, 3, "3m");
            Save();
            var ds = new System.Data.DataSet();
            FK01.gcnnMain.ExecuteAdapter("SELECT HIN_BNR_KBN, HIN_BNR_CD1, HIN_BNR_CD2 FROM M51_HIN_BNR WHERE HIN_BNR_CD = 'T6E'", ref ds, "");
            // The saved class 3 row carries the level and both parent codes taken from the boxes.
            Assert.Equal(new object[] { "3", "T6A", "T6B" }, ds.Tables[0].Rows[0].ItemArray);
        }

        [Fact]
        public void CodeTypedAfterClickingTheActiveBlankCellOfAnEmptyListIsSaved()
        {
            Get<RadioButton>("radHnBnr3").Checked = true;
            Get<Ctl_GcCdBox>("txtHinBnrCd1").Text = "T6A";
            // T6C has no class 3 children, so only the blank row is listed and it is already the
            // active cell.
            Get<Ctl_GcCdBox>("txtHinBnrCd2").Text = "T6C";                           // 商品分類3のない商品分類2
            Get<Button>("btnHyoji").PerformClick();
            Assert.Equal(new[] { ":" }, Rows());
            Spread.ClickCell(Get<FpSpread>("spdMaster"), 0, 2);    // 現在セルの空行のコード
            // Clicking a cell that is already active must still open the code editor.
            Assert.True(Get<Control>("txtItiranCd").Visible);
            TypeEnter("txtItiranCd", "T6F");
            TypeEnter("txtItiranNm", "5m");
            Save();
            Assert.Empty(msgs);
            var ds = new System.Data.DataSet();
            FK01.gcnnMain.ExecuteAdapter("SELECT HIN_BNR_NM, HIN_BNR_CD1, HIN_BNR_CD2 FROM M51_HIN_BNR WHERE HIN_BNR_KBN = '3' AND HIN_BNR_CD = 'T6F'", ref ds, "");
            Assert.Equal(new object[] { "5m", "T6A", "T6C" }, ds.Tables[0].Rows[0].ItemArray);
        }

        [Fact]
        public void ExistingNewCodeStopsSaveWithValidatorMessage()
        {
            Get<RadioButton>("radTkBnr").Checked = true;
            Input(Sht.RowCount - 1, 2, "T6A");
            Input(Sht.RowCount - 2, 3, "重複");
            Save();
            // The duplicate check stops the save and moves the current cell to the code column of
            // the new row.
            Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", msgs[0]);
            Assert.Equal(2, Get<int>("m_curCol"));
            Assert.Equal(Sht.RowCount - 2, Get<int>("m_curRow"));
        }

        [Fact]
        public void SavesDeliveryTypesWithTheBlankLastRow()
        {
            Get<RadioButton>("radHaitatu").Checked = true;
            Input(Sht.RowCount - 1, 2, "T6N");
            Input(Sht.RowCount - 2, 3, "午前");
            Save();
            Assert.Empty(msgs);
            Assert.Equal(new[] { "T6A:配達", "T6N:午前", ":" }, Rows());
        }

        [Fact]
        public void ExportsListToXlsx()
        {
            Get<RadioButton>("radKeisyo").Checked = true;
            string strFile = Path.Combine(FK01.gstrMyTmpDirNm, "t6_keisyo.xlsx"), strWk = FK01.gstrMyTmpDirNm + "\\M21_ListFmt.txt", strMsg = "";
            // The old file is removed first so the workbook read below can only come from this
            // run; File.Delete does not throw when the file is missing.
            File.Delete(strFile);
            // The work file, output file and message are passed in an array so the call can update
            // them, and 0 is expected back.
            var args = new object[] { strWk, strFile, strMsg };
            Assert.Equal(0, (int)Call("MakeExcelWkTxt", args));
            // The macro takes the work text file and writes the xlsx; a return of 0 is expected.
            Assert.Equal(0, Com08.COM08_RunMacro(FK01.gstrXlsDirNm, "\\FkHb_ListFmtMst.xlsm", "ListExport", strFile, ref strMsg, strWk));
            using (var wb = new XLWorkbook(strFile))
            {
                var ws = wb.Worksheet(1);
                Assert.Equal("コード", ws.Cell(1, 1).GetString());
                var rows = new List<string>();
                // Row 1 holds the headers, so data is read from row 2 through the last used row as
                // code:name.
                for (int r = 2; r <= ws.LastRowUsed().RowNumber(); r++) rows.Add(ws.Cell(r, 1).GetString() + ":" + ws.Cell(r, 2).GetString());
                Assert.Contains("T6A:M27_KEISYO名", rows);
            }
        }
    }
}
