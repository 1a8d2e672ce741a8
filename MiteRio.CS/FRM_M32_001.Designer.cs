using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
namespace MiteRio
{
	public partial class FRM_M32_001 : FRM_COM01_001
	{
		//********************************************
		//スプレッドの定義
		//********************************************
		private int SetSpdDefine()
		{

			string strEM = "";

			int functionReturnValue = 0;

			functionReturnValue = -255;

			try
			{

				spdMaster.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always;

				FarPoint.Win.Spread.FpSpread objSpd = spdMaster;

				//セルの横罫線
				SpdComm.SetFocusIndicator(ref objSpd);

				//入力マップの変更（エンターキーで、右移動する）
				SpdComm.ChangeInputmap(ref objSpd);
				spdMaster.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None;
				spdMaster.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
				spdMaster.ActiveSheet.Models.Selection.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single;
				spdMaster.ActiveSheet.Models.Selection.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell;
				spdMaster.ActiveSheet.OperationMode = FarPoint.Win.Spread.OperationMode.Normal;

				//スタイルの登録
				if (SpdComm.AddNamedStyle_CheckBox(ref objSpd, C_STYLENAME_DELCHK, ref strEM, false, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) != 0)
				{
					return functionReturnValue;
				}
				if (SpdComm.AddNamedStyle_Text(ref objSpd, C_STYLENAME_TEXT, ref strEM, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center) != 0)
				{
					return functionReturnValue;
				}
				if (SpdComm.AddNamedStyle_Text(ref objSpd, C_STYLENAME_TEXT_RIGHT, ref strEM, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center) != 0)
				{
					return functionReturnValue;
				}
					if (SpdComm.AddNamedStyle_Currency(ref objSpd, C_STYLENAME_INTEGER, 0, 0, 999999999, true, ref strEM, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes) != 0)
					{
						return functionReturnValue;
					}

				//カラム数、行数の定義
				FarPoint.Win.Spread.SheetView objSheet = spdMaster.ActiveSheet;
				objSheet.ColumnCount = 107;
				objSheet.RowCount = 0;

				//カラムの定義
				objSheet.Columns[0].Visible = false;
				FarPoint.Win.Spread.Column w_cell;
				w_cell = objSheet.Columns[1];
				w_cell.Label = "削除";
				w_cell.Width = 40f;
				w_cell = objSheet.Columns[2];
				w_cell.Label = "ｺｰﾄﾞ";
				w_cell.Width = 110f;
				w_cell = objSheet.Columns[3];
				w_cell.Label = "名称１";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[4];
				w_cell.Label = "名称２";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[5];
				w_cell.Label = "敬称";
				w_cell.Width = 60f;
				w_cell = objSheet.Columns[6];
				w_cell.Label = "略名";
				w_cell.Width = 150f;
				w_cell = objSheet.Columns[7];
				w_cell.Label = "郵便番号";
				w_cell.Width = 70f;
				w_cell = objSheet.Columns[8];
				w_cell.Label = "住所１";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[9];
				w_cell.Label = "住所２";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[10];
				w_cell.Label = "電話番号";
				w_cell.Width = 170f;
				w_cell = objSheet.Columns[11];
				w_cell.Label = "FAX";
				w_cell.Width = 170f;
				w_cell = objSheet.Columns[12];
				w_cell.Label = "メール";
				w_cell.Width = 200f;
				w_cell = objSheet.Columns[13];
				w_cell.Label = "URL";
				w_cell.Width = 200f;
				w_cell = objSheet.Columns[14];
				w_cell.Label = "カナ";
				w_cell.Width = 180f;
				w_cell = objSheet.Columns[15];
				w_cell.Label = "備考";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[16];
				w_cell.Label = "備考2";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[17];
				w_cell.Label = "備考3";
				w_cell.Width = 290f;
				w_cell = objSheet.Columns[18];
				w_cell.Label = "先方担当者";
				w_cell.Width = 180f;
				objSheet.ColumnHeader.Cells[0, 21].ColumnSpan = 2;
				w_cell = objSheet.Columns[21];
				w_cell.Label = "営業担当";
				w_cell.Width = 60f;
				objSheet.Columns[22].Width = 100f;
				objSheet.Columns[23].Visible = false;
				w_cell = objSheet.Columns[24];
				w_cell.Label = "事業所";
				w_cell.Width = 100f;
				objSheet.Columns[25].Visible = false;
				w_cell = objSheet.Columns[26];
				w_cell.Label = "請求先として使用";
				w_cell.Width = 100f;
				w_cell = objSheet.Columns[27];
				w_cell.Label = "請求先";
				w_cell.Width = 80f;
				w_cell = objSheet.Columns[33];
				w_cell.Label = "入金ｸﾞﾙｰﾌﾟ";
				w_cell.Width = 110f;
				w_cell = objSheet.Columns[29];
				w_cell.Label = "締切形式";
				w_cell.Width = 120f;
				objSheet.Columns[28].Visible = false;
				objSheet.Columns[30].Visible = false;
				objSheet.Columns[31].Visible = false;
				objSheet.Columns[32].Visible = false;
				w_cell = objSheet.Columns[34];
				w_cell.Label = "月締\r\n回収方法";
				w_cell.Width = 75f;
				w_cell = objSheet.Columns[35];
				w_cell.Label = "都度\r\n回収方法";
				w_cell.Width = 75f;
				w_cell = objSheet.Columns[36];
				w_cell.Label = "中間決算\r\n回収方法";
				w_cell.Width = 75f;
				w_cell = objSheet.Columns[37];
				w_cell.Label = "本決算\r\n回収方法";
				w_cell.Width = 75f;
				objSheet.Columns[38].Visible = false;
				w_cell = objSheet.Columns[39];
				w_cell.Label = "請求書種類";
				w_cell.Width = 85f;
				objSheet.Columns[40].Visible = false;
				w_cell = objSheet.Columns[41];
				w_cell.Label = "金額端数区分";
				w_cell.Width = 95f;
				objSheet.Columns[42].Visible = false;
				w_cell = objSheet.Columns[43];
				w_cell.Label = "税処理区分";
				w_cell.Width = 110f;
				objSheet.Columns[44].Visible = false;
				w_cell = objSheet.Columns[45];
				w_cell.Label = "税端数区分";
				w_cell.Width = 90f;
				objSheet.Columns[46].Visible = false;
				w_cell = objSheet.Columns[47];
				w_cell.Label = "現掛区分";
				w_cell.Width = 100f;
				objSheet.Columns[48].Visible = false;
				w_cell = objSheet.Columns[49];
				w_cell.Label = "得意先種別";
				w_cell.Width = 95f;
				objSheet.Columns[50].Visible = false;
				objSheet.ColumnHeader.Cells[0, 51].VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom;
				w_cell = objSheet.Columns[51];
				w_cell.Label = "手数料\r\n負担区分";
				w_cell.Width = 85f;
				w_cell = objSheet.Columns[52];
				w_cell.Label = "手形ｻｲﾄ";
				w_cell.Width = 60f;
				objSheet.ColumnHeader.Cells[0, 53].ColumnSpan = 2;
				w_cell = objSheet.Columns[53];
				w_cell.Label = "取引口座";
				w_cell.Width = 80f;
				objSheet.Columns[54].Width = 220f;
				w_cell = objSheet.Columns[60];
				w_cell.Label = "振込依頼人名";
				w_cell.Width = 200f;
				w_cell = objSheet.Columns[61];
				w_cell.Label = "FB\r\n振替依頼";
				w_cell.Width = 70f;
				objSheet.Columns[62].Visible = false;
				w_cell = objSheet.Columns[63];
				w_cell.Label = "引落口座指定";
				w_cell.Width = 140f;
				w_cell = objSheet.Columns[64];
				w_cell.Label = "引落銀行\r\nｺｰﾄﾞ";
				w_cell.Width = 70f;
				w_cell = objSheet.Columns[65];
				w_cell.Label = "引落銀行名";
				w_cell.Width = 120f;
				w_cell = objSheet.Columns[66];
				w_cell.Label = "引落支店\r\nｺｰﾄﾞ";
				w_cell.Width = 70f;
				w_cell = objSheet.Columns[67];
				w_cell.Label = "引落支店名";
				w_cell.Width = 120f;
				objSheet.Columns[68].Visible = false;
				w_cell = objSheet.Columns[69];
				w_cell.Label = "引落口座\r\n種別";
				w_cell.Width = 70f;
				w_cell = objSheet.Columns[70];
				w_cell.Label = "引落口座\r\n番号";
				w_cell.Width = 70f;
				w_cell = objSheet.Columns[71];
				w_cell.Label = "引落口座名義";
				w_cell.Width = 180f;

				if (FK01.gunyFB_HIKI_NYUKIN_OPTION == FK01.EN_FB_HIKI_NYUKIN_OPTION.NO_USE)
				{
					objSheet.Columns[60].Visible = false;
					objSheet.Columns[61].Visible = false;
					objSheet.Columns[63].Visible = false;
					objSheet.Columns[64].Visible = false;
					objSheet.Columns[65].Visible = false;
					objSheet.Columns[66].Visible = false;
					objSheet.Columns[67].Visible = false;
					objSheet.Columns[69].Visible = false;
					objSheet.Columns[70].Visible = false;
					objSheet.Columns[71].Visible = false;
				}
				objSheet.ColumnHeader.Cells[0, 55].ColumnSpan = 2;
				w_cell = objSheet.Columns[55];
				w_cell.Label = "相殺仕入先";
				w_cell.Width = 110f;
				objSheet.Columns[56].Width = 140f;
				w_cell = objSheet.Columns[57];
				w_cell.Label = "弥生補助";
				w_cell.Width = 200f;
				objSheet.Columns[57].Visible = MDL_M32_Main.m_canUseYayoi;

				w_cell = objSheet.Columns[58];
				w_cell.Label = "奉行取引先";
				w_cell.Width = 130f;
				objSheet.Columns[58].Visible = MDL_M32_Main.m_canUseBugyo_i;

				w_cell = objSheet.Columns[59];
				w_cell.Label = "大蔵大臣補助";
				w_cell.Width = 100f;
				objSheet.Columns[59].Visible = MDL_M32_Main.m_canUseDaijin;
				w_cell = objSheet.Columns[72];
				w_cell.Label = "与信常備終了日";
				w_cell.Width = 110f;
				w_cell = objSheet.Columns[73];
				w_cell.Label = "与信常備限度額";
				w_cell.Width = 110f;
				w_cell = objSheet.Columns[74];
				w_cell.Label = "与信臨時終了日";
				w_cell.Width = 120f;
				w_cell = objSheet.Columns[75];
				w_cell.Label = "与信臨時限度額";
				w_cell.Width = 110f;
				objSheet.Columns[76].Visible = false;
				w_cell = objSheet.Columns[77];
				w_cell.Label = "保証請求区分";
				w_cell.Width = 100f;
				w_cell = objSheet.Columns[78];
				w_cell.Label = "保証日数";
				w_cell.Width = 60f;
				objSheet.Columns[79].Visible = false;
				w_cell = objSheet.Columns[80];
				w_cell.Label = "販売単価種類";
				w_cell.Width = 120f;
				w_cell = objSheet.Columns[81];
				w_cell.Label = "販売単価掛率";
				w_cell.Width = 70f;
				objSheet.Columns[82].Visible = false;
				w_cell = objSheet.Columns[83];
				w_cell.Label = "ﾚﾝﾀﾙ単価種類";
				w_cell.Width = 120f;
				w_cell = objSheet.Columns[84];
				w_cell.Label = "ﾚﾝﾀﾙ単価掛率";
				w_cell.Width = 70f;
				objSheet.Columns[85].Visible = false;
				w_cell = objSheet.Columns[86];
				w_cell.Label = "納品書種類";
				w_cell.Width = 135f;
				objSheet.Columns[87].Visible = false;
				w_cell = objSheet.Columns[88];
				w_cell.Label = "納品請求書種類";
				w_cell.Width = 135f;
				objSheet.Columns[89].Visible = false;
				w_cell = objSheet.Columns[90];
				w_cell.Label = "引取書種類";
				w_cell.Width = 135f;
				objSheet.Columns[91].Visible = false;
				w_cell = objSheet.Columns[92];
				w_cell.Label = "検収報告書種類";
				w_cell.Width = 135f;
				objSheet.ColumnHeader.Cells[0, 93].ColumnSpan = 2;
				w_cell = objSheet.Columns[93];
				w_cell.Label = "得意先分類";
				w_cell.Width = 60f;
				objSheet.Columns[94].Width = 150f;
				objSheet.ColumnHeader.Cells[0, 95].ColumnSpan = 5;
				w_cell = objSheet.Columns[95];
				w_cell.Label = "得意先区分1～5";
				w_cell.Width = 25f;
				objSheet.Columns[96].Width = 25f;
				objSheet.Columns[97].Width = 25f;
				objSheet.Columns[98].Width = 25f;
				objSheet.Columns[99].Width = 25f;
				objSheet.Columns[19].Visible = false;
				w_cell = objSheet.Columns[20];
				w_cell.Label = "使用区分";
				w_cell.Width = 100f;
				w_cell = objSheet.Columns[100];
				w_cell.Label = "最終請求締切日";
				w_cell.Width = 200f;
				w_cell = objSheet.Columns[101];
				w_cell.Label = "最終請求確定日";
				w_cell.Width = 200f;
				w_cell = objSheet.Columns[102];
				w_cell.Label = "登録日時";
				w_cell.Width = 140f;
				w_cell = objSheet.Columns[103];
				w_cell.Label = "更新日時";
				w_cell.Width = 140f;
				w_cell = objSheet.Columns[104];
				w_cell.Label = "入力担当者";
				w_cell.Width = 95f;
				w_cell = objSheet.Columns[105];
				w_cell.Label = "更新回数";
				w_cell.Width = 70f;
				objSheet.Columns[106].Visible = false;
				objSheet = null;

				//カラム定数の初期化（カラムを移動したらここの値を変更すること）
				m_chgCol = 0;
				m_delCol = 1;
				m_cdCol = 2;
				m_nmCol = 3;
				m_rmCol = 6;
				m_trkCol = 102;

				//最後まで処理が行けば、戻り値=0
				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				Debug.Assert(false, ex.Message);
				string strMsg = ex.Message;
				StackFrame objStFrm = new StackTrace().GetFrame(0);
				strEM = strMsg + "\r\n\r\n" + objStFrm.GetMethod().ReflectedType.ToString() + "\r\n" + objStFrm.GetMethod().Name;

			}
			finally
			{
				if (strEM != "")
				{
					MessageBox.Show(strEM, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			return functionReturnValue;
		}

		//********************************************
		//スプレッドのCellLock効かせてる時に、値見て外す処理
		//********************************************
		private int SetSpdCellLock(int PI_FirstRow, int PI_LastRow, ref string PO_ErrMsg)
		{

			int w_col;
			int w_col2;

			int functionReturnValue = 0;

			functionReturnValue = -255;

			try
			{

				PO_ErrMsg = "";

				FarPoint.Win.Spread.SheetView objSheet = spdMaster.ActiveSheet;

				//Editable_Skip 現在のﾌｧﾝｸｼｮﾝｷｰﾌﾟﾛﾊﾟﾃｨ参照
				//UnEditable_Skip 現在のﾌｧﾝｸｼｮﾝｷｰﾌﾟﾛﾊﾟﾃｨ参照

				//*************************
				//削除カラム
				//*************************
				if (MDL_M32_Main.m_kengenDel | spdMaster.ActiveSheet.Cells[PI_FirstRow, 102].Text == "")
				{
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, 1, PI_LastRow, 1, SpdComm.genmCellState.Editable_Skip);
					spdMaster.ActiveSheet.Cells[PI_FirstRow, 1, PI_LastRow, 1].Locked = false;
				}
				else
				{
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, 1, PI_LastRow, 1, SpdComm.genmCellState.UnEditable_Skip);
					spdMaster.ActiveSheet.Cells[PI_FirstRow, 1, PI_LastRow, 1].Locked = true;
				}
				if (MDL_M32_Main.m_kengenAdd & spdMaster.ActiveSheet.Cells[PI_FirstRow, 102].Text == "" | MDL_M32_Main.m_kengenEdt & spdMaster.ActiveSheet.Cells[PI_FirstRow, 102].Text != "")
				{
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, 2, PI_LastRow, spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.Editable_NoSkip);
					//新規で更新している場合は固定ｺｰﾄﾞは変更不可
					if (spdMaster.ActiveSheet.Cells[PI_FirstRow, 102].Text != "")
					{
						SpdComm.SetCellState(ref objSheet, PI_FirstRow, 2, PI_LastRow, 2, SpdComm.genmCellState.UnEditable_Skip);
					}

					//********
					//各ｽﾌﾟﾚｯﾄﾞ設定
					int w_startColumn = 22;
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, w_startColumn, PI_LastRow, w_startColumn, SpdComm.genmCellState.UnEditable_Skip);
					w_startColumn = 94;
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, w_startColumn, PI_LastRow, w_startColumn, SpdComm.genmCellState.UnEditable_Skip);
					w_startColumn = 54;
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, w_startColumn, PI_LastRow, w_startColumn, SpdComm.genmCellState.UnEditable_Skip);
					//相殺仕入先名は自動で入るので編集不可にする
					w_startColumn = 56;
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, w_startColumn, PI_LastRow, w_startColumn, SpdComm.genmCellState.UnEditable_Skip);
					//********

