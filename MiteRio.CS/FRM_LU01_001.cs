/*
 * Builds a sales list screen entirely in code: a top panel of filter inputs (date range, three
 * sort-key combos, a comma-separated list of display fields, and tax and reconciliation options)
 * sits above a spreadsheet. On F5, SubF5Syori copies every input into Mdl.m_Joken and calls
 * MDL_LU01_001.GetData for a DataSet. It then creates one sheet column for each display-field
 * definition and fills the cells from the first table. Because m_Joken is reached through the
 * MDL_LU01_Main type, its state outlives each call, so Initialize runs before any field is set.
 * Errors and the no-data case end in a single message box shown from the finally block.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using Mdl = MiteRio.MDL_LU01_Main;

namespace MiteRio
{
    /// <summary>売上一覧表: 売上日の期間、並び (3 キー)、表示項目、税と消込の条件で売上明細を一覧する (F5)。</summary>
    public class FRM_LU01_001 : FRM_COM01_001
    {
        private const string C_TITLE = "売上一覧表";
        /// <summary>
        /// Sort-key choices. The leading empty string means "no key" and is offered only in combos
        /// 2 and 3, because combo 1 skips the first entry.
        /// </summary>
        private static readonly string[] C_KEYS = { "", "得意先", "現場", "倉庫", "商品", "売上日", "売上年月", "請求締日", "伝票No", "受注No", "配達日",
                                                    "期間FROM", "期間TO", "種別", "配達区分", "検収No", "整備売上No", "返却日", "商品カナ名", "商品分類全て",
                                                    "担当者", "事業所", "入金ｸﾞﾙｰﾌﾟ", "税区分", "税率", "仕入先" };

        internal Ctl_GcColorDate txtDenYmdFr, txtDenYmdTo;
        /// <summary>
        /// Four slots, but only indices 1 to 3 are created, so index 0 stays null; this keeps each
        /// combo's index equal to its key number in m_Joken.Key[i].
        /// </summary>
        internal ComboBox[] cboKey = new ComboBox[4];
        internal TextBox txtHyoji;
        internal Ctl_ColorCheck chkZeiKomi, chkKesiAll, chkKesiZan;
        internal Ctl_ColorRadio radZeiDen, radZeiGyou;
        internal FpSpread spdList;
        internal SheetView spdList_Sheet1;

        public FRM_LU01_001()
        {
            lblFrmTitle.Text = C_TITLE;
            Text = C_TITLE;
            Name = "FRM_LU01_001";
            ClientSize = new Size(1000, 620);
            var pnl = new Panel { Dock = DockStyle.Top, Height = 124 };
            // Local helper that builds the green caption label at a given position; its fixed
            // 22-pixel height matches the input rows beside it.
            Label Title(string t, int x, int y) => new Label { Text = t, Location = new Point(x, y), Size = new Size(80, 22), TextAlign = ContentAlignment.MiddleCenter, BackColor = Color.FromArgb(153, 221, 187) };
            txtDenYmdFr = new Ctl_GcColorDate { Location = new Point(96, 8), Size = new Size(110, 22) };
            txtDenYmdTo = new Ctl_GcColorDate { Location = new Point(232, 8), Size = new Size(110, 22) };
            pnl.Controls.AddRange(new Control[] { Title("売上日", 12, 8), txtDenYmdFr, new Label { Text = "～", Location = new Point(210, 12), AutoSize = true }, txtDenYmdTo, Title("並び", 12, 36) });
            for (int i = 1; i <= 3; i++)
            {
                // Combos are placed 130 px apart: key 1 at x 96, key 2 at x 226, key 3 at x 356.
                cboKey[i] = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(96 + (i - 1) * 130, 36), Width = 120 };
                // キー 1 に空白は出さない
                cboKey[i].Items.AddRange(C_KEYS.Skip(i == 1 ? 1 : 0).Cast<object>().ToArray());
                pnl.Controls.Add(cboKey[i]);
            }
            // The default sort is customer, then sales date. Index 0 on key 3 selects the empty
            // entry, meaning no third key.
            cboKey[1].SelectedItem = "得意先";
            cboKey[2].SelectedItem = "売上日";
            cboKey[3].SelectedIndex = 0;
            // Default display fields. Each comma-separated name becomes one column, in the same
            // order, through MakeCellDef in SubF5Syori.
            txtHyoji = new TextBox { Location = new Point(96, 64), Width = 880, Text = "売上日,伝票No,得意先略名,現場略名,品名,数量,単価,金額,税区分" };
            chkZeiKomi = new Ctl_ColorCheck { Text = "税込金額", Location = new Point(96, 94), AutoSize = true };
            radZeiDen = new Ctl_ColorRadio { Text = "税は伝票単位", Location = new Point(200, 94), AutoSize = true, Checked = true };
            radZeiGyou = new Ctl_ColorRadio { Text = "税は行単位", Location = new Point(320, 94), AutoSize = true };
            chkKesiAll = new Ctl_ColorCheck { Text = "消込済", Location = new Point(460, 94), AutoSize = true, Checked = true };
            chkKesiZan = new Ctl_ColorCheck { Text = "未消込", Location = new Point(540, 94), AutoSize = true, Checked = true };
            pnl.Controls.AddRange(new Control[] { Title("表示項目", 12, 64), txtHyoji, Title("条件", 12, 92), chkZeiKomi, radZeiDen, radZeiGyou, chkKesiAll, chkKesiZan });

            spdList = new FpSpread { Dock = DockStyle.Fill };
            spdList_Sheet1 = new SheetView { RowCount = 0, ColumnCount = 0 };
            spdList.Sheets.AddRange(new[] { spdList_Sheet1 });
            // The Fill spreadsheet is added before the Top-docked panel. WinForms docks controls
            // in reverse z-order, so the panel claims the top strip and the sheet takes the space
            // that remains.
            pnl1.Controls.Add(spdList);
            pnl1.Controls.Add(pnl);
            btnF5.Text = "表示";
        }

        /// <summary>表示: 条件の売上明細を表示項目の列で一覧する</summary>
        protected override void SubF5Syori()
        {
            // strMsg carries both errors and notices. The finally block shows it whenever it is
            // non-empty, so an early return with strMsg set still reports to the user.
            string strMsg = "";
            try
            {
                Cursor = Cursors.WaitCursor;
                // Clearing rows first means a failed or empty search leaves an empty sheet rather
                // than the previous results.
                spdList_Sheet1.RowCount = 0;
                spdList_Sheet1.ColumnCount = 0;     // 前回の列 (見出し・書式) を残さない
                Mdl.m_Joken.Initialize();
                // An empty date becomes "" rather than null; a chosen date becomes eight yyyyMMdd
                // digits.
                Mdl.m_Joken.DenYmdFr = txtDenYmdFr.Value?.ToString("yyyyMMdd") ?? "";
                Mdl.m_Joken.DenYmdTo = txtDenYmdTo.Value?.ToString("yyyyMMdd") ?? "";
                // A combo with nothing selected yields "" through the null-coalescing operator;
                // the cast works because every item added is a string.
                for (int i = 1; i <= 3; i++) Mdl.m_Joken.Key[i] = (string)cboKey[i].SelectedItem ?? "";
                Mdl.m_Joken.ZeiKomi = chkZeiKomi.Checked;
                // Only the per-row radio is tested; any other state falls back to per-slip tax.
                Mdl.m_Joken.ZeiSyutuHou = radZeiGyou.Checked ? FKDef.genmZeiSansyutu.Gyou : FKDef.genmZeiSansyutu.Den;
                Mdl.m_Joken.KesiAll = chkKesiAll.Checked;
                Mdl.m_Joken.KesiZan = chkKesiZan.Checked;
                // Each name is trimmed, so spaces after commas are harmless. Empty text, or a
                // trailing comma, still produces an empty id that is passed to MakeCellDef.
                foreach (string id in txtHyoji.Text.Split(','))
                    Mdl.m_Joken.Hyoji_1.Add(MDL_LU01_001.MakeCellDef(id.Trim()));

                var ds = new DataSet();
                // A negative result aborts the display; whatever GetData put into strMsg is shown
                // by the finally block.
                if (MDL_LU01_001.GetData(ref ds, ref strMsg) < 0) return;
                DataTable dt = ds.Tables[0];
                if (dt.Rows.Count == 0)
                {
                    strMsg = "該当するデータがありません。";
                    return;
                }

                var cols = Mdl.m_Joken.Hyoji_1;
                // The column count comes from the display definitions, not from the DataTable, so
                // a definition without a matching field still gets a captioned column.
                spdList_Sheet1.ColumnCount = cols.Count;
                spdList_Sheet1.RowCount = dt.Rows.Count;
                for (int c = 0; c < cols.Count; c++)
                {
                    var col = spdList_Sheet1.Columns[c];
                    col.Label = cols[c].JpnNm;
                    col.Width = cols[c].cellWidth;
                    // Every column is locked, so the list is read-only.
                    col.Locked = true;
                    // Kin amounts show no decimals, while Sur and Tnk use the display digits set
                    // in FK01. The two text kinds only change alignment, and any other kind keeps
                    // the default cell type.
                    switch (cols[c].cellType)
                    {
                        case MDL_LU01_001.enmCellType.Kin:
                            col.CellType = new CurrencyCellType { DecimalPlaces = 0, ShowSeparator = true, ShowCurrencySymbol = false };
                            break;
                        case MDL_LU01_001.enmCellType.Sur:
                            col.CellType = new CurrencyCellType { DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP, ShowSeparator = true, ShowCurrencySymbol = false };
                            break;
                        case MDL_LU01_001.enmCellType.Tnk:
                            col.CellType = new CurrencyCellType { DecimalPlaces = FK01.gKetaTANKA_SYOSU_DISP, ShowSeparator = true, ShowCurrencySymbol = false };
                            break;
                        case MDL_LU01_001.enmCellType.RightTxt:
                            col.HorizontalAlignment = CellHorizontalAlignment.Right;
                            break;
                        case MDL_LU01_001.enmCellType.CenterTxt:
                            col.HorizontalAlignment = CellHorizontalAlignment.Center;
                            break;
                    }
                    // A column whose field name is empty or absent from the result keeps its
                    // header but stays blank.
                    if (cols[c].fieldNm == "" || !dt.Columns.Contains(cols[c].fieldNm)) continue;
                    for (int r = 0; r < dt.Rows.Count; r++)
                    {
                        object v = dt.Rows[r][cols[c].fieldNm];
                        // Day values are formatted by Com06_DayFmt. A year-month value gets a
                        // slash after the year only when its trimmed text is exactly 6 characters
                        // (YYYYMM becomes YYYY/MM); other lengths are shown unchanged.
                        if (cols[c].format == MDL_LU01_001.enmOutFormat.day) v = Com06.Com06_DayFmt(v);
                        else if (cols[c].format == MDL_LU01_001.enmOutFormat.ym && v.ToString().Trim().Length == 6) v = v.ToString().Insert(4, "/");
                        spdList_Sheet1.Cells[r, c].Value = v;
                    }
                }
            }
            catch (Exception ex)
            {
                // The text is the exception message plus the name of the method that threw;
                // TargetSite can be null, and then only the message and blank lines appear.
                strMsg = ex.Message + "\r\n\r\n" + ex.TargetSite?.Name;
            }
            finally
            {
                // Runs on every path, including the early returns above, so the wait cursor is
                // always restored.
                Cursor = Cursors.Default;
                if (strMsg != "") MessageBox.Show(strMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }
}
