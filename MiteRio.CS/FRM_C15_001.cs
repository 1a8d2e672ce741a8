/*
 * Shows and edits the staff-independent operating settings of program C15. A background worker
 * reads the C15_UNYO rows, and its completion handler puts each value on the grid rows whose key
 * column matches and on the accounting-link controls whose name, after its first three characters,
 * is the key. Grid values are edited through one of five overlay controls chosen per key; they
 * write into the hidden "new value" column and mark the row. F5 collects every grid row whose new
 * value differs from the read value, plus every accounting control whose value differs from the
 * one remembered at read time. It writes them all in one transaction on a second worker and, on
 * success, reads everything again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 運用設定 (program C15): 運用設定マスタ (C15_UNYO、PG_ID "C15"、全担当者共通の行) の値を、一覧 (spdMain・spdHyoji) の
    /// キーの行と会計連動の入力欄 (名前 txt/cbo の後がキー) に表示し (bgWorkerHyoji)、一覧のセルに重ねた入力欄
    /// (値の種類ごと) や会計連動の欄で変えた値を F5 で１トランザクションで書く (bgWorkerKousin、FK01_WriteUnyoInfo)。
    /// </summary>
    public partial class FRM_C15_001 : FRM_COM01_001
    {
        /// <summary>
        /// Serves as the PG_ID filter when reading and as the program id when writing, so reads and
        /// writes touch the same rows.
        /// </summary>
        private const string C_PG_ID = "C15";
        // 一覧の列: キー、項目名、設定値 (読んだ値)、設定値 (表示)、変更後の設定値、説明
        private const int C_COL_KEY = 0, C_COL_NM = 1, C_COL_VAL = 2, C_COL_DISP = 3, C_COL_NEW = 4, C_COL_SETUMEI = 5;

        /// <summary>
        /// Refilled on every read. UnyoRow copies KEY_NM, BIKOU_1 and BIKOU_2 from here, so a write
        /// keeps the existing name and remarks; a key with no row gets empty ones.
        /// </summary>
        private readonly Dictionary<string, DataRow> m_unyo = new Dictionary<string, DataRow>();   // 読んだ行 (キーごと)
        /// <summary>
        /// Each value is the control's value as it appeared right after the last read, in the same
        /// form KaikeiVal returns, so F5 can compare like with like.
        /// </summary>
        private readonly Dictionary<Control, string> m_kaikeiVal = new Dictionary<Control, string>(); // 会計連動の欄と読んだ値
        /// <summary>
        /// Written on the worker threads and read in the completion handlers on the UI thread; an
        /// empty string means success.
        /// </summary>
        private string m_strMsg = "";               // バックグラウンド処理のエラー (完了時に表示)
        /// <summary>
        /// Grid row the visible overlay belongs to; it is only meaningful while m_curEditor is not
        /// null.
        /// </summary>
        private int m_curRow = -1;
        /// <summary>
        /// Null means no overlay is open. HideEditor returns at once in that case, so the several
        /// paths that call it (LeaveCell, panel switch, F5, Enter) commit an edit only once.
        /// </summary>
        private Control m_curEditor;

        public FRM_C15_001()
        {
            InitializeComponent();
            bgWorkerHyoji.DoWork += bgWorkerHyoji_DoWork;
            bgWorkerHyoji.RunWorkerCompleted += bgWorkerHyoji_RunWorkerCompleted;
            bgWorkerKousin.DoWork += bgWorkerKousin_DoWork;
            bgWorkerKousin.RunWorkerCompleted += bgWorkerKousin_RunWorkerCompleted;
            // 分類のパネルは１つずつ出す
            foreach (Panel pnl in new[] { pnlDefault, pnlKaikei, pnlHyoji })
            {
                pnl.Dock = DockStyle.Fill;
                pnl.Visible = false;
            }
            spdMain.Dock = DockStyle.Fill;
            RadioButton1.CheckedChanged += (s, e) => { if (RadioButton1.Checked) ShowPanel(pnlDefault); };
            RadioButton2.CheckedChanged += (s, e) => { if (RadioButton2.Checked) ShowPanel(pnlKaikei); };
            RadioButton3.CheckedChanged += (s, e) => { if (RadioButton3.Checked) ShowPanel(pnlHyoji); };
            // Only the key, name, display and description columns are shown; the read-value and
            // new-value columns stay hidden.
            foreach (SheetView sv in new[] { spdMain_Sheet1, spdHyoji_Sheet1 })
                for (int c = 0; c < sv.ColumnCount; c++) sv.Columns[c].Visible = c == C_COL_KEY || c == C_COL_NM || c == C_COL_DISP || c == C_COL_SETUMEI;
            foreach (Control c in new Control[] { txtItiranDate, cboItiranCombo, txtItiranStr, txtItiranNum, txtItiranMstCd })
            {
                c.Visible = false;
                // Enter commits the overlay and returns focus to the grid. The other exits
                // (LeaveCell, panel switch) commit without moving focus.
                c.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) HideEditor(true); };
            }
            // Only spdMain gets overlay editing; spdHyoji rows are filled on read and compared at
            // F5 but have no editor wired here.
            spdMain.EnterCell += (s, e) => ShowEditor(e.Row, e.Column);
            spdMain.LeaveCell += (s, e) => HideEditor(false);
            // Runs after InitializeComponent, so every numeric or combo control at any depth under
            // pnlKaikei becomes a tracked setting.
            AddKaikeiCtl(pnlKaikei);
        }

        // 会計連動の入力欄 (txt/cbo の後の名前がキー) を集める
        private void AddKaikeiCtl(Control PI_Parent)
        {
            foreach (Control c in PI_Parent.Controls)
            {
                // Only these two control types are tracked. Recursion continues into every child,
                // including matched ones. Each tracked control's key is Name.Substring(3), so
                // "cboXYZ" maps to key "XYZ".
                if (c is Ctl_GcColorNum || c is Ctl_GcColorCombo) m_kaikeiVal[c] = "";
                AddKaikeiCtl(c);
            }
        }

        /// <summary>
        /// A combo yields its selected item's Tag, or "" when nothing is selected; other controls
        /// yield their trimmed text.
        /// </summary>
        private static string KaikeiVal(Control PI_Ctl) =>
            PI_Ctl is Ctl_GcColorCombo cbo ? Conversions.ToString(cbo.SelectedItem?.Tag ?? "") : PI_Ctl.Text.Trim();

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Setting Checked raises CheckedChanged only when the state changes, so the explicit
            // ShowPanel also covers the case where RadioButton1 was already checked.
            RadioButton1.Checked = true;
            ShowPanel(pnlDefault);
            Cursor = Cursors.WaitCursor;
            Ani_ProgressRev1.StartDsp();
            // The first read runs without disabling the form. Its completion handler decides
            // whether F5 is allowed.
            bgWorkerHyoji.RunWorkerAsync();
        }

        private void ShowPanel(Panel PI_Pnl)
        {
            // Commits any open overlay first, so an edit is not lost when its grid is hidden.
            HideEditor(false);
            foreach (Panel pnl in new[] { pnlDefault, pnlKaikei, pnlHyoji }) pnl.Visible = pnl == PI_Pnl;
            lblSetumei.Text = "";
        }

        // 表示: 運用設定 (PG_ID "C15"、担当者 '') を読む
        private void bgWorkerHyoji_DoWork(object sender, DoWorkEventArgs e)
        {
            var ds = new DataSet();
            // Cleared at the start of each read, so an error left by an earlier write cannot block
            // this read's completion.
            m_strMsg = "";
            if (FK01.gcnnMain.ExecuteAdapter("SELECT UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1, BIKOU_2 FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = @p1 AND TAN_CD = ''",
                                             ref ds, "C15", FK01.gstrKaiCd, C_PG_ID) < 0)
                m_strMsg = "運用設定マスタの読み込みに失敗しました。";
            else e.Result = ds.Tables["C15"];
        }

        // 読んだ値を一覧のキーの行と会計連動の欄に出す (行の無いキーは空)
        private void bgWorkerHyoji_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            Enabled = true;
            Cursor = Cursors.Default;
            Ani_ProgressRev1.EndDsp();
            // F5 stays disabled after a failed read, so the empty read columns are never written
            // back.
            btnF5.Enabled = m_strMsg == "" && e.Error == null;
            if (!btnF5.Enabled)
            {
                MessageBox.Show(e.Error?.Message ?? m_strMsg, "運用設定", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            m_unyo.Clear();
            // Keys are trimmed; if two rows trim to the same key, the last one read is kept.
            foreach (DataRow dr in ((DataTable)e.Result).Rows) m_unyo[Conversions.ToString(dr["UNYO_KEY"]).Trim()] = dr;
            foreach (SheetView sv in new[] { spdMain_Sheet1, spdHyoji_Sheet1 })
                for (int r = 0; r < sv.RowCount; r++)
                {
                    // A grid key with no row gets empty name, value and description. Such a row
                    // only counts as changed at F5 once a non-empty value is entered.
                    m_unyo.TryGetValue(sv.Cells[r, C_COL_KEY].Text, out DataRow dr);
                    string strVal = dr == null ? "" : Conversions.ToString(dr["UNYO_VAL"]).Trim();
                    sv.Cells[r, C_COL_NM].Text = dr == null ? "" : Conversions.ToString(dr["KEY_NM"]).Trim();
                    // Read and new columns start out equal; a row becomes changed only when
                    // HideEditor stores a different value.
                    sv.Cells[r, C_COL_VAL].Text = sv.Cells[r, C_COL_NEW].Text = strVal;
                    sv.Cells[r, C_COL_DISP].Text = DispText(sv.Cells[r, C_COL_KEY].Text, strVal);
                    sv.Cells[r, C_COL_SETUMEI].Text = dr == null ? "" : Conversions.ToString(dr["BIKOU_1"]).Trim();
                    // All cells are locked, so values can only change through the overlays.
                    sv.Cells[r, 0, r, sv.ColumnCount - 1].Locked = true;
                    // Clears change marks left from before a reread.
                    sv.RowHeader.Rows[r].BackColor = System.Drawing.Color.Empty;
                }
            // The keys are copied first because the loop assigns m_kaikeiVal[c], which would
            // otherwise modify the dictionary while it is being enumerated.
            foreach (Control c in new List<Control>(m_kaikeiVal.Keys))
            {
                m_unyo.TryGetValue(c.Name.Substring(3), out DataRow dr);
                string strVal = dr == null ? "" : Conversions.ToString(dr["UNYO_VAL"]).Trim();
                if (c is Ctl_GcColorCombo cbo)
                {
                    // When FK04_GetComboSelectIndex returns a negative result the selection is
                    // cleared, and KaikeiVal then reads "".
                    if (FK04.FK04_GetComboSelectIndex(cbo, strVal, true, -1, 0) < 0) cbo.SelectedIndex = -1;
                }
                else ((Ctl_GcColorNum)c).Value = strVal == "" ? (decimal?)null : (decimal)Microsoft.VisualBasic.Conversion.Val(strVal);
                // Stores the value in the form the control now shows, so a value it reshapes
                // ("12abc" shown as 12) does not count as a change at F5 unless the user edits it.
                m_kaikeiVal[c] = KaikeiVal(c);
            }
        }

        // ---- 一覧の入力欄 ----

        // 選んで入れるキーの選択肢 (値, 名称)。無ければ null
        private static List<MstDef.gtypValNm> GetList(string PI_Key)
        {
            // Exact keys are checked before the name patterns; both tax-calculation keys share one
            // list.
            switch (PI_Key)
            {
                case "ZEI_KEISAN_TOKSK":
                case "ZEI_KEISAN_SIRSK": return L(0, "請求時外税", 1, "行毎外税", 2, "税計算なし");     // FKDef.genmZeiKeisan
                case "INP_TAN_KBN": return L(0, "ログオン担当者", 1, "取引先の担当者");                 // FKDef.genmInpTanKbn
                case "SYUKKA_URI_YMD": return L(0, "開始日", 1, "配達日");
                case "KNSK_INIT_JIGYOU": return L(0, "指定しない", 1, "ログイン事業所");                // FKDef.genmKnskInitJigyou
                case "GENKA_HOU": return MDL_M52_Main.m_listGenkaHou;
                case "TANA_HOU": return MDL_M52_Main.m_listTanaHou;
                case "HOSYO_SEQ_KBN_INI": return MDL_M32_Main.m_listHosyoSeqFl;
            }
            // 使用する・しない (FKDef.genmKyokaKbn)
            if (PI_Key.StartsWith("USE_") || PI_Key.StartsWith("CHECK_") || PI_Key.EndsWith("KYOKA_KBN") || PI_Key.EndsWith("_BLANK") || PI_Key.EndsWith("_AUTO"))
                return L(0, "しない", 1, "する");
            return null;
        }

        private static List<MstDef.gtypValNm> L(params object[] p)
        {
            var lst = new List<MstDef.gtypValNm>();
            // Arguments must come in value, name pairs, with each name a string.
            for (int i = 0; i < p.Length; i += 2) lst.Add(new MstDef.gtypValNm(p[i], (string)p[i + 1]));
            return lst;
        }

        // キーの値の種類の入力欄: リスト、日付、商品コード、数値、文字
        private Control GetEditor(string PI_Key)
        {
            // The order matters: a list key takes the combo before any pattern is checked, so
            // "USE_X_YMD" is edited with the combo, not the date box.
            if (GetList(PI_Key) != null) return cboItiranCombo;
            if (PI_Key.Contains("_YMD")) return txtItiranDate;
            if (PI_Key.EndsWith("_HIN_CD")) return txtItiranMstCd;
            // For example, "X_MAX" and "X_LINE_NO" get the numeric box; anything not matched falls
            // back to plain text.
            if (PI_Key.EndsWith("_SYOSU_DISP") || PI_Key.EndsWith("_LINE_NO") || PI_Key.EndsWith("_TOP") || PI_Key.EndsWith("_MIN") || PI_Key.EndsWith("_MAX"))
                return txtItiranNum;
            return txtItiranStr;
        }

        private static string DispText(string PI_Key, string PI_Val)
        {
            var lst = GetList(PI_Key);
            // An empty value displays as empty even for list keys; otherwise a list key shows the
            // name MstDef.GetValListNm finds for the value.
            return lst == null || PI_Val == "" ? PI_Val : MstDef.GetValListNm(ref lst, PI_Val);
        }

        // 設定値のセルに値の種類の入力欄を重ね、説明を出す
        private void ShowEditor(int PI_Row, int PI_Col)
        {
            SheetView sv = spdMain_Sheet1;
            // Row indexes outside the sheet are ignored.
            if (PI_Row < 0 || PI_Row >= sv.RowCount) return;
            // The description is shown for any column, but the overlay only opens on the display
            // column.
            lblSetumei.Text = sv.Cells[PI_Row, C_COL_SETUMEI].Text;
            if (PI_Col != C_COL_DISP) return;
            // The overlay starts from the pending new value rather than the read value, so
            // re-entering a cell continues an earlier edit.
            string strKey = sv.Cells[PI_Row, C_COL_KEY].Text, strVal = sv.Cells[PI_Row, C_COL_NEW].Text;
            // When the rectangle is empty no overlay opens and m_curRow keeps its previous row.
            System.Drawing.Rectangle rc = spdMain.GetCellRectangle(0, 0, PI_Row, PI_Col);
            if (rc.IsEmpty) return;
            m_curRow = PI_Row;
            m_curEditor = GetEditor(strKey);
            if (m_curEditor == cboItiranCombo)
            {
                // The combo is rebuilt on every entry because all list keys share the one
                // cboItiranCombo.
                cboItiranCombo.Items.Clear();
                foreach (var v in GetList(strKey)) cboItiranCombo.AddList(v.NM, v.VAL);
                if (FK04.FK04_GetComboSelectIndex(cboItiranCombo, strVal, true, -1, 0) < 0) cboItiranCombo.SelectedIndex = -1;
            }
            else if (m_curEditor == txtItiranDate) txtItiranDate.Value = DateTime.TryParseExact(strVal, new[] { "yyyy/MM/dd", "yyyyMMdd" }, null, System.Globalization.DateTimeStyles.None, out DateTime d) ? d : (DateTime?)null;
            else m_curEditor.Text = strVal;
            // GetCellRectangle is relative to the spread, so offsetting by its Location places the
            // overlay over the cell in the parent's coordinates.
            rc.Offset(spdMain.Location);
            m_curEditor.Bounds = rc;
            m_curEditor.Visible = true;
            m_curEditor.BringToFront();
            ActiveControl = m_curEditor;
        }

        // 入力欄の値を変更後の設定値へ (変われば変更行にする)
        private void HideEditor(bool PI_SpdFocus)
        {
            if (m_curEditor == null) return;
            Control ed = m_curEditor;
            // Cleared before anything else, so focus or visibility events raised below that call
            // HideEditor again return at once.
            m_curEditor = null;
            ed.Visible = false;
            SheetView sv = spdMain_Sheet1;
            string strVal = ed == cboItiranCombo ? Conversions.ToString(cboItiranCombo.SelectedItem?.Tag ?? "")
                          : ed == txtItiranDate ? (txtItiranDate.Value?.ToString("yyyy/MM/dd") ?? "") : ed.Text.Trim();
            // Only a real difference updates the row and colours its header. The colour stays even
            // if a later edit restores the read value, but F5 compares text and would skip that
            // row.
            if (strVal != sv.Cells[m_curRow, C_COL_NEW].Text)
            {
                sv.Cells[m_curRow, C_COL_NEW].Text = strVal;
                sv.Cells[m_curRow, C_COL_DISP].Text = DispText(sv.Cells[m_curRow, C_COL_KEY].Text, strVal);
                sv.RowHeader.Rows[m_curRow].BackColor = FK01.gcolorChangeRow;
            }
            if (PI_SpdFocus) ActiveControl = spdMain;
        }

        // ---- 更新 ----

        // F5: 変えた値 (キー、値、項目名、説明、備考2) を集め、バックグラウンドで書く
        protected override void SubF5Syori()
        {
            // Commits an open overlay so its value is included in the list.
            HideEditor(true);
            var lst = new List<string[]>();
            foreach (SheetView sv in new[] { spdMain_Sheet1, spdHyoji_Sheet1 })
                for (int r = 0; r < sv.RowCount; r++)
                    if (sv.Cells[r, C_COL_NEW].Text != sv.Cells[r, C_COL_VAL].Text)
                        lst.Add(UnyoRow(sv.Cells[r, C_COL_KEY].Text, sv.Cells[r, C_COL_NEW].Text));
            foreach (var kv in m_kaikeiVal)
                if (KaikeiVal(kv.Key) != kv.Value) lst.Add(UnyoRow(kv.Key.Name.Substring(3), KaikeiVal(kv.Key)));
            // With nothing changed, no transaction starts and no message is shown.
            if (lst.Count == 0) return;
            // The form stays disabled until a completion handler re-enables it, so values cannot
            // change during the write.
            Enabled = false;
            Cursor = Cursors.WaitCursor;
            Ani_ProgressRev1.StartDsp();
            bgWorkerKousin.RunWorkerAsync(lst);
        }

        private string[] UnyoRow(string PI_Key, string PI_Val)
        {
            m_unyo.TryGetValue(PI_Key, out DataRow dr);
            Func<string, string> f = col => dr == null ? "" : Conversions.ToString(dr[col]).Trim();
            // Order is key, value, name, BIKOU_1, BIKOU_2; the write passes v[3], v[4], v[2] for
            // the remark and name arguments.
            return new[] { PI_Key, PI_Val, f("KEY_NM"), f("BIKOU_1"), f("BIKOU_2") };
        }

        private void bgWorkerKousin_DoWork(object sender, DoWorkEventArgs e)
        {
            string strMsg = "";
            // True only between a successful BeginTrans and Commit, so finally rolls back after a
            // failed write or an exception but never after a commit.
            bool blnTrn = false;
            try
            {
                if (FK01.gcnnMain.BeginTrans() != Com01Def.Com01Err.Success)
                {
                    strMsg = "トランザクションの開始に失敗しました。";
                    // The return still runs finally, which copies this message into m_strMsg.
                    return;
                }
                blnTrn = true;
                foreach (string[] v in (List<string[]>)e.Argument)
                    if (FK01.FK01_WriteUnyoInfo(C_PG_ID, "", v[0], v[1], ref strMsg, true, false, v[3], v[4], v[2]) < 0) return;
                FK01.gcnnMain.Commit();
                blnTrn = false;
            }
            catch (Exception ex)
            {
                strMsg = ex.Message;
            }
            finally
            {
                if (blnTrn) FK01.gcnnMain.RollBack();
                // Assigned in finally so every path, including the early returns, reports its
                // outcome.
                m_strMsg = strMsg;
            }
        }

        // 書けたらそう伝えて読み直す
        private void bgWorkerKousin_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            Enabled = true;
            Cursor = Cursors.Default;
            Ani_ProgressRev1.EndDsp();
            // On failure the entered values and change marks stay, so F5 can be pressed again.
            if (m_strMsg != "")
            {
                MessageBox.Show(m_strMsg, "運用設定", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            MessageBox.Show("運用設定を更新しました。", "運用設定", MessageBoxButtons.OK, MessageBoxIcon.Information);
            // Reading again makes the read and new columns equal and clears the change marks; that
            // read's completion re-enables the form.
            Enabled = false;
            Cursor = Cursors.WaitCursor;
            Ani_ProgressRev1.StartDsp();
            bgWorkerHyoji.RunWorkerAsync();
        }
    }
}
