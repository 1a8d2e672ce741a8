/*
 * Loads a sales slip into the header controls and the detail spread for two entry paths.
 * SubModeEdit_2 shows an existing slip for edit or delete. SubModeCopyAdd_2 turns the slip held in
 * m_UriOld into a new slip for the customer and tax setting in MDL_Main.g_CopySetting. Both write
 * the header fields, rebuild the denku list and its default index, fill the spread with
 * SetSpdFromList, refresh totals and the external-tax sum, then call SetPrintCheck and
 * SubChangeMode. Each disables the form while it works and stops at the first failing step. Its
 * finally block re-enables the form, moves focus and shows any message left in L_Err.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {

        //値呼び出しの型パラメータをpublicからprivateに変更して警告対応
        private void SubModeEdit_2(
            MyMode PI_Mode,
            bool PI_GenkaEditOnly = false
        )
        {

            // Any step that fails can leave a message here. The finally block shows it only when
            // it is not empty, so a failing call that writes nothing ends the method with no
            // message.
            string L_Err = "";
            System.Windows.Forms.Control L_ERRctl = null;


            // Every early return inside this try still passes through finally, so the form is
            // re-enabled and focus is moved even when SubChangeMode(PI_Mode) at the end is never
            // reached.
            try
            {

                // The form stays disabled during loading so the user cannot act on a half-filled
                // screen; the finally block switches it back on.
                this.Enabled = false;

                HensuuClear_On_DataInput();
                m_UriOld.Initialize();

                m_bGenkaOnlyEdit = PI_GenkaEditOnly;

                // A delete, or an edit without the edit right, turns off value editing and all row
                // operations. A cost-only edit keeps EditValue as it is and turns off only row
                // add, insert, delete and move.
                if ((PI_Mode == MyMode.Edit_2 && !m_Kengen.Edit) ||
                    (PI_Mode == MyMode.Delete_2))
                {
                    //「修正」モード時に修正権限が無い場合、
                    //または、「削除」モードのいずれの場合も
                    //Enterキー・ダブルクリック・マウスクリックによる画面上の編集は非許可にしておく
                    m_GamenKyoka.EditValue = false;
                    m_GamenKyoka.RowAdd = false;
                    m_GamenKyoka.RowIns = false;
                    m_GamenKyoka.RowDel = false;
                    m_GamenKyoka.RowMov = false;
                }
                else if (m_bGenkaOnlyEdit)
                {
                    //売上原単位変更による得意先単位得意先参照価格の一括変更の場合、
                    //Enterキー・ダブルクリック・マウスクリックによる画面上の行追加・行挿入・行削除・行移動を非許可にしておく
                    m_GamenKyoka.RowAdd = false;
                    m_GamenKyoka.RowIns = false;
                    m_GamenKyoka.RowDel = false;
                    m_GamenKyoka.RowMov = false;
                }

                //ヘッダレコードの情報からのヘッダ項目の画面セット（共通処理部）
                if (ErrCheck_Edit_1(ref L_ERRctl, ref L_Err, false) != 0)
                {
                    // ErrCheck_Edit_1 gets L_ERRctl and L_Err by ref. If it sets them, finally
                    // focuses that control, provided it is enabled, and shows the message.
                    return;
                }

                // This method only disables these two boxes. It does not enable them again when
                // JDATA_NO is zero.
                if (m_Target.JDATA_NO != 0)
                {
                    //自動生成の受注伝票の場合は、画面表示のみの場合を除き
                    //配達日付および配達時間は変更不可能です。
                    txtHaitYmd.Enabled = false;
                    txtHaitTime.Enabled = false;
                }


                //計上済フラグ
                chkKeijoFl.Checked = (m_UriNew.KEIJO_FL != 0);
                //伝票日付
                txtDenYmd.Text = m_UriNew.DEN_YMD;
                //伝票日付が変更されたかのフラグを初期化しておきます。
                txtDenYmd.Modified = false;
                //締日
                txtSimeYmd.Text = Com06.Com06_99toDD(m_UriNew.SIME_YMD);
                //締日が変更されたかのフラグを初期化しておきます。
                txtSimeYmd.Modified = false;
                //現場コード
                txtGenbaCd.Text = m_UriNew.GENBA_CD;
                //現場コードが変更されたかのフラグを初期化しておきます。
                txtGenbaCd.Modified = false;
                //現場名称 1
                txtGenbaNm1.Text = m_UriNew.GENBA_NM1;
                //現場名称 ２
                txtGenbaNm2.Text = m_UriNew.GENBA_NM2;
                //郵便番号
                txtPostNo.Text = m_UriNew.POST_NO;
                //住所1
                txtAdr1.Text = m_UriNew.ADR1;
                //住所２
                txtAdr2.Text = m_UriNew.ADR2;
                //電話番号
                txtTelNo.Text = m_UriNew.TELNO;
                //配達日付
                txtHaitYmd.Text = m_UriNew.HAIT_YMD;
                //配達日付が変更されたかのフラグを初期化しておきます。
                txtHaitYmd.Modified = false;
                //配達時間
                txtHaitTime.Text = m_UriNew.HAIT_TIME;
                //配達時間が変更されたかのフラグを初期化しておきます。
                txtHaitTime.Modified = false;
                //担当者コード
                txtTanCd.Text = m_UriNew.TAN_CD.Trim();
                //担当者コードが変更されたかのフラグを初期化しておきます。
                txtTanCd.Modified = false;

                //担当者名称
                lblTanRm.Text = m_UriNew.TAN_RM.Trim();
                //事業所名称
                lblJigyouRm.Text = m_UriNew.JIGYOU_RM;

                // Looks up the staff code just placed in txtTanCd. Only a negative result stops
                // the load, and whatever message the call gives is not routed through L_Err. On
                // success the found record is kept in m_Tanto.
                if (FK02.FK02_Search_Tanto(txtTanCd.Text, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0)
                {
                    return;
                }
                m_Tanto = FK02.gusrFK02_Tanto;

                //保証請求書区分名称
                switch (m_Toksk.HOSYO_SEIQ_FL)
                {
                    // Takes the guarantee invoice wording from the customer record m_Toksk, not
                    // from the slip. Any value outside the three listed cases leaves the label
                    // blank.
                    case FKDef.genmHosyoSeqFl.Syu:
                        lblhosyoSeiqKbnNm.Text = "出庫時";
                        break;
                    case FKDef.genmHosyoSeqFl.Nyu:
                        lblhosyoSeiqKbnNm.Text = "入庫時";
                        break;
                    case FKDef.genmHosyoSeqFl.inValid:
                        lblhosyoSeiqKbnNm.Text = "無効";
                        break;
                    default:
                        lblhosyoSeiqKbnNm.Text = "";
                        break;
                }

                //後担当
                txtGotantou.Text = m_UriNew.GOTANTOU;

                //即伝フラグ
                switch (m_Mode)
                {
                    // This switch reads the m_Mode field, not PI_Mode. SubChangeMode(PI_Mode) is
                    // called only at the end of this method, so the field still holds the mode the
                    // screen had before this call.
                    case MyMode.Edit_1:
                    case MyMode.Edit_2:
                        chkSokudenNhn.Checked = false;
                        // The instant-delivery check box always starts unchecked. Its visibility
                        // depends on KEIZOKU_FL and, when KEIZOKU_FL is not 1, on the permission
                        // check against m_nKyokaKbn_NhnLst.
                        if (m_UriNew.KEIZOKU_FL == 1)
                        {
                            //継続入力時は非表示で固定。
                            chkSokudenNhn.Visible = false;
                        }
                        else
                        {
                            //継続入力時以外は、権限によって表示/非表示
                            chkSokudenNhn.Visible = FK01.FK01_Kengen_CanUse(m_nKyokaKbn_NhnLst);
                        }
                        break;
                    default:
                        chkSokudenNhn.Checked = false;
                        chkSokudenNhn.Visible = false;
                        break;
                }

                //得意先問合せ番号
                txtTokskTno.Text = m_UriNew.TOKSK_TNO;

                //件名
                txtKenmei.Text = m_UriNew.KENMEI;
                //摘要コード
                txtTekiCd.Text = m_UriNew.TEKI_CD;
                //摘要コードが変更されたかのフラグを初期化しておきます。
                txtTekiCd.Modified = false;
                //摘要名称
                txtTekiNm.Text = m_UriNew.TEKI_NM;
                //伝票メモ
                m_Target.MEMO = m_UriNew.MEMO;
                //メモ欄の表示（画面左下部のボタン）
                if (m_Target.MEMO.Trim() == "")
                {
                    // The memo button text and colour only tell whether the memo is blank after
                    // Trim. The full memo text is kept in m_Target.MEMO.
                    btnMemo.Text = "メモ 無";
                    btnMemo.BackColor = CtlDef.btnColorMemoOff;
                }
                else
                {
                    btnMemo.Text = "メモ 有";
                    btnMemo.BackColor = CtlDef.btnColorMemoOn;
                }
                //上記のメモを、改行文字等をスペースに変換した上で、
                //画面左下部のラベルに表示
                lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");

                //伝区の編集に必要な情報のセット（共通処理部）
                Ctl_GcColorCombo L_Cbo = cboEditor_Denku;
                // The filter is built from GENKAKE_FL cast to int. For a value of 1 it becomes
                // "(C06.GENKAKE_FL IN (1, 0))", so the list holds entries for that kind plus those
                // marked 0.
                int L_DenkuRtn = FK07.FK07_SetDenkuLst(
                    "5",
                    ref m_Denku,
                    ref L_Cbo,
                    ref L_Err,
                    1,
                    "(C06.GENKAKE_FL IN (" + ((int)m_Target.GENKAKE_FL).ToString() + ", 0))",
                    false
                    );
                // The combo goes in by ref through the local L_Cbo and is then written back to
                // cboEditor_Denku, so any replacement made by the call is kept.
                cboEditor_Denku = L_Cbo;
                // Only a negative return stops the load here, so zero and positive results both
                // count as success.
                if (L_DenkuRtn < 0)
                {
                    return;
                }

                //売上（数量マイナス売上）伝票の場合は「伝区」初期値を現金外売とする
                //それ以外の場合は外売とする
                switch (m_Target.GENKAKE_FL)
                {
                    // Sets the default denku for new rows: code "520" when GENKAKE_FL is Cash,
                    // otherwise "510". The index comes from the list just loaded into m_Denku, so
                    // this must run after FK07_SetDenkuLst.
                    case FKDef.genmGenKakeFl.Cash:
                        m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "520");
                        break;
                    default:
                        m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "510");
                        break;
                }


                //明細レコードの情報からの明細部（スプレッド）項目の画面セット
                if (SetSpdFromList(m_UriNew.Bd, ref L_Err) != 0)
                {
                    // A nonzero return from SetSpdFromList stops the load, with the message it
                    // wrote to L_Err.
                    return;
                }

                //外税計
                txtZeiSum.Value = 0m;
                // The sum starts at zero and unmodified. It is rebuilt further down only for
                // slip-level external tax.
                txtZeiSum.Modified = false;

                switch (m_Target.TAX_PROC_FL)
                {
                    // The external-tax total is shown for the three external-tax kinds and hidden
                    // for every other kind. In both branches it stays read-only.
                    case FKDef.genmTaxProcFl.DenSoto:
                    case FKDef.genmTaxProcFl.KadoMeisaiSoto:
                    case FKDef.genmTaxProcFl.DenMeisaiSoto:
                        lblZeiSum_Title.Text = "外税計";
                        lblZeiSum_Title.Visible = true;
                        txtZeiSum.ReadOnly = true;
                        txtZeiSum.Visible = true;
                        break;
                    default:
                        lblZeiSum_Title.Text = "";
                        lblZeiSum_Title.Visible = false;
                        txtZeiSum.ReadOnly = true;
                        txtZeiSum.Visible = false;
                        break;
                }

                // For this exact DEN_NO value the total label is not refreshed through
                // RefreshTotal. It gets the plain sum of IKKATUZEI over all detail rows instead,
                // so two rows of 100 and 250 show 350.
                if (m_UriNew.DEN_NO == 999999999)
                {
                    decimal L_Kin = decimal.Zero;
                    for (int L_i = 0; L_i <= m_UriNew.Bd.Count - 1; L_i++)
                    {
                        L_Kin += m_UriNew.Bd[L_i].IKKATUZEI;
                    }
                    SetNumericLabelText(lblGokeiKin, L_Kin);
                }
                else
                {
                    RefreshTotal(-1);
                }

                // Only DenSoto and DenMeisaiSoto take part here. KadoMeisaiSoto shows the total
                // box but is left at the zero set earlier.
                if (m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenSoto ||
                    m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenMeisaiSoto)
                {
                    //上の最初の方で、すべての伝票明細行の外税明細の一括コピーは実施。
                    //それに加えて、通常の伝票明細から上記の外税明細のコピーが行われているべきであるので、
                    //参照のためにコピーした外税明細をマージし、最終的な外税計を算出しておく。
                    if (m_TaxLineOldData.Count > 0)
                    {
                        // Rebuilds the sum from the saved tax lines. Lines of 80 and 20 give 100.
                        // Uwagaki_TotalByZeirit is called once for each line index as it goes.
                        txtZeiSum.Value = 0m;
                        for (int L_i = 0; L_i <= m_TaxLineOldData.Count - 1; L_i++)
                        {
                            txtZeiSum.Value += m_TaxLineOldData[L_i].IKKATUZEI;
                            Uwagaki_TotalByZeirit(L_i);
                        }

                        // The box is marked modified and its Validating handler is called
                        // directly, with a null event argument. This runs the same handling as a
                        // user edit, so that handler must accept a null argument.
                        txtZeiSum.Modified = true;
                        txtZeiSum_Validating(txtZeiSum, null);
                    }
                }

                //印字要否情報のセット
                SetPrintCheck();


                //入力モードのセット
                SubChangeMode(PI_Mode);

            }
            catch (Exception ex)
            {
                // Frame 0 of a new StackTrace is the current method, so the message names this
                // class and method after the exception text.
                System.Diagnostics.StackFrame MyStackTrace = new System.Diagnostics.StackTrace().GetFrame(0);
                L_Err = ex.Message + "\r\n\r\n" +
                    MyStackTrace.GetMethod().ReflectedType.ToString() + "\r\n" +
                    MyStackTrace.GetMethod().Name;
            }
            finally
            {
                this.Enabled = true;
                // Focus errors are swallowed here so that a failing Focus call can never stop the
                // message box below from appearing.
                try
                {
                    // Focus goes to the control that the error check reported, but only when it is
                    // enabled. Otherwise it moves to the next control inside pnlHd.
                    if (L_ERRctl != null && L_ERRctl.Enabled)
                    {
                        L_ERRctl.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }
                    L_ERRctl = null;
                }
                catch (Exception)
                {
                }

                if (L_Err != "")
                {
                    MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// Unlike SubModeEdit_2, this method tracks success in L_bSetSuccess. Any early return or
        /// exception puts the screen into InitErr mode and asks the user to reopen the screen.
        /// </summary>
        private void SubModeCopyAdd_2()
        {

            int L_iRtn;
            string L_Err = "";
            System.Windows.Forms.Control L_ERRctl = null;

            // Stays empty when slip numbers are typed in by hand, so txtDenNo is then shown blank.
            string L_DEN_NO = "";
            // Counts the freight-generated detail rows dropped from the copy. The count is passed
            // on to PullOutTaxInfoFromBdList_ForCopyAdd.
            int L_Denku_Delete = 0;
            // Set only by PullOutTaxInfoFromBdList_ForCopyAdd. It stays false when the other
            // branch recalculates amounts for a changed customer or tax setting.
            bool L_ZeiUmu = false;

            bool L_bSetSuccess = false;

            try
            {

                this.Enabled = false;

                HensuuClear_On_DataInput();


                //採番
                L_iRtn = FK01.FK01_GetSaiban(
                    false,
                    "5",
                    m_UriOld.DEN_YMD,
                    ref m_Saiban.SAIBANHOU,
                    ref m_Saiban.DATA_NO,
                    ref m_Saiban.DEN_NO,
                    ref L_Err,
                    ref m_Saiban.MIN_NO,
                    ref m_Saiban.MAX_NO
                );
                if (L_iRtn != 0)
                {
                    return;
                }
                if (m_Saiban.SAIBANHOU != FKDef.genmSaibanHou.Nyuryoku)
                {
                    L_DEN_NO = Convert.ToString(m_Saiban.DEN_NO);
                }


                //複写元情報の取得
                if (txtTokskCd.Text != MDL_Main.g_CopySetting.New_TOKSK_CD.Trim())
                {
                    //新旧間で得意先が異なる場合、現場情報は間違っているので削除
                    txtGenbaCd.Text = "";
                    txtGenbaCd.Modified = false;
                    txtGenbaNm1.Text = "";
                    txtGenbaNm2.Text = "";
                    txtPostNo.Text = "";
                    txtAdr1.Text = "";
                    txtAdr2.Text = "";
                    txtGenbaNm2.Text = "";
                }

                txtDenNo.Text = L_DEN_NO;
                txtDenNo.Modified = false;

                // Order, inspection and maintenance-sale numbers are links of the source slip and
                // are not carried into the copy.
                txtJyuNo.Text = "";
                txtJyuNo.Modified = false;

                txtKensyuNo.Text = "";
                txtKensyuNo.Modified = false;

                txtSeibiUriNo.Text = "";
                txtSeibiUriNo.Modified = false;

                //得意先コード・税処理区分まわり
                txtTokskCd.Text = MDL_Main.g_CopySetting.New_TOKSK_CD.Trim();
                txtTokskCd.Modified = false;

                txtTokskNm1.Text = MDL_Main.g_CopySetting.New_TOKSK_NM1.Trim();
                txtTokskNm2.Text = MDL_Main.g_CopySetting.New_TOKSK_NM2.Trim();

                // The tax setting is written to both the combo and m_Target before the customer
                // lookup. The Tudo check below reads m_Target.TAX_PROC_FL.
                SetSelectedIndex_CboTaxProcFl(MDL_Main.g_CopySetting.New_TAX_PROC_FL);
                m_Target.TAX_PROC_FL = MDL_Main.g_CopySetting.New_TAX_PROC_FL;

                //複写先得意先時点情報の取得
                L_iRtn = GetTokskStruct(MDL_Main.g_CopySetting.New_TOKSK_CD, "", MstDef.defFindSiyoKbn.SiyoOn);
                // A return of 15 gets a message saying the new customer was deleted or switched
                // off meanwhile. Any other nonzero return stops here with whatever GetTokskStruct
                // wrote, and L_Err itself is not set.
                if (L_iRtn != 0)
                {
                    if (L_iRtn == 15)
                    {
                        L_Err = "新伝票に指定された得意先コードは、他端末もしくは自端末で" + "\r\n" + "割り込み削除されたか、もしくは使用区分をOFFにされました。";
                    }
                    return;
                }
                // m_SimeYmdChkArgs is read right after the customer lookup. A Tudo billing type
                // combined with TAX_PROC_FL 0 is refused.
                if ((m_SimeYmdChkArgs.SIME_TYPE == FKDef.genmSimeType.Tudo) &&
                    (m_Target.TAX_PROC_FL == 0))
                {
                    L_Err = "都度請求の得意先（現場）の場合、請求時外税は指定できません。";
                    return;
                }

                // The screen is put in Add_1 mode before the slip data is copied. Add_2 is set
                // only after every field and row is loaded.
                SubChangeMode(MyMode.Add_1);

                //複写元情報を新規確定へとコピー
                m_UriNew = m_UriOld.Clone();

                //データＮＯ
                m_UriNew.DATA_NO = 0;
                //伝票番号
                m_UriNew.DEN_NO = 0;
                //受注伝票ＤＢの受注データＮｏ
                m_UriNew.JDATA_NO = 0;
                //受注番号（T_12501.JYU_NO と合わせておく。FkR02.vb の FKR02_Set_T_12501 を参照）
                m_UriNew.JYU_NO = "";
                //得意先原単位情報参照開始日
                m_UriNew.START_YMD = "";
                //得意先原単位情報参照変更日
                m_UriNew.HENK_YMD = "";
                //伝票継続フラグ
                m_UriNew.KEIZOKU_FL = 0;
                //得意先・現場・外税情報参照時点「伝票継続フラグ」初期値
                m_UriNew.KEIZOKU_INIT_FL = 0;
                //チェックフラグ
                m_UriNew.CHECK_FL = 0;
                //伝票フラグ
                m_UriNew.DEN_FL = 0;
                //得意先別月末締集計フラグ
                m_UriNew.TOKSK_KESSAN_FL = 0;
                //仮決算集計年月日
                m_UriNew.ARAI_KESSAN_SETL_YMD = "";
                //外部データインポートフラグ
                m_UriNew.IMPORT_FL = 0;
                //決算集計年月日
                m_UriNew.KESSAN_SETL_YMD = "";
                //納品フラグ
                m_UriNew.TENSO_FL = FKDef.genmTensoFl.Mi;
                //請求フラグ
                m_UriNew.SEIQ_FL = 0;
                //登録日付
                m_UriNew.TRK_YMD = "";
                //保守日付
                m_UriNew.MNT_YMD = "";
                //更新日付
                m_UriNew.CHG_YMD = "";
                //入力者
                m_UriNew.INPMAN = "";
                //カウンター
                m_UriNew.CNTER = -1;
                //受注伝票ＤＢの開始日時カウンター
                m_UriNew.JyuStartYmd = "";
                //受注伝票ＤＢのカウンター
                m_UriNew.CNTER_Jyu = -1;

                //得意先マスタのカウンター
                m_UriNew.M32_CNTER = m_Toksk.CNTER;

                // Walks backwards so RemoveAt does not shift rows not yet visited. Rows 510/101,
                // 520/5 and 510/120 lose indexes 2 and 0, which gives a count of 2.
                for (int L_i = m_UriNew.Bd.Count - 1; L_i >= 0; L_i--)
                {
                    switch (m_UriNew.Bd[L_i].DENKU_CD)
                    {
                        case "510":
                        case "520":
                            //外売の場合。
                            if ((int)m_UriNew.Bd[L_i].HIN_SYU_BNR >= 101)
                            {
                                //品種番が101以上のもの、つまり運賃処理で作成されているレコードは削除
                                m_UriNew.Bd.RemoveAt(L_i);
                                L_Denku_Delete += 1;
                            }
                            break;
                    }
                }

                //登録情報をターゲットテーブルに反映
                m_Target.DATA_NO = 0;
                // The new slip carries no data or order link of its own. MEMO is taken from the
                // cloned slip.
                m_Target.JDATA_NO = 0;
                m_Target.MEMO = m_UriNew.MEMO;

                //締日を取得後に請求計算書締日コード等を再度取得
                ResetKjnDate(
                    m_UriNew.DEN_YMD,
                    m_UriNew.DEN_YMD,
                    m_UriNew.HAIT_YMD,
                    false,
                    false,
                    false
                );

                //得意先・現場・外税情報の取得後初期値情報を差し替え
                if (MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim() != MDL_Main.g_CopySetting.New_TOKSK_CD.Trim())
                {
                    // Header fields that depend on the customer are replaced only when the old and
                    // new customer codes differ after Trim.
                    L_iRtn = ReplaceHdFields_ForTokskChanging(ref L_Err);
                    if (L_iRtn != 0) return;
                }


                //2008/12/25 得意先または税処理区分が異なるならば、伝票金額の再計算を実施します。
                if (MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim() != MDL_Main.g_CopySetting.New_TOKSK_CD.Trim() ||
                    MDL_Main.g_CopySetting.Old_TAX_PROC_FL != MDL_Main.g_CopySetting.New_TAX_PROC_FL)
                {

                    //得意先の税処理区分を反映する。
                    m_UriNew.TAX_PROC_FL = MDL_Main.g_CopySetting.New_TAX_PROC_FL;

                    //伝票レベルのヘッダ項目の再計算
                    L_iRtn = ReCalcKinFields_ForTaxProcFlChanging(ref L_Err);
                    // If the customer or the tax setting changed, slip amounts are recalculated
                    // under the new TAX_PROC_FL. Otherwise the tax lines are taken from the copied
                    // rows, which sets L_ZeiUmu.
                    if (L_iRtn != 0) return;
                }
                else
                {
                    //得意先と同じ税処理だった場合でも、外税明細を拾いに行く
                    L_iRtn = PullOutTaxInfoFromBdList_ForCopyAdd(L_Denku_Delete, ref L_ZeiUmu, ref L_Err);
                    if (L_iRtn != 0) return;
                }

                //複写元情報をコントロールにセット
                m_UriOld.Initialize();

                //計上済フラグ
                chkKeijoFl.Checked = (m_UriNew.KEIJO_FL != 0);
                //伝票日付
                txtDenYmd.Text = m_UriNew.DEN_YMD;
                txtDenYmd.Modified = false;
                //締日
                txtSimeYmd.Text = Com06.Com06_99toDD(m_UriNew.SIME_YMD);
                txtSimeYmd.Modified = false;

                //配達日
                txtHaitYmd.Text = m_UriNew.HAIT_YMD;
                txtHaitYmd.Modified = false;
                //配達日付配達時間
                txtHaitTime.Text = m_UriNew.HAIT_TIME;
                txtHaitTime.Modified = false;

                //担当者コード
                L_iRtn = FK02.FK02_Search_Tanto(m_UriNew.TAN_CD, false, FK02.FK02Siyokbn.SiyoAll, "", "");
                if (L_iRtn < 0)
                {
                    return;
                }

                // m_Tanto supplies the staff code, name and office shown next.
                m_Tanto = FK02.gusrFK02_Tanto;

                txtTanCd.Text = m_Tanto.TAN_CD.Trim();
                txtTanCd.Modified = false;

                //担当者名称
                lblTanRm.Text = m_Tanto.TAN_RM.Trim();
                //事業所名称
                lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

                //後担当
                txtGotantou.Text = m_UriNew.GOTANTOU;
                //保証請求書区分
                lblhosyoSeiqKbnNm.Text = "";

                //詳細まわり
                txtPostNo.Text = m_UriNew.POST_NO;
                txtAdr1.Text = m_UriNew.ADR1;
                txtAdr2.Text = m_UriNew.ADR2;
                txtTelNo.Text = m_UriNew.TELNO;
                txtTokskTno.Text = m_UriNew.TOKSK_TNO;
                txtKenmei.Text = m_UriNew.KENMEI;
                txtTekiCd.Text = m_UriNew.TEKI_CD;
                txtTekiCd.Modified = false;
                txtTekiNm.Text = m_UriNew.TEKI_NM;
                m_Target.MEMO = m_UriNew.MEMO;
                if (m_Target.MEMO.Trim() == "")
                {
                    btnMemo.Text = "メモ 無";
                    btnMemo.BackColor = CtlDef.btnColorMemoOff;
                }
                else
                {
                    btnMemo.Text = "メモ 有";
                    btnMemo.BackColor = CtlDef.btnColorMemoOn;
                }
                lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");


                //伝区リスト得る
                Ctl_GcColorCombo L_Cbo = cboEditor_Denku;
                // Same denku list setup as in SubModeEdit_2. m_Target.GENKAKE_FL decides both the
                // list filter and the default code, "520" for Cash and "510" otherwise.
                L_iRtn = FK07.FK07_SetDenkuLst(
                    "5",
                    ref m_Denku,
                    ref L_Cbo,
                    ref L_Err,
                    1,
                    "(C06.GENKAKE_FL IN (" + ((int)m_Target.GENKAKE_FL).ToString() + ", 0))",
                    false
                    );
                // The combo goes through the local L_Cbo by ref and is written back, so any
                // replacement made by the call is kept.
                cboEditor_Denku = L_Cbo;
                if (L_iRtn < 0)
                {
                    return;
                }
                //売上（数量マイナス売上）伝票の場合は「伝区」初期値を現金外売とする
                //それ以外の場合は外売とする
                switch (m_Target.GENKAKE_FL)
                {
                    case FKDef.genmGenKakeFl.Cash:
                        m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "520");
                        break;
                    default:
                        m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "510");
                        break;
                }

                //明細項目をセット
                L_iRtn = SetSpdFromList(m_UriNew.Bd, ref L_Err);
                if (L_iRtn != 0)
                {
                    return;
                }

                // The external-tax sum starts at zero and unmodified. It is rebuilt below only
                // when L_ZeiUmu is true.
                txtZeiSum.Value = 0m;
                txtZeiSum.Modified = false;

                //外税計
                switch (m_Target.TAX_PROC_FL)
                {
                    case FKDef.genmTaxProcFl.DenSoto:
                    case FKDef.genmTaxProcFl.KadoMeisaiSoto:
                    case FKDef.genmTaxProcFl.DenMeisaiSoto:
                        lblZeiSum_Title.Text = "外税計";
                        lblZeiSum_Title.Visible = true;
                        txtZeiSum.ReadOnly = true;
                        txtZeiSum.Visible = true;
                        break;
                    default:
                        lblZeiSum_Title.Text = "";
                        lblZeiSum_Title.Visible = false;
                        txtZeiSum.ReadOnly = true;
                        txtZeiSum.Visible = false;
                        break;
                }

                // In the copy path totals always come from RefreshTotal(-1). There is no special
                // DEN_NO case as in edit mode, because DEN_NO was reset to 0.
                RefreshTotal(-1);


                //外税数量まわり
                if (L_ZeiUmu)
                {
                    // Same rebuild as in edit mode: IKKATUZEI is summed over m_TaxLineOldData and
                    // Uwagaki_TotalByZeirit runs for each index. The handler is then run with the
                    // box marked modified.
                    txtZeiSum.Value = 0m;
                    for (int L_i = 0; L_i <= m_TaxLineOldData.Count - 1; L_i++)
                    {
                        txtZeiSum.Value += m_TaxLineOldData[L_i].IKKATUZEI;
                        Uwagaki_TotalByZeirit(L_i);
                    }

                    txtZeiSum.Modified = true;
                    txtZeiSum_Validating(txtZeiSum, null);
                }

                //印字要否情報変更
                SetPrintCheck();

                //モード
                SubChangeMode(MyMode.Add_2);

                //得意先・現場・外税情報まわり、および得意先の単価種別が異なるの場合、又は
                //得意先の税処理区分を反映した場合は、得意先先頭行位置、外税数量を再表示を行う為無条件ではTRUEをセット
                if (MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim() != MDL_Main.g_CopySetting.New_TOKSK_CD.Trim() ||
                    MDL_Main.g_CopySetting.Old_TAX_PROC_FL != MDL_Main.g_CopySetting.New_TAX_PROC_FL ||
                    MDL_Main.g_CopySetting.Old_SEQSK_CD.Trim() != m_Seqsk.CD.Trim())
                {
                    // This flag is raised when the customer, the tax setting or the
                    // billing-destination code differs from the source. It is never cleared in
                    // this method.
                    m_bCopyAddExMode = true;
                }


                // Reached only after every step above has succeeded. Any return or exception
                // before this leaves the flag false for the finally block.
                L_bSetSuccess = true;

            }
            catch (Exception ex)
            {
                System.Diagnostics.StackFrame MyStackTrace = new System.Diagnostics.StackTrace().GetFrame(0);
                L_Err = ex.Message + "\r\n\r\n" +
                    MyStackTrace.GetMethod().ReflectedType.ToString() + "\r\n" +
                    MyStackTrace.GetMethod().Name;
            }
            finally
            {

                this.Enabled = true;

                if (!L_bSetSuccess)
                {
                    // A failed copy leaves the screen in InitErr mode, whatever mode was set
                    // before the failure.
                    SubChangeMode(MyMode.InitErr);
                }

                try
                {
                    // Focus goes to the control in L_ERRctl when it is set and enabled. Otherwise
                    // it moves to the next control in pnlHd, and any error from Focus is
                    // swallowed.
                    if (L_ERRctl != null && L_ERRctl.Enabled)
                    {
                        L_ERRctl.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }
                    L_ERRctl = null;
                }
                catch (Exception)
                {
                }

                if (L_Err != "")
                {
                    MessageBox.Show(L_Err, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }

                // On failure this second warning always follows the specific message, even when no
                // specific message was set, and tells the user to close and reopen the screen.
                if (!L_bSetSuccess)
                {
                    //必須項目入力チェック、保証せず。以降の処理がおかしくなる可能性ありなので、回復を促す。
                    MessageBox.Show("この画面での処理を継続できない状態となりましたので、一旦終了ボタンを押して、" + "\r\n" + "メニューから再度この画面を呼び出して下さい。",
                        C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }
    }
}