					//更新状況
					//登録時間、更新時間、担当者ｺｰﾄﾞ、更新回数
					w_col = 100;
					w_col2 = 105;
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, w_col, PI_LastRow, w_col2, SpdComm.genmCellState.UnEditable_Skip);

					//行毎にセルロック必要
					if (SetSpdCellLock_ByLine(PI_FirstRow, PI_LastRow, ref PO_ErrMsg) < 0)
					{
						return functionReturnValue;
					}

				}
				else
				{
					SpdComm.SetCellState(ref objSheet, PI_FirstRow, 1, PI_LastRow, spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip);
				}

				functionReturnValue = 0;

			}
			catch (Exception ex)
			{
				Debug.Assert(false, ex.Message);
				string strMsg = ex.Message;
				StackFrame objStFrm = new StackTrace().GetFrame(0);
				PO_ErrMsg = strMsg + "\r\n\r\n" + objStFrm.GetMethod().ReflectedType.ToString() + "\r\n" + objStFrm.GetMethod().Name;

			}

			return functionReturnValue;
		}


		//********************************************
		//スプレッドのCellLock値見て変更する処理
		//********************************************
		private int SetSpdCellLock_ByLine(int PI_FirstRow, int PI_LastRow, ref string PO_ErrMsg)
		{

			int functionReturnValue = 0;
			functionReturnValue = -255;

			List<Point> lockPointList = new List<Point>();
			List<Point> editPointList = new List<Point>();


			try
			{

				PO_ErrMsg = "";

				for (int i = PI_FirstRow; i <= PI_LastRow; i++)
				{
					//有効ﾌﾗｸﾞが０のときに入力可能となるカラムを入力不可にする
					if (Conversions.ToInteger(spdMaster.ActiveSheet.Cells[i, 25].Value) == 0)
					{
						//請求先
						editPointList.Add(new Point(27, i));
						//入金グループ
						lockPointList.Add(new Point(33, i));
						//締切形式
						lockPointList.Add(new Point(28, i));
						lockPointList.Add(new Point(29, i));
						lockPointList.Add(new Point(34, i));
						lockPointList.Add(new Point(35, i));
						lockPointList.Add(new Point(36, i));
						lockPointList.Add(new Point(37, i));
						lockPointList.Add(new Point(38, i));
						lockPointList.Add(new Point(39, i));
						lockPointList.Add(new Point(40, i));
						lockPointList.Add(new Point(41, i));
						lockPointList.Add(new Point(42, i));
						lockPointList.Add(new Point(43, i));
						lockPointList.Add(new Point(44, i));
						lockPointList.Add(new Point(45, i));
						lockPointList.Add(new Point(46, i));
						lockPointList.Add(new Point(47, i));
						lockPointList.Add(new Point(48, i));
						lockPointList.Add(new Point(49, i));
						lockPointList.Add(new Point(50, i));
						lockPointList.Add(new Point(51, i));
						lockPointList.Add(new Point(52, i));
						lockPointList.Add(new Point(53, i));
						lockPointList.Add(new Point(54, i));
						lockPointList.Add(new Point(55, i));
						lockPointList.Add(new Point(56, i));
						lockPointList.Add(new Point(57, i));
						lockPointList.Add(new Point(58, i));
						lockPointList.Add(new Point(59, i));
						lockPointList.Add(new Point(60, i));
						//FB振替依頼
						spdMaster.ActiveSheet.Cells[i, 61].Locked = true;
						lockPointList.Add(new Point(61, i));
						//引落口座
						lockPointList.Add(new Point(63, i));
						lockPointList.Add(new Point(64, i));
						lockPointList.Add(new Point(65, i));
						lockPointList.Add(new Point(66, i));
						lockPointList.Add(new Point(67, i));
						lockPointList.Add(new Point(68, i));
						lockPointList.Add(new Point(69, i));
						lockPointList.Add(new Point(70, i));
						lockPointList.Add(new Point(71, i));
						//与信
						lockPointList.Add(new Point(72, i));
						lockPointList.Add(new Point(73, i));
						lockPointList.Add(new Point(74, i));
						lockPointList.Add(new Point(75, i));
					}
					else
					{
						//入金グループ
						editPointList.Add(new Point(33, i));
						//締切形式
						editPointList.Add(new Point(28, i));
						editPointList.Add(new Point(29, i));
						editPointList.Add(new Point(34, i));
						editPointList.Add(new Point(35, i));
						editPointList.Add(new Point(36, i));
						editPointList.Add(new Point(37, i));
						editPointList.Add(new Point(38, i));
						editPointList.Add(new Point(39, i));
						editPointList.Add(new Point(40, i));
						editPointList.Add(new Point(41, i));
						editPointList.Add(new Point(42, i));
						editPointList.Add(new Point(43, i));
						editPointList.Add(new Point(44, i));
						editPointList.Add(new Point(45, i));
						editPointList.Add(new Point(46, i));
						editPointList.Add(new Point(47, i));
						editPointList.Add(new Point(48, i));
						editPointList.Add(new Point(49, i));
						editPointList.Add(new Point(50, i));
						editPointList.Add(new Point(51, i));
						editPointList.Add(new Point(52, i));
						editPointList.Add(new Point(53, i));
						editPointList.Add(new Point(55, i));
						editPointList.Add(new Point(57, i));
						editPointList.Add(new Point(58, i));
						editPointList.Add(new Point(59, i));
						//与信
						editPointList.Add(new Point(72, i));
						editPointList.Add(new Point(73, i));
						editPointList.Add(new Point(74, i));
						editPointList.Add(new Point(75, i));
						//振込依頼人名
						editPointList.Add(new Point(60, i));
						//FB振替依頼データ出力を入力可とする
						spdMaster.ActiveSheet.Cells[i, 61].Locked = false;
						editPointList.Add(new Point(61, i));
						//引落口座指定
						editPointList.Add(new Point(63, i));

						//引落口座を指定しない場合は引落銀行・口座を入力不可
						if (Conversions.ToInteger(spdMaster.ActiveSheet.Cells[i, 62].Value) == 0)
						{
							lockPointList.Add(new Point(64, i));
							lockPointList.Add(new Point(65, i));
							lockPointList.Add(new Point(66, i));
							lockPointList.Add(new Point(67, i));
							lockPointList.Add(new Point(68, i));
							lockPointList.Add(new Point(69, i));
							lockPointList.Add(new Point(70, i));
							lockPointList.Add(new Point(71, i));
						}
						else
						{
							editPointList.Add(new Point(64, i));
							editPointList.Add(new Point(65, i));
							editPointList.Add(new Point(66, i));
							editPointList.Add(new Point(67, i));
							editPointList.Add(new Point(68, i));
							editPointList.Add(new Point(69, i));
							editPointList.Add(new Point(70, i));
							editPointList.Add(new Point(71, i));
						}
						//請求先
						lockPointList.Add(new Point(27, i));
					}
				}

				FarPoint.Win.Spread.SheetView objSheet = spdMaster.ActiveSheet;

				//入力不可項目を入力
				foreach (var l_pPoint in lockPointList)
				{
					SpdComm.SetCellState(ref objSheet, l_pPoint.Y, l_pPoint.X, SpdComm.genmCellState.UnEditable_Skip);
				}
				foreach (var l_pPoint in editPointList)
				{
					SpdComm.SetCellState(ref objSheet, l_pPoint.Y, l_pPoint.X, SpdComm.genmCellState.Editable_NoSkip);
				}


				functionReturnValue = 0;
			}
			catch (Exception ex)
			{
				Debug.Assert(false, ex.Message);
				string strMsg = ex.Message;
				StackFrame objStFrm = new StackTrace().GetFrame(0);
				PO_ErrMsg = strMsg + "\r\n\r\n" + objStFrm.GetMethod().ReflectedType.ToString() + "\r\n" + objStFrm.GetMethod().Name;

			}

			return functionReturnValue;
		}

	}
}
