''' <summary>
''' Renames master codes throughout the database for one company. A reader first fills a module list
''' from a tab-separated Shift-JIS file. ChangeErrCheck can screen the new codes for width, quotes
''' and length, and then one Change function per kind of code walks that list. For each old/new pair
''' the Change function confirms that the old code exists and the new one is free, then for every
''' table/column step calls LockRec to take UPDLOCK on matching rows and ChangeRec to rewrite them,
''' both filtered on gstrKaiCd. Each finished pair writes one C15_UNYO history entry (read back
''' later by ReadRireki), ticks the progress form and checks for cancel; m_ChgList,
''' m_ChgList_HinBnr, m_chgTime and m_inpmanNm are the state these steps share, and this module
''' issues no commit or rollback of its own.
''' </summary>
Module MDL_F70_001
    ''' <summary>
    ''' Appended after m_chgTime in the text passed to every history entry.
    ''' </summary>
    Public m_inpmanNm As String     '担当者(ログイン中の担当者)
    ''' <summary>
    ''' One old/new pair from the input file. OyaCd is set only by ReadFile_Genba, where it holds
    ''' the customer code that owns the site. The other readers leave the Optional default.
    ''' </summary>
    Public Structure ChgInfo        '古いコードを新しいコードに変更する場合に、
        ''' <summary>
        ''' The code as it is stored today, trimmed by the reader. It is passed unchanged to the
        ''' existence lookups and embedded, with quotes doubled, into every lock filter and every
        ''' UPDATE filter, so it must match the stored value for any row to be found.
        ''' </summary>
        Dim OldCd As String
        ''' <summary>
        ''' Replacement code, trimmed by the reader and required to differ from OldCd after
        ''' trimming. ChangeErrCheck tests it for full-width characters, single quotes and a
        ''' per-target length before a run, and it is the only value written into the target
        ''' columns.
        ''' </summary>
        Dim NewCd As String
        ''' <summary>
        ''' Blank in every entry except those built by ReadFile_Genba. ChangeGenbaCd passes it to
        ''' both site lookups and embeds it, quotes doubled, in the TOKSK_CD term of each lock and
        ''' update, so a blank value would match only rows whose customer code is blank.
        ''' </summary>
        Dim OyaCd As String         '現場コードの時の親(得意先)コード以降がセットされる
        ''' <summary>
        ''' 初期化処理
        ''' </summary>
        ''' <param name="PI_OldCd">旧コード</param>
        ''' <param name="PI_NewCd">新コード</param>
        ''' <param name="PI_OyaCd">親コード(現場コード以外ではブランク)</param>
        ''' <remarks></remarks>
        Public Sub Initialize(PI_OldCd As String,
                              PI_NewCd As String,
                              Optional PI_OyaCd As String = "")
            ' All three fields are assigned on each call, so a structure declared fresh for each
            ' file line carries only that line's values, and leaving out PI_OyaCd stores an empty
            ' string rather than Nothing.
            Me.OldCd = PI_OldCd
            Me.NewCd = PI_NewCd
            Me.OyaCd = PI_OyaCd
        End Sub
    End Structure

    ''' <summary>
    ''' Selects the target in ChangeErrCheck, where each value has its own length limit. HinBnrCd1
    ''' to HinBnrCd3 share one limit.
    ''' </summary>
    Public Enum enmTaisyo
        ''' <summary>
        ''' ChangeErrCheck compares members by name to pick a length limit. The numeric values are
        ''' not stored, read from files or written anywhere in this module, so renumbering would not
        ''' change behaviour here.
        ''' </summary>
        TokskCd = 0         '得意先コード
        GenbaCd = 1         '現場コード
        SirskCd = 2         '仕入先コード
        HinCd = 3           '商品コード
        SoukoCd = 4         '倉庫コード
        JigyouCd = 5       '事業所コード
        BukaCd = 6          '部課コード
        ''' <summary>
        ''' TanCd is the only target whose old code is tested as well: 9999 and the logged-in staff
        ''' code are refused before the new code's length is checked.
        ''' </summary>
        TanCd = 7           '担当者コード
        KozaCd = 8          '口座コード
        TokskBnrCd = 9      '得意先分類コード
        SirskBnrCd = 10     '仕入先分類コード
        ''' <summary>
        ''' The three category levels share one limit of 4 characters, and selecting any of them
        ''' also makes ChangeErrCheck run its extra pass over m_ChgList_HinBnr.
        ''' </summary>
        HinBnrCd1 = 11      '商品分類コード１
        HinBnrCd2 = 12      '商品分類コード２
        HinBnrCd3 = 13      '商品分類コード3
        SeibiBnrCd = 14      '整備分類コード
    End Enum
    ''' <summary>
    ''' One old/new pair for product category codes. HinBnr1 and HinBnr2 are the parent codes used
    ''' to scope level-2 and level-3 lookups and updates.
    ''' </summary>
    Public Structure ChgInfo_HinBnr        '古いコードを新しいコードに変更する場合に、
        ''' <summary>
        ''' Old category code at its own level. The lookups, the lock filter and the UPDATE filter
        ''' all use it together with the parent codes, so the same code under another parent is
        ''' never matched.
        ''' </summary>
        Dim OldCd As String
        Dim NewCd As String
        ''' <summary>
        ''' Level-1 parent. ReadFile_HinBnr stores it blank, while the level-2 and level-3 readers
        ''' fill it from the file, and ChangeHinBnrCd embeds it with quotes doubled in HIN_BNR_CD1
        ''' terms.
        ''' </summary>
        Dim HinBnr1 As String         '商品分類１
        ''' <summary>
        ''' Level-2 parent, filled only by ReadFile_HinBnr3. ChangeHinBnrCd still puts it in the
        ''' HIN_BNR_CD2 term of the category-row filter for every level, so the blank value stored
        ''' by the other readers becomes part of that filter.
        ''' </summary>
        Dim HinBnr2 As String         '商品分類２
        ''' <summary>
        ''' 初期化処理
        ''' </summary>
        ''' <param name="PI_OldCd">旧コード</param>
        ''' <param name="PI_NewCd">新コード</param>
        ''' <param name="PI_HinBnrCd1">商品分類1(連番の場合のみ)</param>
        ''' <param name="PI_HinBnrCd2">商品分類2(連番の場合のみ)</param>
        ''' <remarks></remarks>
        Public Sub Initialize(PI_OldCd As String,
                              PI_NewCd As String,
                              PI_HinBnrCd1 As String,
                              PI_HinBnrCd2 As String)
            ' Every reader passes all four arguments, using "" for a parent the level does not
            ' have, so none of the fields is left as Nothing when the entry reaches the SQL
            ' builders.
            Me.OldCd = PI_OldCd
            Me.NewCd = PI_NewCd
            Me.HinBnr1 = PI_HinBnrCd1
            Me.HinBnr2 = PI_HinBnrCd2
        End Sub
    End Structure
    ''' <summary>
    ''' For each pair in m_ChgList: check that the old code exists and the new one does not, reject
    ''' a case-only clash, then lock and rewrite every listed column in table order. It then writes
    ''' one history entry and checks for cancel. Returns 0 only when all pairs finish. Otherwise it
    ''' returns -255 with PO_ErrMsg set, and updates already issued for earlier pairs are not undone
    ''' here.
    ''' </summary>
    Public Function ChangeTokskCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeTokskCd = -255

        'ステートメント
        Dim strSQL As New System.Text.StringBuilder

        ' Everything from the first lookup to the last progress tick runs inside this Try. An
        ' exception anywhere leaves the -255 set above and replaces PO_ErrMsg with the exception
        ' text, the module type and the method name.
        Try
            ' Cleared at the start. Every early exit below either sets a reason here or keeps the
            ' one written by the helper it called.
            PO_ErrMsg = ""

            ' One result variable is reused for each lookup, case check, lock, update and history
            ' write. Each value is tested before the next call overwrites it.
            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            ' Filled from the old record before any rename takes place, then passed as the remark
            ' argument of the history write for the same pair.
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Toksk(m_ChgList(i).OldCd,
                                         False, FK02Siyokbn.SiyoAll, "")
                ' iRet 0 means found. 15 is reported as not registered, and any other value as a
                ' failed lookup. The name is saved in strBiko2 before the rename so the history
                ' can show it.
                If iRet = 0 Then
                    ' Both name parts are trimmed and joined with a single space. NM1 "Alpha "
                    ' with a blank NM2 therefore becomes "Alpha " with one trailing space, and a
                    ' blank NM1 gives a leading space.
                    strBiko2 = gusrFK02_Toksk.TOKSK_NM1.Trim & " " & gusrFK02_Toksk.TOKSK_NM2.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    ' This exit comes before any lock, so this pair changes nothing. Pairs earlier
                    ' in the list keep the updates already issued for them.
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Toksk(m_ChgList(i).NewCd,
                                         False, FK02Siyokbn.SiyoAll, "")
                ' For the new code only 0 (found) and negative values (failure) stop the run. A
                ' positive value such as 15 means the code is free.
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    ' A negative result here is a failed lookup, not a clash. It stops the run
                    ' before anything is locked for this pair.
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                '大文字小文字だけ異なるコードが存在するかのチェック
                '※TMをObjectで作るときはtrue問い合わせだけど、コード変更時は
                '  コードの変更がある　⇒　旧コード≠新コードだから
                If m_ChgList(i).NewCd.ToLower() <> m_ChgList(i).OldCd.ToLower() Then
                    ' Skipped when the codes differ only in case, for example c01 to C01, because
                    ' the only case-variant match would be the row being renamed. CheckCd_Lower
                    ' returns -100 for a clash; other negative values keep its own message.
                    Dim cls As New CLS_M32_Toksk(gcnnMain)
                    iRet = cls.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If iRet < 0 Then
                        If iRet = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        ' Any negative result ends the run, whether or not the message was
                        ' replaced above. This happens before the first table of the pair is
                        ' locked.
                        Exit Function
                    End If
                End If

                ' Each j is one table/column pair, and the upper bound must equal the last Case.
                ' An index with no Case leaves strTable blank, and the lock statement would then
                ' have no table name. The master row goes first (j = 0), then the tables that
                ' refer to it.
                For j As Integer = 0 To 36
                    ' Reset on every pass. strTableJpn is only the display name used in lock and
                    ' update messages, and LockRec and ChangeRec fall back to the table name when
                    ' it is blank.
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    ' The order of the cases is the processing order: the master row, document
                    ' headers, their log tables, other masters and cumulative tables, and from j =
                    ' 26 the billing-customer columns.
                    Select Case j
                        Case 0
                            ' The key row is renamed first, so a busy or failing customer master
                            ' stops the pair before any table that refers to it has been touched.
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "TOKSK_CD"
                        Case 1
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 2
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 3
                            strTable = "D08_SYUKKA"
                            strTableJpn = "出荷データ"
                            strCol = "TOKSK_CD"
                        Case 4
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 5
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 6
                            strTable = "D71_NYUKN_HD"
                            strTableJpn = "入金ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 7
                            ' D82_SHA_BD is one of the body tables for which LockRec locks the
                            ' D81_SHA_HD header rows, joined on DATA_NO, instead of the body rows.
                            ' The UPDATE itself still targets the body.
                            strTable = "D82_SHA_BD"
                            strTableJpn = "支払ボディ"
                            strCol = "TOKSK_CD"
                        Case 8
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 9
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 10
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 11
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 12
                            strTable = "DR71_NYUKN_HD_LOG"
                            strTableJpn = "入金履歴ヘッダ"
                            strCol = "TOKSK_CD"
                        Case 13
                            strTable = "DR82_SHA_BD_LOG"
                            strTableJpn = "支払履歴ボディ"
                            strCol = "TOKSK_CD"
                        Case 14
                            strTable = "M09_TOKSK_HIN_INSATU"
                            strTableJpn = "得意先別印刷用商品コードマスタ"
                            strCol = "TOKSK_CD"
                        ' Sites are stored under their customer, so site rows move to the new
                        ' customer code along with the customer.
                        Case 15
                            strTable = "M33_GENBA"
                            strTableJpn = "現場マスタ"
                            strCol = "TOKSK_CD"
                        Case 16
                            strTable = "M35_GENBA_IDLE_KIKAN"
                            strTableJpn = "現場別遊休期間マスタ"
                            strCol = "TOKSK_CD"
                        ' Suppliers refer to the customer through SOUSAI_TOKSK_CD, not TOKSK_CD.
                        Case 17
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "SOUSAI_TOKSK_CD"
                        Case 18
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            strCol = "TOKSK_CD"
                        Case 19
                            strTable = "M54_TOKSK_HIN_TNK"
                            strTableJpn = "得意先別商品単価マスタ"
                            strCol = "TOKSK_CD"
                        Case 20
                            strTable = "M91_TOKSK_YOSAN"
                            strTableJpn = "得意先予算マスタ"
                            strCol = "TOKSK_CD"
                        Case 21
                            ' Log tables are rewritten too, so saved snapshot rows end up holding
                            ' the new code rather than the code in force when they were saved.
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "TOKSK_CD"
                        Case 22
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "SOUSAI_TOKSK_CD"
                        Case 23
                            strTable = "MR52_HIN_LOG"
                            strTableJpn = "商品履歴"
                            strCol = "TOKSK_CD"
                        Case 24
                            strTable = "R11_URINYUKN"
                            strTableJpn = "得意先売上入金累計"
                            strCol = "TOKSK_CD"
                        Case 25
                            strTable = "R12_SEIQ"
                            strTableJpn = "得意先請求累計"
                            strCol = "TOKSK_CD"
                        ' From here the same code is rewritten where it is used as the billing
                        ' customer (SEQSK_CD). M32_TOKSK appears again because a customer row can
                        ' name another customer as its billing customer.
                        Case 26
                            ' Same table as j = 4 but a different column. Each pass locks and
                            ' updates on its own, so a sales header holding the old code in both
                            ' TOKSK_CD and SEQSK_CD is touched once per column.
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "SEQSK_CD"
                        Case 27
                            strTable = "D71_NYUKN_HD"
                            strTableJpn = "入金ヘッダ"
                            strCol = "SEQSK_CD"
                        Case 28
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "SEQSK_CD"
                        Case 29
                            strTable = "DR71_NYUKN_HD_LOG"
                            strTableJpn = "入金履歴ヘッダ"
                            strCol = "SEQSK_CD"
                        Case 30
                            strTable = "LU10_SEIQ"
                            strTableJpn = "請求締切データ"
                            strCol = "SEQSK_CD"
                        Case 31
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "SEQSK_CD"
                        Case 32
                            strTable = "M63_SEQSK_ZAN"
                            strTableJpn = "請求先残高マスタ"
                            strCol = "SEQSK_CD"
                        Case 33
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "SEQSK_CD"
                        Case 34
                            strTable = "R11_URINYUKN"
                            strTableJpn = "得意先売上入金累計"
                            strCol = "SEQSK_CD"
                        Case 35
                            strTable = "R12_SEIQ"
                            strTableJpn = "得意先請求累計"
                            strCol = "SEQSK_CD"
                        Case 36
                            strTable = "R13_KAISYU_YOTEI"
                            strTableJpn = "回収予定データ"
                            strCol = "SEQSK_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    ' Each table is locked before it is updated. A busy table stops the whole run,
                    ' and the message names the table.
                    If iRet < 0 Then Exit Function

                    ' The extra condition is blank, so every row of this company that holds the
                    ' old code in strCol is updated.
                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    ' Leaving here skips this pair's history entry. A pair stopped partway
                    ' therefore leaves some tables updated and no C15_UNYO record describing it.
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                ' Passed blank for every history entry this module writes.
                Dim strRecKey As String = ""
                ' The invariant format keeps '/' and ':' in the timestamp whatever the machine's
                ' date settings. Milliseconds are included via :fff.
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' The text names the kind of code and both values. For old code C01 and new code
                ' C100 it reads 得意先コードを[C01]から[C100]に変更.
                Dim strUnyouInfo2 As String = "得意先コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                ' Written once per pair, after all of its tables are updated. A failure here exits
                ' after that pair's updates have already been issued.
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                ' The writer's own message is kept and prefixed, so the caller sees both that the
                ' history write failed and why.
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                ' Cancel is checked only between pairs, after the current pair's history is
                ' written, so a pair is never stopped halfway. A cancelled run returns -255.
                If m_frmSyori.CancelClicked Then
                    ' The run ends as a failure. Pairs already processed keep their new codes and
                    ' history entries, and the remaining pairs are not started.
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after the last pair, so 0 means every pair was renamed and logged. An
            ' empty m_ChgList skips the loop and returns 0 at once.
            ChangeTokskCd = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message ends with the module type
            ' and the method name.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Runs one statement through RunSql and maps the result. LockErr gives a busy message, Ok and
    ''' Inv (no rows) give True, and any other code gives a failure message that names PI_TableJpn.
    ''' </summary>
    Private Function FncSQLJikko(ByVal PI_Sql As String,
                                      ByVal PI_TableJpn As String,
                                      ByRef PO_ErrMsg As String) As Boolean
        ' RunSql receives the statement as built by the caller, with 0 as its second argument, the
        ' same call ChangeRec makes. Only the returned result code decides the Boolean.
        Select Case gcnnMain.RunSql(PI_Sql, 0)
            Case Com01Def.Com01Err.LockErr '//ロックエラー
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(" & PI_TableJpn & ")"
                Return False
            Case Com01Def.Com01Err.Ok, Com01Def.Com01Err.Inv '//成功した場合
                Return True
            Case Else
                PO_ErrMsg = "更新に失敗しました。（" & PI_TableJpn & ")"
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, except that every lookup, lock and update is scoped to the
    ''' customer in OyaCd. No case-variant check is made for site codes.
    ''' </summary>
    Public Function ChangeGenbaCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeGenbaCd = -255

        'ステートメント
        Dim strSQL As New System.Text.StringBuilder

        ' As in the customer run, every lookup, lock, update and history write is inside this Try,
        ' and an exception leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            ' Holds the old site's name. It is read before the rename and used as the history
            ' remark for the pair.
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Genba(m_ChgList(i).OyaCd, m_ChgList(i).OldCd,
                                         False, FK02Siyokbn.SiyoAll)
                ' Site lookups take the customer code first, so the old site must exist under that
                ' customer and the new one must be free under it.
                If iRet = 0 Then
                    ' Name parts are trimmed and joined with one space, the same way as for
                    ' customers. The record read is the one found under OyaCd, so the remark names
                    ' the site of that customer.
                    strBiko2 = gusrFK02_Genba.GENBA_NM1.Trim & " " & gusrFK02_Genba.GENBA_NM2.Trim
                Else
                    If iRet = 15 Then
                        ' The message shows the customer code and the site code together, because
                        ' the same site code may exist under more than one customer.
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません（得意先ｺｰﾄﾞ＝" & m_ChgList(i).OyaCd & "、現場ｺｰﾄﾞ＝" & m_ChgList(i).OldCd & ""
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました（得意先ｺｰﾄﾞ＝" & m_ChgList(i).OyaCd & "、現場ｺｰﾄﾞ＝" & m_ChgList(i).OldCd & ""
                    End If
                    ' This exit comes before any lock, so nothing is renamed for this pair;
                    ' earlier pairs keep their changes.
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Genba(m_ChgList(i).OyaCd, m_ChgList(i).NewCd,
                                         False, FK02Siyokbn.SiyoAll)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません（得意先ｺｰﾄﾞ＝" & m_ChgList(i).OyaCd & "、現場ｺｰﾄﾞ＝" & m_ChgList(i).OldCd & ""
                    ' This exit comes before any lock. The new site code is already taken under
                    ' this customer, although it may still be free under others.
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました（得意先ｺｰﾄﾞ＝" & m_ChgList(i).OyaCd & "、現場ｺｰﾄﾞ＝" & m_ChgList(i).OldCd & ""
                    Exit Function
                End If

                ' Thirteen table/column pairs. The bound must equal the last Case.
                For j As Integer = 0 To 12
                    ' Every step here carries a TOKSK_CD filter, and none of these tables take a
                    ' join branch in LockRec. Each listed table must therefore have TOKSK_CD as
                    ' well as GENBA_CD, or the statement fails.
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' If ChangeTokskCd has already moved this customer's rows to a new
                            ' code, the customer code in the site file must be that new code,
                            ' because every lookup and filter here compares against it.
                            strTable = "M33_GENBA"
                            strTableJpn = "現場マスタ"
                            strCol = "GENBA_CD"
                        Case 1
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "GENBA_CD"
                        Case 2
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "GENBA_CD"
                        Case 3
                            strTable = "D08_SYUKKA"
                            strTableJpn = "出荷データ"
                            strCol = "GENBA_CD"
                        Case 4
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "GENBA_CD"
                        Case 5
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "GENBA_CD"
                        Case 6
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "GENBA_CD"
                        Case 7
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "GENBA_CD"
                        Case 8
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "GENBA_CD"
                        Case 9
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "GENBA_CD"
                        Case 10
                            strTable = "M35_GENBA_IDLE_KIKAN"
                            strTableJpn = "現場別遊休期間マスタ"
                            strCol = "GENBA_CD"
                        Case 11
                            strTable = "R11_URINYUKN"
                            strTableJpn = "得意先売上入金累計"
                            strCol = "GENBA_CD"
                        Case 12
                            strTable = "R12_SEIQ"
                            strTableJpn = "得意先請求累計"
                            strCol = "GENBA_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg,
                                   " TOKSK_CD = '" & Replace(m_ChgList(i).OyaCd, "'", "''") & "' AND ")
                    ' A busy table stops the run here. Sites renamed in earlier pairs stay
                    ' renamed, and tables already done for this pair keep the new code.
                    If iRet < 0 Then Exit Function

                    ' The same customer filter goes to the lock and the update, so the site code
                    ' is renamed only under that customer. For example, with site 001 under
                    ' customers C1 and C2, a pair for C1 leaves C2's 001 as it is. Quotes in the
                    ' customer code are doubled.
                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg,
                                         " TOKSK_CD = '" & Replace(m_ChgList(i).OyaCd, "'", "''") & "' AND ")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' The customer code is included in the history text because the site code alone
                ' does not say which customer's site was renamed.
                Dim strUnyouInfo2 As String = "現場コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更 (得意先ｺｰﾄﾞ=" & m_ChgList(i).OyaCd & ")"

                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged. An empty list returns 0 at
            ' once.
            ChangeGenbaCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd. The code is rewritten both where it means the supplier and where
    ''' it means the payee.
    ''' </summary>
    Public Function ChangeSirskCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeSirskCd = -255

        ' An exception anywhere below is caught at the end, leaving -255 and a message with the
        ' exception text and the method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Sirsk(m_ChgList(i).OldCd,
                                         False, FK02Siyokbn.SiyoAll, "")
                If iRet = 0 Then
                    ' Supplier name parts are trimmed and joined with one space; NM1 "Beta" and
                    ' NM2 "Ltd" give "Beta Ltd".
                    strBiko2 = gusrFK02_Sirsk.SIRSK_NM1.Trim & " " & gusrFK02_Sirsk.SIRSK_NM2.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Sirsk(m_ChgList(i).NewCd,
                                         False, FK02Siyokbn.SiyoAll, "")
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                '大文字小文字だけ異なるコードが存在するかのチェック
                '※TMをObjectで作るときはtrue問い合わせだけど、コード変更時は
                '  コードの変更がある　⇒　旧コード≠新コードだから
                If m_ChgList(i).NewCd.ToLower() <> m_ChgList(i).OldCd.ToLower() Then
                    ' The same case-variant test as for customers, but against the supplier
                    ' master. It is skipped when old and new codes differ only in case, as in S1
                    ' to s1.
                    Dim cls As New CLS_M42_Sirsk(gcnnMain)
                    iRet = cls.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If iRet < 0 Then
                        If iRet = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        Exit Function
                    End If
                End If

                ' Fifty-nine steps. j = 0 to 45 rewrite columns that hold the code as a supplier,
                ' and j = 46 to 58 rewrite SIHSK_CD columns that hold it as the payee.
                For j As Integer = 0 To 58
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        '--------------------------------------------------------------------------------
                        '仕入先コードとして扱う項目
                        '--------------------------------------------------------------------------------
                        Case 0
                            ' The supplier master key goes first, so a lock failure there stops
                            ' the pair before any referencing table changes.
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "SIRSK_CD"
                        Case 1
                            strTable = "D02_MIT_BD"
                            strTableJpn = "見積ボディ"
                            strCol = "SIRSK_CD"
                        Case 2
                            strTable = "D07_JYU_BD"
                            strTableJpn = "受注ボディ"
                            strCol = "SIRSK_CD"
                        Case 3
                            strTable = "D08_SYUKKA"
                            strTableJpn = "出荷データ"
                            strCol = "SIRSK_CD"
                        Case 4
                            ' For D12_URI_BD, LockRec locks the D11_URI_HD header rows joined on
                            ' DATA_NO. The UPDATE still rewrites the body column.
                            strTable = "D12_URI_BD"
                            strTableJpn = "売上ボディ"
                            strCol = "SIRSK_CD"
                        Case 5
                            strTable = "D21_HTU_HD"
                            strTableJpn = "発注ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 6
                            strTable = "D31_SIR_HD"
                            strTableJpn = "仕入ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 7
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_1_SIRSK_CD"
                        ' Each of the three HANBAI_n columns of D53_KENSYU_HD gets its own pass,
                        ' because one pass rewrites one column.
                        Case 8
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_2_SIRSK_CD"
                        Case 9
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_3_SIRSK_CD"
                        Case 10
                            strTable = "D54_KENSYU_BD"
                            strTableJpn = "検収ボディ"
                            strCol = "MESSON_SIRSK_CD"
                        Case 11
                            strTable = "D54_KENSYU_BD"
                            strTableJpn = "検収ボディ"
                            strCol = "SIRSK_CD"
                        Case 12
                            strTable = "D54_KENSYU_BD"
                            strTableJpn = "検収ボディ"
                            strCol = "ZENSON_SIRSK_CD"
                        Case 13
                            strTable = "D54_KENSYU_BD_SEIBI"
                            strTableJpn = "検収ボディ整備詳細"
                            strCol = "SIRSK_CD"
                        Case 14
                            strTable = "D58_SEIBIURI_BD"
                            strTableJpn = "整備売上ボディ"
                            strCol = "MESSON_SIRSK_CD"
                        Case 15
                            strTable = "D58_SEIBIURI_BD"
                            strTableJpn = "整備売上ボディ"
                            strCol = "ZENSON_SIRSK_CD"
                        Case 16
                            strTable = "D58_SEIBIURI_BD_SEIBI"
                            strTableJpn = "整備売上ボディ整備詳細"
                            strCol = "SIRSK_CD"
                        Case 17
                            ' D72_NYUKN_BD is locked through its D71_NYUKN_HD header rows, joined
                            ' on DATA_NO.
                            strTable = "D72_NYUKN_BD"
                            strTableJpn = "入金ボディ"
                            strCol = "SIRSK_CD"
                        Case 18
                            strTable = "D81_SHA_HD"
                            strTableJpn = "支払ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 19
                            strTable = "DR02_MIT_BD_LOG"
                            strTableJpn = "見積履歴ボディ"
                            strCol = "SIRSK_CD"
                        Case 20
                            strTable = "DR07_JYU_BD_LOG"
                            strTableJpn = "受注履歴ボディ"
                            strCol = "SIRSK_CD"
                        Case 21
                            strTable = "DR12_URI_BD_LOG"
                            strTableJpn = "売上履歴ボディ"
                            strCol = "SIRSK_CD"
                        Case 22
                            strTable = "DR21_HTU_HD_LOG"
                            strTableJpn = "発注履歴ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 23
                            strTable = "DR31_SIR_HD_LOG"
                            strTableJpn = "仕入履歴ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 24
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_1_SIRSK_CD"
                        Case 25
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_2_SIRSK_CD"
                        Case 26
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_3_SIRSK_CD"
                        Case 27
                            strTable = "DR54_KENSYU_BD_LOG"
                            strTableJpn = "検収履歴ボディ"
                            strCol = "MESSON_SIRSK_CD"
                        Case 28
                            strTable = "DR54_KENSYU_BD_LOG"
                            strTableJpn = "検収履歴ボディ"
                            strCol = "SIRSK_CD"
                        Case 29
                            strTable = "DR54_KENSYU_BD_LOG"
                            strTableJpn = "検収履歴ボディ"
                            strCol = "ZENSON_SIRSK_CD"
                        Case 30
                            strTable = "DR54_KENSYU_BD_SEIBI_LOG"
                            strTableJpn = "検収履歴ボディ整備詳細"
                            strCol = "SIRSK_CD"
                        Case 31
                            strTable = "DR58_SEIBIURI_BD_LOG"
                            strTableJpn = "整備売上ボディ"
                            strCol = "MESSON_SIRSK_CD"
                        Case 32
                            strTable = "DR58_SEIBIURI_BD_LOG"
                            strTableJpn = "整備売上ボディ"
                            strCol = "ZENSON_SIRSK_CD"
                        Case 33
                            strTable = "DR58_SEIBIURI_BD_SEIBI_LOG"
                            strTableJpn = "整備売上ボディ整備詳細"
                            strCol = "SIRSK_CD"
                        Case 34
                            strTable = "DR72_NYUKN_BD_LOG"
                            strTableJpn = "入金履歴ボディ"
                            strCol = "SIRSK_CD"
                        Case 35
                            strTable = "DR81_SHA_HD_LOG"
                            strTableJpn = "支払履歴ヘッダ"
                            strCol = "SIRSK_CD"
                        Case 36
                            strTable = "M10_SIRSK_HIN_INSATU"
                            strTableJpn = "仕入先別印刷用商品ｺｰﾄﾞマスタ"
                            strCol = "SIRSK_CD"
                        ' Customer rows refer to a supplier through SOUSAI_SIRSK_CD.
                        Case 37
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "SOUSAI_SIRSK_CD"
                        Case 38
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            strCol = "SIRSK_CD"
                        Case 39
                            strTable = "M55_SIRSK_HIN_TNK"
                            strTableJpn = "仕入先別商品単価マスタ"
                            strCol = "SIRSK_CD"
                        Case 40
                            strTable = "M71_SEIBI_TANKA"
                            strTableJpn = "整備単価マスタ"
                            strCol = "SIRSK_CD"
                        Case 41
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "SOUSAI_SIRSK_CD"
                        Case 42
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "SIRSK_CD"
                        Case 43
                            strTable = "MR52_HIN_LOG"
                            strTableJpn = "商品履歴"
                            strCol = "SIRSK_CD"
                        Case 44
                            strTable = "R21_SIRSHA"
                            strTableJpn = "仕入先仕入支払累計"
                            strCol = "SIRSK_CD"
                        Case 45
                            strTable = "R22_SIHA"
                            strTableJpn = "仕入先支払累計"
                            strCol = "SIRSK_CD"
                            '--------------------------------------------------------------------------------
                            '仕入計上先として扱う項目
                            '--------------------------------------------------------------------------------
                        Case 46
                            ' D21_HTU_HD was already visited at j = 5 for SIRSK_CD. This pass
                            ' locks the table again and rewrites only SIHSK_CD.
                            strTable = "D21_HTU_HD"
                            strTableJpn = "発注ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 47
                            strTable = "D31_SIR_HD"
                            strTableJpn = "仕入ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 48
                            strTable = "D81_SHA_HD"
                            strTableJpn = "支払ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 49
                            strTable = "DR21_HTU_HD_LOG"
                            strTableJpn = "発注履歴ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 50
                            strTable = "DR31_SIR_HD_LOG"
                            strTableJpn = "仕入履歴ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 51
                            strTable = "DR81_SHA_HD_LOG"
                            strTableJpn = "支払履歴ヘッダ"
                            strCol = "SIHSK_CD"
                        Case 52
                            strTable = "LS10_SIHA"
                            strTableJpn = "支払締切データ"
                            strCol = "SIHSK_CD"
                        ' M42_SIRSK is updated twice: its own key at j = 0, then here the rows
                        ' that name this code as their payee.
                        Case 53
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "SIHSK_CD"
                        Case 54
                            strTable = "M64_SIHSK_ZAN"
                            strTableJpn = "支払先残高マスタ"
                            strCol = "SIHSK_CD"
                        Case 55
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "SIHSK_CD"
                        Case 56
                            strTable = "R21_SIRSHA"
                            strTableJpn = "仕入先仕入支払累計"
                            strCol = "SIHSK_CD"
                        Case 57
                            strTable = "R22_SIHA"
                            strTableJpn = "仕入先支払累計"
                            strCol = "SIHSK_CD"
                        Case 58
                            strTable = "R23_KESAI_YOTEI"
                            strTableJpn = "決済予定データ"
                            strCol = "SIHSK_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    ' A lock failure names the table through strTableJpn, so the message shows
                    ' which step was busy. Earlier steps of this pair are already updated.
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "仕入先コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If

            Next

            ' Reached only when every pair has finished; an empty list also returns 0.
            ChangeSirskCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, covering product columns in documents, logs, price, stock and
    ''' assembly tables.
    ''' </summary>
    Public Function ChangeHinCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeHinCd = -255

        ' The whole run is inside this Try. An exception leaves -255 and writes its text and the
        ' method name into PO_ErrMsg.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Hin(m_ChgList(i).OldCd,
                                       False, Nothing, FK02Siyokbn.SiyoAll)
                If iRet = 0 Then
                    ' Products have a single name column, so the remark is HIN_NM trimmed, with no
                    ' join.
                    strBiko2 = gusrFK02_Hin.HIN_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Hin(m_ChgList(i).NewCd,
                                       False, Nothing, FK02Siyokbn.SiyoAll)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                '大文字小文字だけ異なるコードが存在するかのチェック
                '※TMをObjectで作るときはtrue問い合わせだけど、コード変更時は
                '  コードの変更がある　⇒　旧コード≠新コードだから
                If m_ChgList(i).NewCd.ToLower() <> m_ChgList(i).OldCd.ToLower() Then
                    ' Case-variant test against the product master. Renaming P1 to p2 runs it,
                    ' while P1 to p1 skips it.
                    Dim cls As New CLS_M52_Hin(gcnnMain)
                    iRet = cls.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If iRet < 0 Then
                        If iRet = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        Exit Function
                    End If
                End If

                ' Forty-five steps. Several tables appear more than once, because each pass
                ' rewrites exactly one column.
                For j As Integer = 0 To 44
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The product master goes first, so a busy product row stops the pair
                            ' before any document changes.
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            strCol = "HIN_CD"
                        ' Headers hold a freight product in UNCHIN_HIN_CD, so it is renamed as
                        ' well.
                        Case 1
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "UNCHIN_HIN_CD"
                        Case 2
                            strTable = "D02_MIT_BD"
                            strTableJpn = "見積ボディ"
                            strCol = "HIN_CD"
                        Case 3
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "UNCHIN_HIN_CD"
                        Case 4
                            ' D07_JYU_BD is locked through its D06_JYU_HD header rows joined on
                            ' JDATA_NO, not through its own rows.
                            strTable = "D07_JYU_BD"
                            strTableJpn = "受注ボディ"
                            strCol = "HIN_CD"
                        Case 5
                            strTable = "D08_SYUKKA"
                            strTableJpn = "出荷データ"
                            strCol = "HIN_CD"
                        Case 6
                            ' D12_URI_BD is locked through D11_URI_HD rows joined on DATA_NO.
                            strTable = "D12_URI_BD"
                            strTableJpn = "売上ボディ"
                            strCol = "HIN_CD"
                        Case 7
                            strTable = "D17_CAR_RENT"
                            strTableJpn = "自動車貸渡ﾃﾞｰﾀ"
                            strCol = "KASI_HIN_CD"
                        Case 8
                            ' D22_HTU_BD is locked through D21_HTU_HD rows joined on HDATA_NO.
                            strTable = "D22_HTU_BD"
                            strTableJpn = "発注ボディ"
                            strCol = "HIN_CD"
                        Case 9
                            ' D32_SIR_BD is locked through D31_SIR_HD rows joined on DATA_NO.
                            strTable = "D32_SIR_BD"
                            strTableJpn = "仕入ボディ"
                            strCol = "HIN_CD"
                        Case 10
                            ' D42_NYUSYU_BD is locked through D41_NYUSYU_HD rows joined on
                            ' DATA_NO.
                            strTable = "D42_NYUSYU_BD"
                            strTableJpn = "入出庫ボディ"
                            strCol = "HIN_CD"
                        Case 11
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_1_HIN_CD"
                        Case 12
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_2_HIN_CD"
                        Case 13
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "HANBAI_3_HIN_CD"
                        Case 14
                            strTable = "D54_KENSYU_BD"
                            strTableJpn = "検収ボディ"
                            strCol = "HIN_CD"
                        Case 15
                            strTable = "D54_KENSYU_BD"
                            strTableJpn = "検収ボディ"
                            strCol = "MESSON_HIN_CD"
                        Case 16
                            strTable = "D56_SEIBI_BD"
                            strTableJpn = "整備完了ボディ"
                            strCol = "HIN_CD"
                        Case 17
                            strTable = "D58_SEIBIURI_BD"
                            strTableJpn = "整備売上ボディ"
                            strCol = "MESSON_HIN_CD"
                        Case 18
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "UNCHIN_HIN_CD"
                        Case 19
                            strTable = "DR02_MIT_BD_LOG"
                            strTableJpn = "見積履歴ボディ"
                            strCol = "HIN_CD"
                        Case 20
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "UNCHIN_HIN_CD"
                        Case 21
                            strTable = "DR07_JYU_BD_LOG"
                            strTableJpn = "受注履歴ボディ"
                            strCol = "HIN_CD"
                        Case 22
                            strTable = "DR12_URI_BD_LOG"
                            strTableJpn = "売上履歴ボディ"
                            strCol = "HIN_CD"
                        Case 23
                            strTable = "DR22_HTU_BD_LOG"
                            strTableJpn = "発注履歴ボディ"
                            strCol = "HIN_CD"
                        Case 24
                            strTable = "DR32_SIR_BD_LOG"
                            strTableJpn = "仕入履歴ボディ"
                            strCol = "HIN_CD"
                        Case 25
                            strTable = "DR42_NYUSYU_BD_LOG"
                            strTableJpn = "入出庫履歴ボディ"
                            strCol = "HIN_CD"
                        Case 26
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_1_HIN_CD"
                        Case 27
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_2_HIN_CD"
                        Case 28
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "HANBAI_3_HIN_CD"
                        Case 29
                            strTable = "DR54_KENSYU_BD_LOG"
                            strTableJpn = "検収履歴ボディ"
                            strCol = "HIN_CD"
                        Case 30
                            strTable = "DR54_KENSYU_BD_LOG"
                            strTableJpn = "検収履歴ボディ"
                            strCol = "MESSON_HIN_CD"
                        Case 31
                            strTable = "DR56_SEIBI_BD_LOG"
                            strTableJpn = "整備完了履歴ボディ"
                            strCol = "HIN_CD"
                        Case 32
                            strTable = "DR58_SEIBIURI_BD_LOG"
                            strTableJpn = "整備売上履歴ボディ"
                            strCol = "MESSON_HIN_CD"
                        Case 33
                            strTable = "M09_TOKSK_HIN_INSATU"
                            strTableJpn = "得意先別印刷用商品コードマスタ"
                            strCol = "HIN_CD"
                        Case 34
                            strTable = "M10_SIRSK_HIN_INSATU"
                            strTableJpn = "仕入先別印刷用商品コードマスタ"
                            strCol = "HIN_CD"
                        Case 35
                            strTable = "M53_SOUKO_HIN"
                            strTableJpn = "倉庫別商品マスタ"
                            strCol = "HIN_CD"
                        Case 36
                            strTable = "M54_TOKSK_HIN_TNK"
                            strTableJpn = "得意先別商品単価マスタ"
                            strCol = "HIN_CD"
                        Case 37
                            strTable = "M55_SIRSK_HIN_TNK"
                            strTableJpn = "仕入先別商品単価マスタ"
                            strCol = "HIN_CD"
                        Case 38
                            ' Unit records are rewritten here by product code. ChangeSoukoCd
                            ' rewrites their warehouse columns, and ChangeJigyouCd rewrites their
                            ' office column.
                            strTable = "M57_TANPIN"
                            strTableJpn = "単品マスタ"
                            strCol = "HIN_CD"
                        ' The assembly tables are rewritten both where the product is the finished
                        ' item (KANSEIHIN_CD) and where it is a component (HIN_CD).
                        Case 39
                            strTable = "M59_KOUSEI_HIN_H"
                            strTableJpn = "構成商品マスタヘッダ"
                            strCol = "KANSEIHIN_CD"
                        Case 40
                            strTable = "M60_KOUSEI_HIN_B"
                            strTableJpn = "構成商品マスタボディ"
                            strCol = "KANSEIHIN_CD"
                        Case 41
                            strTable = "M60_KOUSEI_HIN_B"
                            strTableJpn = "構成商品マスタボディ"
                            strCol = "HIN_CD"
                        Case 42
                            strTable = "M95_HIN_YOSAN"
                            strTableJpn = "商品予算マスタ"
                            strCol = "HIN_CD"
                        Case 43
                            strTable = "MR52_HIN_LOG"
                            strTableJpn = "商品履歴"
                            strCol = "HIN_CD"
                        Case 44
                            ' Last step. Raising the loop bound without adding a matching case
                            ' would pass a blank table name to LockRec.
                            strTable = "R31_SOUKO_HIN"
                            strTableJpn = "倉庫別商品累計"
                            strCol = "HIN_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "商品コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If

            Next

            ' Returned only after all pairs are renamed and logged.
            ChangeHinCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, without the case-variant check.
    ''' </summary>
    Public Function ChangeSoukoCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeSoukoCd = -255

        ' Every step is inside this Try. An exception leaves -255 and a message ending with the
        ' module type and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Souko(m_ChgList(i).OldCd,
                                         False, FK02Siyokbn.SiyoAll, True)
                ' Both lookups pass True as the fourth argument of FK02_Search_Souko, so the old
                ' code and the new code are checked under the same conditions.
                If iRet = 0 Then
                    ' The warehouse name is a single field, trimmed, with no join.
                    strBiko2 = gusrFK02_Souko.SOUKO_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Souko(m_ChgList(i).NewCd,
                                         False, FK02Siyokbn.SiyoAll, True)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                ' Twenty-six steps covering documents, their logs, the office master, stock
                ' masters and stock totals.
                For j As Integer = 0 To 25
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The warehouse master goes first, so a lock failure there stops the
                            ' pair before any reference changes.
                            strTable = "M50_SOUKO"
                            strTableJpn = "倉庫マスタ"
                            strCol = "SOUKO_CD"
                        Case 1
                            strTable = "D02_MIT_BD"
                            strTableJpn = "見積ボディ"
                            strCol = "SOUKO_CD"
                        Case 2
                            ' D07_JYU_BD is locked through its order headers joined on JDATA_NO.
                            strTable = "D07_JYU_BD"
                            strTableJpn = "受注ボディ"
                            strCol = "SOUKO_CD"
                        Case 3
                            strTable = "D08_SYUKKA"
                            strTableJpn = "出荷データ"
                            strCol = "SOUKO_CD"
                        Case 4
                            ' D12_URI_BD is locked through D11_URI_HD joined on DATA_NO.
                            strTable = "D12_URI_BD"
                            strTableJpn = "売上ボディ"
                            strCol = "SOUKO_CD"
                        Case 5
                            strTable = "D13_HENKYAK"
                            strTableJpn = "返却データ"
                            strCol = "SOUKO_CD"
                        Case 6
                            ' D22_HTU_BD is locked through D21_HTU_HD joined on HDATA_NO.
                            strTable = "D22_HTU_BD"
                            strTableJpn = "発注ボディ"
                            strCol = "SOUKO_CD"
                        Case 7
                            ' D32_SIR_BD is locked through D31_SIR_HD joined on DATA_NO.
                            strTable = "D32_SIR_BD"
                            strTableJpn = "仕入ボディ"
                            strCol = "SOUKO_CD"
                        ' Transfer headers hold both the receiving and the issuing warehouse, so
                        ' each column gets its own pass.
                        Case 8
                            strTable = "D41_NYUSYU_HD"
                            strTableJpn = "入出庫ヘッダ"
                            strCol = "NYUSOUKO_CD"
                        Case 9
                            strTable = "D41_NYUSYU_HD"
                            strTableJpn = "入出庫ヘッダ"
                            strCol = "SYUSOUKO_CD"
                        Case 10
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "SOUKO_CD"
                        Case 11
                            strTable = "D55_SEIBI_HD"
                            strTableJpn = "整備完了ヘッダ"
                            strCol = "SOUKO_CD"
                        Case 12
                            strTable = "DR02_MIT_BD_LOG"
                            strTableJpn = "見積履歴ボディ"
                            strCol = "SOUKO_CD"
                        Case 13
                            strTable = "DR07_JYU_BD_LOG"
                            strTableJpn = "受注履歴ボディ"
                            strCol = "SOUKO_CD"
                        Case 14
                            strTable = "DR12_URI_BD_LOG"
                            strTableJpn = "売上履歴ボディ"
                            strCol = "SOUKO_CD"
                        Case 15
                            strTable = "DR22_HTU_BD_LOG"
                            strTableJpn = "発注履歴ボディ"
                            strCol = "SOUKO_CD"
                        Case 16
                            strTable = "DR32_SIR_BD_LOG"
                            strTableJpn = "仕入履歴ボディ"
                            strCol = "SOUKO_CD"
                        Case 17
                            ' Log rows of transfers get the same two-column treatment as the live
                            ' transfer headers at j = 8 and 9.
                            strTable = "DR41_NYUSYU_HD_LOG"
                            strTableJpn = "入出庫履歴ヘッダ"
                            strCol = "NYUSOUKO_CD"
                        Case 18
                            strTable = "DR41_NYUSYU_HD_LOG"
                            strTableJpn = "入出庫履歴ヘッダ"
                            strCol = "SYUSOUKO_CD"
                        Case 19
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "SOUKO_CD"
                        Case 20
                            strTable = "DR55_SEIBI_HD_LOG"
                            strTableJpn = "整備完了履歴ヘッダ"
                            strCol = "SOUKO_CD"
                        ' The office master names a warehouse, so it follows the rename.
                        Case 21
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "SOUKO_CD"
                        Case 22
                            strTable = "M53_SOUKO_HIN"
                            strTableJpn = "倉庫別商品マスタ"
                            strCol = "SOUKO_CD"
                        ' Unit records hold SOUKO_CD and SOUKO_CD_NOW, and both are rewritten.
                        Case 23
                            strTable = "M57_TANPIN"
                            strTableJpn = "単品マスタ"
                            strCol = "SOUKO_CD"
                        Case 24
                            strTable = "M57_TANPIN"
                            strTableJpn = "単品マスタ"
                            strCol = "SOUKO_CD_NOW"
                        Case 25
                            ' Last warehouse step. The loop bound must stay equal to this case.
                            strTable = "R31_SOUKO_HIN"
                            strTableJpn = "倉庫別商品累計"
                            strCol = "SOUKO_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "倉庫コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only when every pair has finished and been logged.
            ChangeSoukoCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, without the case-variant check.
    ''' </summary>
    Public Function ChangeJigyouCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeJigyouCd = -255

        ' An exception anywhere below leaves -255 and writes the exception text and method name
        ' into PO_ErrMsg.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Jigyou(m_ChgList(i).OldCd,
                                         False)
                ' The office lookup takes only the code and one flag, with no usage filter, unlike
                ' the customer and supplier lookups.
                If iRet = 0 Then
                    ' The office name is a single trimmed field and becomes the history remark.
                    strBiko2 = gusrFK02_Jigyou.JIGYOU_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Jigyou(m_ChgList(i).NewCd,
                                         False)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                ' Thirty-seven steps, running from the office master through documents, logs,
                ' closing data, other masters and the customer and supplier totals.
                For j As Integer = 0 To 36
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The office master goes first, so a lock failure there stops the pair
                            ' before any reference changes.
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "JIGYOU_CD"
                        Case 1
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 2
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 3
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 4
                            strTable = "D21_HTU_HD"
                            strTableJpn = "発注ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 5
                            strTable = "D31_SIR_HD"
                            strTableJpn = "仕入ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 6
                            strTable = "D41_NYUSYU_HD"
                            strTableJpn = "入出庫ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 7
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 8
                            strTable = "D55_SEIBI_HD"
                            strTableJpn = "整備完了ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 9
                            strTable = "D57_SEIBIURI_HD"
                            strTableJpn = "整備売上ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 10
                            strTable = "D71_NYUKN_HD"
                            strTableJpn = "入金ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 11
                            strTable = "D81_SHA_HD"
                            strTableJpn = "支払ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 12
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 13
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 14
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 15
                            strTable = "DR21_HTU_HD_LOG"
                            strTableJpn = "発注履歴ボディ"
                            strCol = "JIGYOU_CD"
                        Case 16
                            strTable = "DR31_SIR_HD_LOG"
                            strTableJpn = "仕入履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 17
                            strTable = "DR41_NYUSYU_HD_LOG"
                            strTableJpn = "入出庫履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 18
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 19
                            strTable = "DR55_SEIBI_HD_LOG"
                            strTableJpn = "整備完了履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 20
                            strTable = "DR57_SEIBIURI_HD_LOG"
                            strTableJpn = "整備売上履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 21
                            strTable = "DR71_NYUKN_HD_LOG"
                            strTableJpn = "入金履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 22
                            strTable = "DR81_SHA_HD_LOG"
                            strTableJpn = "支払履歴ヘッダ"
                            strCol = "JIGYOU_CD"
                        Case 23
                            ' Billing closing data holds the office code directly and is rewritten
                            ' with the documents.
                            strTable = "LU10_SEIQ"
                            strTableJpn = "請求締切データ"
                            strCol = "JIGYOU_CD"
                        ' Section, customer, supplier and product masters name their office, so
                        ' they are rewritten with the documents.
                        Case 24
                            strTable = "M28_BUKA"
                            strTableJpn = "部課マスタ"
                            strCol = "JIGYOU_CD"
                        Case 25
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "JIGYOU_CD"
                        Case 26
                            strTable = "M34_NOUNYUSAKI"
                            strTableJpn = "納入先マスタ"
                            strCol = "JIGYOU_CD"
                        Case 27
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "JIGYOU_CD"
                        Case 28
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            strCol = "JIGYOU_CD"
                        Case 29
                            ' Unit records hold their office in SYOZOKU_JIGYOU_CD rather than in
                            ' JIGYOU_CD.
                            strTable = "M57_TANPIN"
                            strTableJpn = "単品M"
                            strCol = "SYOZOKU_JIGYOU_CD"
                        Case 30
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "JIGYOU_CD"
                        Case 31
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "JIGYOU_CD"
                        Case 32
                            strTable = "MR52_HIN_LOG"
                            strTableJpn = "商品履歴"
                            strCol = "JIGYOU_CD"
                        Case 33
                            strTable = "R11_URINYUKN"
                            strTableJpn = "得意先売上入金累計"
                            strCol = "JIGYOU_CD"
                        Case 34
                            strTable = "R12_SEIQ"
                            strTableJpn = "得意先請求累計"
                            strCol = "JIGYOU_CD"
                        Case 35
                            strTable = "R21_SIRSHA"
                            strTableJpn = "仕入先仕入支払累計"
                            strCol = "JIGYOU_CD"
                        Case 36
                            strTable = "R22_SIHA"
                            strTableJpn = "仕入先支払累計"
                            strCol = "JIGYOU_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "事業所コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeJigyouCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, without the case-variant check.
    ''' </summary>
    Public Function ChangeBukaCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeBukaCd = -255

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Buka(m_ChgList(i).OldCd,
                                         False, "")
                If iRet = 0 Then
                    ' The section name is a single trimmed field and becomes the history remark.
                    strBiko2 = gusrFK02_Buka.BUKA_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Buka(m_ChgList(i).NewCd,
                                         False, "")
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                ' Twenty-four steps: the section master, document headers, their logs, and last
                ' the staff master.
                For j As Integer = 0 To 23
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The section master goes first, so a lock failure there stops the
                            ' pair before documents change.
                            strTable = "M28_BUKA"
                            strTableJpn = "部課マスタ"
                            strCol = "BUKA_CD"
                        Case 1
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "BUKA_CD"
                        Case 2
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "BUKA_CD"
                        Case 3
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "BUKA_CD"
                        Case 4
                            strTable = "D21_HTU_HD"
                            strTableJpn = "発注ヘッダ"
                            strCol = "BUKA_CD"
                        Case 5
                            strTable = "D31_SIR_HD"
                            strTableJpn = "仕入ヘッダ"
                            strCol = "BUKA_CD"
                        Case 6
                            strTable = "D41_NYUSYU_HD"
                            strTableJpn = "入出庫ヘッダ"
                            strCol = "BUKA_CD"
                        Case 7
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "BUKA_CD"
                        Case 8
                            strTable = "D55_SEIBI_HD"
                            strTableJpn = "整備完了ヘッダ"
                            strCol = "BUKA_CD"
                        Case 9
                            strTable = "D57_SEIBIURI_HD"
                            strTableJpn = "整備売上ヘッダ"
                            strCol = "BUKA_CD"
                        Case 10
                            strTable = "D71_NYUKN_HD"
                            strTableJpn = "入金ヘッダ"
                            strCol = "BUKA_CD"
                        Case 11
                            strTable = "D81_SHA_HD"
                            strTableJpn = "支払ヘッダ"
                            strCol = "BUKA_CD"
                        Case 12
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 13
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 14
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 15
                            strTable = "DR21_HTU_HD_LOG"
                            strTableJpn = "発注履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 16
                            strTable = "DR31_SIR_HD_LOG"
                            strTableJpn = "発注履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 17
                            strTable = "DR41_NYUSYU_HD_LOG"
                            strTableJpn = "入出庫履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 18
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 19
                            strTable = "DR55_SEIBI_HD_LOG"
                            strTableJpn = "整備完了履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 20
                            strTable = "DR57_SEIBIURI_HD_LOG"
                            strTableJpn = "整備売上履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 21
                            strTable = "DR71_NYUKN_HD_LOG"
                            strTableJpn = "入金履歴ヘッダ"
                            strCol = "BUKA_CD"
                        Case 22
                            strTable = "DR81_SHA_HD_LOG"
                            strTableJpn = "支払履歴ヘッダ"
                            strCol = "BUKA_CD"
                        ' Staff rows name their section.
                        Case 23
                            strTable = "M29_TANTO"
                            strTableJpn = "担当者マスタ"
                            strCol = "BUKA_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "部課コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeBukaCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, without the case-variant check. It also renames the code in
    ''' every INPMAN column found by ChangeInpman.
    ''' </summary>
    Public Function ChangeTanCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeTanCd = -255

        ' An exception anywhere below, including in ChangeInpman, leaves -255 and the exception
        ' text.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Tanto(m_ChgList(i).OldCd,
                                         False, FK02Siyokbn.SiyoAll, "", "")
                If iRet = 0 Then
                    ' The staff name is a single trimmed field and becomes the history remark.
                    strBiko2 = gusrFK02_Tanto.TAN_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Tanto(m_ChgList(i).NewCd,
                                         False, FK02Siyokbn.SiyoAll, "", "")
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                ' Set once before the loop. Every j from 0 to 35 has a case, so each pass
                ' overwrites all three values before they are used.
                strTable = ""
                strTableJpn = ""
                strCol = ""

                ' Thirty-six steps. Several tables appear twice because they hold staff in two
                ' columns.
                For j As Integer = 0 To 35

                    Select Case j
                        Case 0
                            ' The staff master goes first, so a lock failure on the staff row
                            ' stops the pair before anything else changes.
                            strTable = "M29_TANTO"
                            strTableJpn = "担当者マスタ"
                            strCol = "TAN_CD"
                        ' C15_UNYO also receives the history entries from this tool. Its TAN_CD is
                        ' renamed here, before this pair's entry is written.
                        Case 1
                            strTable = "C15_UNYO"
                            strTableJpn = "運用設定マスタ"
                            strCol = "TAN_CD"
                        Case 2
                            strTable = "D01_MIT_HD"
                            strTableJpn = "見積ヘッダ"
                            strCol = "TAN_CD"
                        Case 3
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "TAN_CD"
                        Case 4
                            ' Order headers hold a second staff column, UNSO_TAN_CD, which is
                            ' rewritten in its own pass.
                            strTable = "D06_JYU_HD"
                            strTableJpn = "受注ヘッダ"
                            strCol = "UNSO_TAN_CD"
                        Case 5
                            strTable = "D11_URI_HD"
                            strTableJpn = "売上ヘッダ"
                            strCol = "TAN_CD"
                        Case 6
                            strTable = "D17_CAR_RENT"
                            strTableJpn = "自動車貸渡データ"
                            ' Rental data holds two staff columns, KASININ_TAN_CD_IN and
                            ' KASININ_TAN_CD_OUT, each rewritten in a separate pass.
                            strCol = "KASININ_TAN_CD_IN"
                        Case 7
                            strTable = "D17_CAR_RENT"
                            strTableJpn = "自動車貸渡データ"
                            strCol = "KASININ_TAN_CD_OUT"
                        Case 8
                            strTable = "D21_HTU_HD"
                            strTableJpn = "発注ヘッダ"
                            strCol = "TAN_CD"
                        Case 9
                            strTable = "D31_SIR_HD"
                            strTableJpn = "仕入ヘッダ"
                            strCol = "TAN_CD"
                        Case 10
                            strTable = "D41_NYUSYU_HD"
                            strTableJpn = "入出庫ヘッダ"
                            strCol = "TAN_CD"
                        Case 11
                            strTable = "D53_KENSYU_HD"
                            strTableJpn = "検収ヘッダ"
                            strCol = "TAN_CD"
                        Case 12
                            strTable = "D55_SEIBI_HD"
                            strTableJpn = "整備完了ヘッダ"
                            strCol = "TAN_CD"
                        Case 13
                            strTable = "D57_SEIBIURI_HD"
                            strTableJpn = "整備売上ヘッダ"
                            strCol = "TAN_CD"
                        Case 14
                            strTable = "D71_NYUKN_HD"
                            strTableJpn = "入金ヘッダ"
                            strCol = "TAN_CD"
                        Case 15
                            strTable = "D81_SHA_HD"
                            strTableJpn = "支払ヘッダ"
                            strCol = "TAN_CD"
                        Case 16
                            strTable = "DR01_MIT_HD_LOG"
                            strTableJpn = "見積履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 17
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 18
                            strTable = "DR06_JYU_HD_LOG"
                            strTableJpn = "受注履歴ヘッダ"
                            strCol = "UNSO_TAN_CD"
                        Case 19
                            strTable = "DR11_URI_HD_LOG"
                            strTableJpn = "売上履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 20
                            strTable = "DR21_HTU_HD_LOG"
                            strTableJpn = "発注履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 21
                            strTable = "DR31_SIR_HD_LOG"
                            strTableJpn = "仕入履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 22
                            strTable = "DR41_NYUSYU_HD_LOG"
                            strTableJpn = "入出庫履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 23
                            strTable = "DR53_KENSYU_HD_LOG"
                            strTableJpn = "検収履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 24
                            strTable = "DR55_SEIBI_HD_LOG"
                            strTableJpn = "整備完了履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 25
                            strTable = "DR57_SEIBIURI_HD_LOG"
                            strTableJpn = "整備売上履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 26
                            strTable = "DR71_NYUKN_HD_LOG"
                            strTableJpn = "入金履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 27
                            strTable = "DR81_SHA_HD_LOG"
                            strTableJpn = "支払履歴ヘッダ"
                            strCol = "TAN_CD"
                        Case 28
                            ' Permission rows keyed by staff code are rewritten so they stay with
                            ' the renamed staff member.
                            strTable = "M30_KENGEN"
                            strTableJpn = "担当者権限マスタ"
                            strCol = "TAN_CD"
                        Case 29
                            strTable = "M93_TANTO_YOSAN"
                            strTableJpn = "担当者予算マスタ"
                            strCol = "TAN_CD"
                        ' Closing data and the customer and supplier masters hold the sales staff
                        ' in EIG_TNT_CD.
                        Case 30
                            strTable = "LS10_SIHA"
                            strTableJpn = "支払締切データ"
                            strCol = "EIG_TNT_CD"
                        Case 31
                            strTable = "LU10_SEIQ"
                            strTableJpn = "請求締切データ"
                            strCol = "EIG_TNT_CD"
                        Case 32
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "EIG_TNT_CD"
                        Case 33
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "EIG_TNT_CD"
                        Case 34
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "EIG_TNT_CD"
                        Case 35
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "EIG_TNT_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function


                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '入力担当者列があるテーブルの処理
                iRet = ChangeInpman(m_ChgList(i).OldCd, m_ChgList(i).NewCd,
                                    PO_ErrMsg)
                ' INPMAN columns are renamed only after every listed column of this pair has
                ' succeeded, and before the history entry for the pair is written.
                If iRet < 0 Then Exit Function

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "担当者コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' 0 only after every pair's listed columns, INPMAN columns and history entry have all
            ' succeeded.
            ChangeTanCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, without the case-variant check.
    ''' </summary>
    Public Function ChangeKozaCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeKozaCd = -255

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_Koza(m_ChgList(i).OldCd,
                                        False, FK02Siyokbn.SiyoAll)
                If iRet = 0 Then
                    ' The account name is a single trimmed field and becomes the history remark.
                    strBiko2 = gusrFK02_Koza.KOZA_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_Koza(m_ChgList(i).NewCd,
                                        False, FK02Siyokbn.SiyoAll)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                ' Thirteen steps: the account master, payment and receipt bodies and their logs,
                ' the four office account columns, and the customer and supplier masters with
                ' their logs.
                For j As Integer = 0 To 12
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            strTable = "M24_KOZA"
                            strTableJpn = "口座マスタ"
                            strCol = "KOZA_CD"
                        Case 1
                            ' D72_NYUKN_BD is locked through D71_NYUKN_HD rows joined on DATA_NO.
                            strTable = "D72_NYUKN_BD"
                            strTableJpn = "入金ボディ"
                            strCol = "KOZA_CD"
                        Case 2
                            ' D82_SHA_BD is locked through D81_SHA_HD rows joined on DATA_NO.
                            strTable = "D82_SHA_BD"
                            strTableJpn = "支払ボディ"
                            strCol = "KOZA_CD"
                        Case 3
                            strTable = "DR72_NYUKN_BD_LOG"
                            strTableJpn = "入金履歴ボディ"
                            strCol = "KOZA_CD"
                        Case 4
                            strTable = "DR82_SHA_BD_LOG"
                            strTableJpn = "支払履歴ボディ"
                            strCol = "KOZA_CD"
                        ' The office master holds up to four accounts, and each column gets its
                        ' own pass.
                        Case 5
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "KOZA_CD_1"
                        Case 6
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "KOZA_CD_2"
                        Case 7
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "KOZA_CD_3"
                        Case 8
                            strTable = "M20_JIGYOUSYO"
                            strTableJpn = "事業所マスタ"
                            strCol = "KOZA_CD_4"
                        Case 9
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "KOZA_CD"
                        Case 10
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "KOZA_CD"
                        Case 11
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "KOZA_CD"
                        Case 12
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "KOZA_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "口座コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeKozaCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, covering the category master, billing closing data and the
    ''' customer master and history.
    ''' </summary>
    Public Function ChangeTokskBnrCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeTokskBnrCd = -255

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_TokskBnr(m_ChgList(i).OldCd,
                                        False)
                If iRet = 0 Then
                    ' The category name from the lookup result becomes the history remark.
                    strBiko2 = gusrFK02_TokskBnr.BNR_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_TokskBnr(m_ChgList(i).NewCd,
                                        False)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                For j As Integer = 0 To 3
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The category row goes first. Customer rows and their log follow at j
                            ' = 2 and 3, so they are only touched once the category row is locked.
                            strTable = "M31_TOKSK_BNR"
                            strTableJpn = "得意先分類マスタ"
                            strCol = "TOKSK_BNR_CD"
                        Case 1
                            strTable = "LU10_SEIQ"
                            strTableJpn = "請求締切データ"
                            strCol = "TOKSK_BNR_CD"
                        Case 2
                            strTable = "M32_TOKSK"
                            strTableJpn = "得意先マスタ"
                            strCol = "TOKSK_BNR_CD"
                        Case 3
                            strTable = "MR32_TOKSK_LOG"
                            strTableJpn = "得意先履歴"
                            strCol = "TOKSK_BNR_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "得意先分類コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeTokskBnrCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, covering the category master, payment closing data and the
    ''' supplier master and history.
    ''' </summary>
    Public Function ChangeSirskBnrCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeSirskBnrCd = -255

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_SirskBnr(m_ChgList(i).OldCd,
                                        False)
                If iRet = 0 Then
                    ' The category name from the lookup result becomes the history remark.
                    strBiko2 = gusrFK02_SirskBnr.BNR_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_SirskBnr(m_ChgList(i).NewCd,
                                        False)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                For j As Integer = 0 To 3
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The category row goes first. Supplier rows and their log follow at j
                            ' = 2 and 3.
                            strTable = "M41_SIRSK_BNR"
                            strTableJpn = "仕入先分類マスタ"
                            strCol = "SIRSK_BNR_CD"
                        Case 1
                            strTable = "LS10_SIHA"
                            strTableJpn = "支払締切データ"
                            strCol = "SIRSK_BNR_CD"
                        Case 2
                            strTable = "M42_SIRSK"
                            strTableJpn = "仕入先マスタ"
                            strCol = "SIRSK_BNR_CD"
                        Case 3
                            strTable = "MR42_SIRSK_LOG"
                            strTableJpn = "仕入先履歴"
                            strCol = "SIRSK_BNR_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "仕入先分類コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeSirskBnrCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    '***************************************************************************************
    '機能: 商品分類コード変更
    '引数: PI_Kbn.....商品分類区分(1.商品分類コード1 2.商品分類コード2 3.商品分類コード3)
    '***************************************************************************************
    Public Function ChangeHinBnrCd(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeHinBnrCd = -255

        ' Processes m_ChgList_HinBnr, not m_ChgList. Per pair it validates under the parent codes,
        ' rewrites the listed steps, writes one history entry and checks for cancel. Returns 0
        ' only when every pair finishes.
        Try
            ' Cleared first; each early exit below sets the reason or keeps the one written by
            ' LockRec, ChangeRec or the history writer.
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)
            ' Extra WHERE terms for the current step. The same string goes to both LockRec and
            ' ChangeRec, so the rows locked and the rows updated are chosen by the same filter.
            Dim strKeyCond As String    '変更キー制約文
            ' Upper bound of the step loop, chosen from PI_Kbn for each pair.
            Dim intLoopCnt As Integer   '更新回数

            'コードの変更
            For i As Integer = 0 To m_ChgList_HinBnr.Count - 1

                '旧コードが存在しているかチェック
                If PI_Kbn = "1" Then
                    ' Level 1 is looked up by code alone, with no parent.
                    iRet = FK02_Search_HinBnr1(m_ChgList_HinBnr(i).OldCd,
                                            False)
                ElseIf PI_Kbn = "2" Then
                    ' Lower levels are looked up under the parent codes taken from the input file.
                    ' So the old code must exist, and the new one must be free, only under that
                    ' parent.
                    iRet = FK02_Search_HinBnr2(m_ChgList_HinBnr(i).HinBnr1, m_ChgList_HinBnr(i).OldCd,
                                            False)
                Else
                    ' Every PI_Kbn other than "1" and "2" lands here, so "3", or any other text,
                    ' is looked up as level 3 under both parents.
                    iRet = FK02_Search_HinBnr3(m_ChgList_HinBnr(i).HinBnr1, m_ChgList_HinBnr(i).HinBnr2, m_ChgList_HinBnr(i).OldCd, False)
                End If

                If iRet = 0 Then
                    ' gusrFK02_HinBnr holds the lookup result for every level. Its name is read
                    ' before any rename so the history shows it.
                    strBiko2 = gusrFK02_HinBnr.BNR_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList_HinBnr(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList_HinBnr(i).OldCd & "] のチェックに失敗しました"
                    End If
                    ' This exit comes before any lock, so nothing changes for this pair.
                    Exit Function
                End If

                '新コードが存在していないかチェック
                If PI_Kbn = "1" Then
                    ' The new-code lookup uses the same level and parents as the old-code lookup.
                    ' A new code that is free under these parents passes even if it is used under
                    ' other parents.
                    iRet = FK02_Search_HinBnr1(m_ChgList_HinBnr(i).NewCd,
                                            False)
                ElseIf PI_Kbn = "2" Then
                    iRet = FK02_Search_HinBnr2(m_ChgList_HinBnr(i).HinBnr1, m_ChgList_HinBnr(i).NewCd,
                                            False)
                Else
                    iRet = FK02_Search_HinBnr3(m_ChgList_HinBnr(i).HinBnr1, m_ChgList_HinBnr(i).HinBnr2, m_ChgList_HinBnr(i).NewCd, False)
                End If

                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList_HinBnr(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList_HinBnr(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If
                ' Reset for each pair before the level decides the bound.
                intLoopCnt = 0
                ' Levels 1 and 2 run three steps (j = 0 to 2): the category row, the product
                ' column, and the lower category rows that carry this code as a parent key. Level
                ' 3 runs only j = 0 to 1, so no lower rows are rewritten for it.
                If PI_Kbn = "1" Or PI_Kbn = "2" Then
                    ' Levels 1 and 2 run steps 0 to 2.
                    intLoopCnt = 2
                Else
                    intLoopCnt = 1
                End If
                For j As Integer = 0 To intLoopCnt
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""
                    ' The key condition is rebuilt for every step. Each case appends its own
                    ' parts, and every part ends with " AND " as LockRec and ChangeRec require.
                    strKeyCond = ""

                    Select Case j
                        Case 0
                            strTable = "M51_HIN_BNR"
                            strTableJpn = "商品分類マスタ"
                            strCol = "HIN_BNR_CD"
                            ' The category row is matched by level and by both parent codes stored
                            ' in the list entry, so the same code under another parent is not
                            ' touched. For example, renaming level-2 code 10 under parent A leaves
                            ' code 10 under parent B as it is.
                            strKeyCond = " HIN_BNR_KBN = '" & PI_Kbn & "' AND " & vbCrLf
                            ' For a level-2 pair read with parent A, the terms read HIN_BNR_KBN =
                            ' '2' AND HIN_BNR_CD1 = 'A' AND HIN_BNR_CD2 = '' AND, because the
                            ' level-2 reader stores the level-2 parent blank.
                            strKeyCond = strKeyCond & " HIN_BNR_CD1 = '" & Replace(m_ChgList_HinBnr(i).HinBnr1, "'", "''") & "' AND " & vbCrLf
                            strKeyCond = strKeyCond & " HIN_BNR_CD2 = '" & Replace(m_ChgList_HinBnr(i).HinBnr2, "'", "''") & "' AND " & vbCrLf
                        Case 1
                            '商品マスタ
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            ' The product master has one column per level, so Kbn 2 targets
                            ' HIN_BNR_CD2. Levels 2 and 3 add the parent codes to the filter, so
                            ' only products under the same parents change.
                            strCol = "HIN_BNR_CD" & PI_Kbn
                            'K-NETはテーブルを分けていたのでここでキー制約を発行
                            If PI_Kbn = "1" Then
                                '第一の時は第一キーがテーブルのキー
                            ElseIf PI_Kbn = "2" Then
                                ' Level-2 products are narrowed by their level-1 code. Level 1
                                ' adds no term at all, so every product of this company with the
                                ' old level-1 code changes.
                                strKeyCond = strKeyCond & " HIN_BNR_CD1 = '" & Replace(m_ChgList_HinBnr(i).HinBnr1, "'", "''") & "' AND " & vbCrLf
                            Else
                                ' Level 3 narrows products by both parents, so only products under
                                ' that exact level-1 and level-2 pair change.
                                strKeyCond = strKeyCond & " HIN_BNR_CD1 = '" & Replace(m_ChgList_HinBnr(i).HinBnr1, "'", "''") & "' AND " & vbCrLf
                                strKeyCond = strKeyCond & " HIN_BNR_CD2 = '" & Replace(m_ChgList_HinBnr(i).HinBnr2, "'", "''") & "' AND " & vbCrLf
                            End If
                        Case 2
                            '分類マスタの下位変更（上位のキーの値を変更する場合の対応）
                            strTable = "M51_HIN_BNR"
                            strTableJpn = "商品分類マスタ"
                            ' Step 2 rewrites the parent key held by lower category rows. For
                            ' level 1 that is every row whose HIN_BNR_CD1 is the old code. For
                            ' level 2 it is rows whose HIN_BNR_CD2 is the old code under the same
                            ' level-1 parent. Without it those rows would keep pointing at the old
                            ' code.
                            If PI_Kbn = "1" Then
                                strCol = "HIN_BNR_CD1"
                            Else
                                strCol = "HIN_BNR_CD2"
                                strKeyCond = strKeyCond & " HIN_BNR_CD1 = '" & Replace(m_ChgList_HinBnr(i).HinBnr1, "'", "''") & "' AND " & vbCrLf
                            End If
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList_HinBnr(i).OldCd, PO_ErrMsg, strKeyCond)
                    ' A failure stops the run with the earlier steps of this pair already updated
                    ' and no history entry written for it.
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList_HinBnr(i).NewCd, m_ChgList_HinBnr(i).OldCd,
                                     PO_ErrMsg, strKeyCond)
                    If iRet < 0 Then Exit Function
                    ' The product history is locked and updated right after the product master,
                    ' with the same column and condition, so both keep the same category codes.
                    If strTable = "M52_HIN" Then
                        '商品履歴も更新（商品マスタ更新の場合｝
                        strTable = "MR52_HIN_LOG"
                        ' strTable is overwritten here, but the next pass resets it at the top, so
                        ' the switch affects only this extra lock and update.
                        strTableJpn = "商品履歴"
                        iRet = LockRec(strTable, strTableJpn, strCol,
                                        m_ChgList_HinBnr(i).OldCd, PO_ErrMsg, strKeyCond)
                        ' The product history uses the same column and key condition as the
                        ' product master, so a lock failure here names the history table.
                        If iRet < 0 Then Exit Function

                        iRet = ChangeRec(strTable, strTableJpn, strCol,
                                         m_ChgList_HinBnr(i).NewCd, m_ChgList_HinBnr(i).OldCd,
                                         PO_ErrMsg, strKeyCond)
                        If iRet < 0 Then Exit Function

                    End If
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' The level from PI_Kbn goes into the text, so Kbn 2 gives
                ' 商品分類コード2を[old]から[new]に変更.
                Dim strUnyouInfo2 As String = "商品分類コード" & PI_Kbn & "を[" & m_ChgList_HinBnr(i).OldCd & "]から[" &
                                               m_ChgList_HinBnr(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeHinBnrCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ChangeTokskCd, covering the maintenance category master, products, maintenance
    ''' prices and product history.
    ''' </summary>
    Public Function ChangeSeibiBnrCd(ByRef PO_ErrMsg As String) As Integer
        '処理終了コード
        ChangeSeibiBnrCd = -255

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            Dim iRet As Integer         '戻り値
            Dim strTable As String      'マスタテーブル名
            Dim strTableJpn As String   'マスタテーブル日本語名
            Dim strCol As String        '変更対象列
            Dim strBiko2 As String      '備考2(名称)

            'コードの変更
            For i As Integer = 0 To m_ChgList.Count - 1

                '旧コードが存在しているかチェック
                iRet = FK02_Search_SeibiBnr(m_ChgList(i).OldCd,
                                        False)
                If iRet = 0 Then
                    ' The category name from the lookup result becomes the history remark.
                    strBiko2 = gusrFK02_SeibiBnr.BNR_NM.Trim
                Else
                    If iRet = 15 Then
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                    Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                    End If
                    Exit Function
                End If

                '新コードが存在していないかチェック
                iRet = FK02_Search_SeibiBnr(m_ChgList(i).NewCd,
                                        False)
                If iRet = 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                    Exit Function
                ElseIf iRet < 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                    Exit Function
                End If

                For j As Integer = 0 To 3
                    strTable = ""
                    strTableJpn = ""
                    strCol = ""

                    Select Case j
                        Case 0
                            ' The category row goes first, so a lock failure there stops the pair
                            ' before products or prices change.
                            strTable = "M72_SEIBI_BNR"
                            strTableJpn = "整備分類マスタ"
                            strCol = "SEIBI_BNR_CD"
                        Case 1
                            strTable = "M52_HIN"
                            strTableJpn = "商品マスタ"
                            strCol = "SEIBI_BNR_CD"
                        Case 2
                            strTable = "M71_SEIBI_TANKA"
                            strTableJpn = "整備単価マスタ"
                            strCol = "SEIBI_BNR_CD"
                        Case 3
                            strTable = "MR52_HIN_LOG"
                            strTableJpn = "商品履歴"
                            strCol = "SEIBI_BNR_CD"
                    End Select

                    'ロックする
                    iRet = LockRec(strTable, strTableJpn, strCol,
                                   m_ChgList(i).OldCd, PO_ErrMsg)
                    If iRet < 0 Then Exit Function

                    iRet = ChangeRec(strTable, strTableJpn, strCol,
                                     m_ChgList(i).NewCd, m_ChgList(i).OldCd,
                                     PO_ErrMsg, "")
                    If iRet < 0 Then Exit Function
                Next

                '運用設定マスタに履歴を書き込む
                Dim strPgID As String = "F70"
                Dim strRecKey As String = ""
                Dim strUnyouInfo1 As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff",
                                                                        System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim strUnyouInfo2 As String = "整備分類コードを[" & m_ChgList(i).OldCd & "]から[" &
                                               m_ChgList(i).NewCd & "]に変更"
                iRet = FK01_WriteUnyoInfo(strPgID, strRecKey, strUnyouInfo1, strUnyouInfo2, PO_ErrMsg,
                                          False, False,
                                          m_chgTime & " " & m_inpmanNm, strBiko2, "") 'INPMANヒストリーに残したいので第６引数にINPMANを渡す
                If iRet < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Exit Function
                End If

                'カウントアップ
                m_frmSyori.CountUp(0)

                '画面に処理を戻す(連打でキャンセルボタンが押せるように)
                Application.DoEvents()

                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If
            Next

            ' Reached only after every pair is renamed and logged.
            ChangeSeibiBnrCd = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' 入力担当者列を持つテーブルのコード変更
    ''' </summary>
    ''' <param name="PI_OldCd">変更されるコード</param>
    ''' <param name="PI_NewCd">変更後のコード</param>
    ''' <param name="PO_ErrMsg">エラーMSG</param>
    ''' <returns>0...正常終了 -255...異常終了</returns>
    ''' <remarks></remarks>
    Public Function ChangeInpman(ByVal PI_OldCd As String,
                                 ByVal PI_NewCd As String,
                                 ByRef PO_ErrMsg As String) As Integer

        'DB検索結果
        Dim dsData As DataSet = Nothing

        Dim strSql As String '総合SQL文

        ' Stays -255 unless every table found is locked and updated, or the table list comes back
        ' as Inv.
        ChangeInpman = -255

        '初期処理
        Try
            ' Cleared first, so a later helper failure leaves only that helper's message.
            PO_ErrMsg = ""

            '-------------------------------------------------------------------
            '総合SQL文を作成
            '-------------------------------------------------------------------
            strSql = ""

            ' Lists every user table (xtype 'U') that has a column named INPMAN, using the SQL
            ' Server catalog views sysobjects and syscolumns. Names starting with W are skipped.
            ' Tables added later are picked up without any change here.
            strSql = "SELECT "
            ' Only the table name is selected. The column is known to be INPMAN because the WHERE
            ' clause asks for it.
            strSql += " SYSOBJ.name AS TABLE_NAME "
            strSql += "FROM "
            strSql += " syscolumns AS SYSCOL, "
            strSql += " sysobjects AS SYSOBJ "
            strSql += "WHERE "
            strSql += " SYSOBJ.xtype = 'U' AND "
            strSql += " SYSCOL.id = SYSOBJ.id AND "
            strSql += " SYSCOL.name = 'INPMAN' AND "
            strSql += " SYSOBJ.name NOT LIKE 'W%' "
            ' Name order fixes the order in which tables are locked and updated, so a failure
            ' always stops at the same table for the same data.
            strSql += "ORDER BY SYSOBJ.name"

            '-------------------------------------------------------------------
            'SQL文実行
            '-------------------------------------------------------------------
            dsData = New DataSet

            ' Inv is handled exactly like Ok, so the table list is read from dsData in both cases.
            Select Case gcnnMain.ExecuteAdapter(strSql, dsData, "")
                Case Com01Def.Com01Err.Ok, Com01Def.Com01Err.Inv
                    Dim dtTable As DataTable
                    ' The first table of the result holds one row per user table that has an
                    ' INPMAN column.
                    dtTable = dsData.Tables(0)

                    ' Tables are locked and updated one at a time in name order. A failure stops
                    ' at that table, and the tables before it have already been updated.
                    For i As Integer = 0 To dtTable.Rows.Count - 1
                        ' Only these exact table names are skipped. Any other table found above
                        ' must also have CNTER and KAISYA_CD, because LockRec and ChangeRec use
                        ' both.
                        If dtTable.Rows(i)("TABLE_NAME").ToString = "C21_NENGO" Or
                            dtTable.Rows(i)("TABLE_NAME").ToString = "M01_KAZEI_HD" Or
                            dtTable.Rows(i)("TABLE_NAME").ToString = "M01_KAZEI_BD" Then
                            ' A skipped table is neither locked nor updated.
                            Continue For  'してはいけないテーブルは除外
                        End If

                        'ロックする
                        If LockRec(dtTable.Rows(i)("TABLE_NAME").ToString, "",
                                        "INPMAN", PI_OldCd,
                                        PO_ErrMsg) < 0 Then
                            ' LockRec is given a blank display name, so its message shows the raw
                            ' table name.
                            Exit Function
                        End If

                        '変更する
                        If ChangeRec(dtTable.Rows(i)("TABLE_NAME").ToString, "",
                                         "INPMAN", PI_NewCd, PI_OldCd,
                                         PO_ErrMsg, "") < 0 Then
                            Exit Function
                        End If
                    Next

                    '終了処理
                    dsData.Dispose()
                    ' Released here on the normal path. Finally then finds Nothing and does
                    ' nothing more.
                    dsData = Nothing

                    ' 0 only after every found table, except the three excluded names, has been
                    ' locked and updated.
                    ChangeInpman = 0
                    Exit Function

                Case Else
                    ' Any other result code, including a lock error, ends here before any table is
                    ' touched.
                    PO_ErrMsg = "入力担当者列があるテーブル名の取得に失敗しました"
                    Exit Function
            End Select

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            ' -255 is kept, and the message holds the exception text, the module type and the
            ' method name.
            Exit Function
        Finally
            '終了処理
            Try
                ' Finally also covers the error and early-exit paths, where dsData may still hold
                ' the result set.
                If dsData IsNot Nothing Then dsData.Dispose() : dsData = Nothing
            Catch ex As Exception
                '5/14-1
            End Try
        End Try

    End Function
    ''' <summary>
    ''' コード変更するためのロック
    ''' </summary>
    ''' <param name="PI_Table">変更対象のテーブル</param>
    ''' <param name="PI_TableJpn">変更対象のテーブルの名前(日本語)</param>
    ''' <param name="PI_Col">変更対象の列(キーになるもの)</param>
    ''' <param name="PI_OldCd">変更対象コード</param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns>0...正常終了 -255...異常終了</returns>
    ''' <remarks></remarks>
    Public Function LockRec(ByVal PI_Table As String,
                                    ByVal PI_TableJpn As String,
                                    ByVal PI_Col As String,
                                    ByVal PI_OldCd As String,
                                    ByRef PO_ErrMsg As String,
                                    Optional ByVal PI_OtherCond As String = "") As Integer
        'DB検索結果
        Dim ds As DataSet = Nothing

        Dim strSql As String '総合SQL文

        ' Stays -255 on every early exit. Only a completed SELECT sets 0, and PO_ErrMsg then holds
        ' the reason for any failure.
        LockRec = -255

        '初期処理
        Try
            ' Cleared first, so the caller sees only this call's message.
            PO_ErrMsg = ""

            ' A blank display name falls back to the table name. ChangeInpman relies on this,
            ' since it passes "" for every table it finds.
            If PI_TableJpn = "" Then
                PI_TableJpn = PI_Table
            End If

            'SQL文作成
            strSql = ""

            ' Every table that reaches the default branch must have a CNTER column and a KAISYA_CD
            ' column. The SELECT names CNTER, and every statement here and in ChangeRec filters on
            ' the company code gstrKaiCd.
            Select Case PI_Table
                Case "D07_JYU_BD"
                    ' For this body table the UPDLOCK goes on the owning header rows. They are
                    ' found by joining the body rows that hold the old code on the document
                    ' number, so the whole document is held while its body column is rewritten.
                    ' PI_OtherCond is not used in any of the join branches.
                    strSql = "SELECT H.CNTER FROM D06_JYU_HD AS H WITH (UPDLOCK) "
                    strSql += "INNER JOIN " & PI_Table & " AS B ON "
                    strSql += " B." & PI_Col & "  = '" & Replace(PI_OldCd, "'", "''") & "' AND "
                    ' The company filter is applied to both body and header, so documents of
                    ' another company with the same code are not locked.
                    strSql += " B.JDATA_NO = H.JDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    ' Only header rows that have at least one body row holding the old code are
                    ' selected, so other order headers stay unlocked.
                    strSql += "WHERE H.KAISYA_CD = '" & gstrKaiCd & "' "

                Case "D22_HTU_BD"
                    ' Purchase-order bodies join their header on HDATA_NO.
                    strSql = "SELECT H.CNTER FROM D21_HTU_HD AS H WITH (UPDLOCK) "
                    strSql += "INNER JOIN " & PI_Table & " AS B ON "
                    strSql += " B." & PI_Col & "  = '" & Replace(PI_OldCd, "'", "''") & "' AND "
                    strSql += " B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    strSql += "WHERE "
                    strSql += " H.KAISYA_CD = '" & gstrKaiCd & "' "

                ' These five bodies share one pattern, and only the header table differs.
                Case "D12_URI_BD", "D32_SIR_BD", "D42_NYUSYU_BD", "D72_NYUKN_BD", "D82_SHA_BD"
                    Dim strHead As String
                    Select Case PI_Table
                        Case "D12_URI_BD"
                            strHead = "D11_URI_HD"
                        Case "D32_SIR_BD"
                            strHead = "D31_SIR_HD"
                        Case "D42_NYUSYU_BD"
                            strHead = "D41_NYUSYU_HD"
                        Case "D72_NYUKN_BD"
                            strHead = "D71_NYUKN_HD"
                        Case Else
                            ' The outer case admits five names, so this branch is reached only by
                            ' D82_SHA_BD.
                            strHead = "D81_SHA_HD"

                    End Select

                    ' In this branch header and body are joined on DATA_NO. The two cases above
                    ' join on JDATA_NO and HDATA_NO instead.
                    strSql = "SELECT H.CNTER FROM " & strHead & " AS H WITH (UPDLOCK) "
                    strSql += "INNER JOIN " & PI_Table & " AS B ON "
                    strSql += " B." & PI_Col & "  = '" & Replace(PI_OldCd, "'", "''") & "' AND "
                    strSql += " B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    ' WHERE has no trailing space here, and the next fragment starts with one.
                    strSql += "WHERE"
                    strSql += " H.KAISYA_CD = '" & gstrKaiCd & "' "
                Case Else
                    ' Default branch: lock the rows that hold the old code. PI_OtherCond is
                    ' spliced between the code test and the company test, so it must be empty or
                    ' end with " AND ". For example, column GENBA_CD, old code G1 and condition "
                    ' TOKSK_CD = 'C1' AND " give WHERE GENBA_CD = 'G1' AND TOKSK_CD = 'C1' AND
                    ' KAISYA_CD = company.
                    strSql = "SELECT CNTER FROM " & PI_Table & " WITH (UPDLOCK) WHERE "
                    strSql += PI_Col & "  = '" & Replace(PI_OldCd, "'", "''") & "' AND "
                    ' Inserted verbatim between the code test and the company test. Any quoting
                    ' inside it must already be done by the caller.
                    strSql += PI_OtherCond
                    ' The company filter always comes last, so it applies whatever PI_OtherCond
                    ' holds.
                    strSql += " KAISYA_CD = '" & gstrKaiCd & "' "
            End Select

            ' A fresh DataSet receives the selected CNTER values and is released below.
            ds = New DataSet

            ' UPDLOCK keeps the selected rows until the enclosing transaction ends. LockErr means
            ' another session already holds them. Inv, which ReadRireki treats as zero rows, is
            ' accepted with Ok, so a table with no row for the old code is not an error.
            Select Case gcnnMain.ExecuteAdapter(strSql, ds, "")
                Case Com01Def.Com01Err.LockErr '//ロックエラー
                    PO_ErrMsg = "他の端末または他の処理で処理中のためロックできません。(" & PI_TableJpn & ")"
                    ' -255 is kept, and the message names the busy table.
                    Exit Function
                Case Com01Def.Com01Err.Ok, Com01Def.Com01Err.Inv '//成功した場合
                    '次処理へ
                Case Else
                    ' Any other result code stops here with a message naming the table.
                    PO_ErrMsg = "ロックに失敗しました。(" & PI_TableJpn & ")"
                    Exit Function
            End Select

            ' The CNTER values are never read. The SELECT runs only for the locks it takes.
            ds.Dispose()
            ds = Nothing

            ' 0 only after the SELECT completed with Ok or Inv.
            LockRec = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        Finally
            '終了処理
            Try
                If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
            Catch ex As Exception
                '5/14-1
            End Try
        End Try
    End Function
    ''' <summary>
    ''' コード変更する
    ''' </summary>
    ''' <param name="PI_Table">変更対象のテーブル</param>
    ''' <param name="PI_TableJpn">変更対象のテーブルの名前</param>
    ''' <param name="PI_Col">変更対象の列(キーになるもの)</param>
    ''' <param name="PI_NewCd">新コード</param>
    ''' <param name="PI_OldCd">変更対象コード</param>
    ''' <param name="PO_ErrMsg">エラーMSG</param>
    ''' <returns>0...正常終了 -255...異常終了</returns>
    ''' <remarks></remarks>
    Public Function ChangeRec(ByVal PI_Table As String,
                                  ByVal PI_TableJpn As String,
                                  ByVal PI_Col As String,
                                  ByVal PI_NewCd As String,
                                  ByVal PI_OldCd As String,
                                  ByRef PO_ErrMsg As String,
                                  ByVal PI_OtherCond As String
                                  ) As Integer

        ' Built fresh for each call from the arguments and the company code.
        Dim strSql As String '総合SQL文

        ' Returns 0 only when the UPDATE runs. Every other path keeps -255 and leaves the reason
        ' in PO_ErrMsg.
        ChangeRec = -255

        '初期処理
        Try
            ' Cleared first, so a stale message from an earlier step never reaches the caller.
            PO_ErrMsg = ""

            If PI_TableJpn = "" Then
                ' A blank display name arrives from ChangeInpman, which passes "" for each table
                ' it finds.
                PI_TableJpn = PI_Table
            End If

            'SQL文作成
            strSql = ""
            ' Quotes in both codes are doubled before they are embedded, so old code A'1 becomes
            ' 'A''1'. PI_Table, PI_Col and PI_OtherCond go in as given, so callers pass plain
            ' column names and an already escaped condition.
            strSql = "UPDATE " & PI_Table & " SET " & PI_Col & " = '" & Replace(PI_NewCd, "'", "''") & "' "
            ' The old-code test comes first in the WHERE clause, then any extra terms, then the
            ' company.
            strSql += "WHERE "
            ' Same rule as LockRec: PI_OtherCond must be empty or end with " AND ", because the
            ' company filter is appended directly after it.
            strSql += PI_Col & " = '" & Replace(PI_OldCd, "'", "''") & "' AND "
            ' Inserted verbatim, with the same " AND " ending rule as in LockRec.
            strSql += PI_OtherCond
            ' The company filter always comes last, so rows of other companies are never
            ' rewritten.
            strSql += " KAISYA_CD = '" & gstrKaiCd & "' "

            ' Inv is accepted with Ok, so an UPDATE that touches no row does not stop the run.
            ' Only a lock error or another failure code returns -255.
            Select Case gcnnMain.RunSql(strSql, 0)
                ' A lock error names the table through PI_TableJpn.
                Case Com01Def.Com01Err.LockErr '//ロックエラー
                    PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(" & PI_TableJpn & ")"
                    Exit Function
                Case Com01Def.Com01Err.Ok, Com01Def.Com01Err.Inv '//成功した場合
                    '次処理へ
                Case Else
                    PO_ErrMsg = "更新に失敗しました。（" & PI_TableJpn & ")"
                    Exit Function
            End Select


            ' 0 only after RunSql reported Ok or Inv.
            ChangeRec = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try
    End Function
    ''' <summary>
    ''' Reads old/new pairs into m_ChgList. Entries already in the list are kept. If a line fails,
    ''' the pairs read from earlier lines stay in the list and -255 is returned.
    ''' </summary>
    Public Function ReadFile(ByVal PI_FilePath As String,
                                  ByVal PI_Skip1Line As Boolean,
                                  ByRef PO_ErrMsg As String) As Integer
        'テキストファイル読み込み用
        Dim sr As System.IO.StreamReader = Nothing

        ' Stays -255 on every early exit, and PO_ErrMsg then gives the reason with the line
        ' number.
        ReadFile = -255

        Try
            ' Cleared first, so an earlier call's message is not carried over.
            PO_ErrMsg = ""

            ' Holds one raw line at a time, before it is split and trimmed.
            Dim txt As String       '読み込んだテキストの値
            Dim txtAry() As String  '旧コードと新コードを分けたテキストの値

            'ファイルのオープン
            'Shift JIS で開く
            Try
                ' Open failures such as a missing file or denied access get this fixed message,
                ' and the exception text is dropped.
                sr = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
                '2010/12/01　追加START
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Exit Function
                '　　　　　　追加END
            End Try

            ' rCnt counts every physical line, including a skipped header, so the line numbers in
            ' messages match the file.
            Dim rCnt = 1 '1行目はrCnt=1とする

            'データを読み込む
            While sr.EndOfStream = False

                'テキスト読み込み
                txt = sr.ReadLine

                'データ設定
                If (PI_Skip1Line And rCnt = 1) = False Then
                    ' Split on tabs only. "C01<TAB>C100" gives two fields, while "C01 C100" with a
                    ' space gives one field and fails the count check.
                    txtAry = Split(txt, vbTab)
                    '項目が２つではない
                    If txtAry.Length <> 2 Then
                        ' A blank line within the file gives one field and stops the read with
                        ' this message.
                        PO_ErrMsg = rCnt & "行目の項目が２つではありません。１行に旧コードと新コードの２つを指定してください"
                        Exit Function
                    End If
                    '旧コードがブランク
                    If txtAry(0).Trim = "" Then
                        ' A field made only of spaces counts as blank.
                        PO_ErrMsg = rCnt & "行目の旧コードがありません。"
                        Exit Function
                    End If
                    '新コードがブランク
                    If txtAry(1).Trim = "" Then
                        ' Same rule for the new code: spaces alone count as blank.
                        PO_ErrMsg = rCnt & "行目の新コードがありません。"
                        Exit Function
                    End If
                    '新旧ともにコードがある場合に旧コードと新コードが同一かをチェックする
                    If txtAry(0).Trim = txtAry(1).Trim Then
                        ' Trimmed values are compared, so "C01 " and "C01" count as the same code.
                        PO_ErrMsg = rCnt & "行目の旧コードと新コードが同じです。"
                        Exit Function
                    End If

                    '変更リストに追加する
                    Dim cdws As ChgInfo
                    ' Both codes are stored trimmed, so spaces around them in the file never reach
                    ' the lookups or the SQL.
                    cdws.Initialize(txtAry(0).Trim, txtAry(1).Trim)
                    ' Appended after any entries already in the list. A repeated old code is not
                    ' detected here.
                    m_ChgList.Add(cdws)

                End If

                rCnt += 1

            End While

            'ファイルのクローズ・オブジェクト破棄
            sr.Close()
            ' Closing and disposing here means Finally finds sr as Nothing on the normal path.
            sr.Dispose()
            sr = Nothing

            ' 0 only after the whole file is read, including a file with only the skipped header
            ' or no lines at all.
            ReadFile = 0
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            ' Frame 0 of a new StackTrace is this method, so the message ends with the module type
            ' and the method name after the exception text.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            ' -255 is kept, and the message holds the exception text and method name.
            Exit Function
        Finally
            '終了処理
            Try
                '5/14-1
                If sr IsNot Nothing Then sr.Close() : sr.Dispose() : sr = Nothing
            Catch ex As Exception

            End Try
        End Try

    End Function
    ''' <summary>
    ''' Reads site pairs into m_ChgList. Each line needs exactly three tab-separated fields, and the
    ''' third becomes OyaCd; as in ReadFile, entries already in the list are kept.
    ''' </summary>
    Public Function ReadFile_Genba(ByVal PI_FilePath As String,
                                  ByVal PI_Skip1Line As Boolean,
                                  ByRef PO_ErrMsg As String) As Integer
        'テキストファイル読み込み用
        Dim sr As System.IO.StreamReader = Nothing

        ' Stays -255 on every early exit, and PO_ErrMsg gives the reason.
        ReadFile_Genba = -255

        Try
            PO_ErrMsg = ""

            Dim txt As String       '読み込んだテキストの値
            Dim txtAry() As String  '旧コードと新コードを分けたテキストの値

            'ファイルのオープン
            'Shift JIS で開く
            Try
                ' The file is opened as Shift-JIS, the same as the other readers.
                sr = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
                '2010/12/01　追加START
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Exit Function
                '　　　　　　追加END
            End Try

            ' The count starts at 1 and includes a skipped header, so messages name the physical
            ' line.
            Dim rCnt = 1 '1行目はrCnt=1とする

            'データを読み込む
            While sr.EndOfStream = False

                'テキスト読み込み
                txt = sr.ReadLine

                'データ設定
                If (PI_Skip1Line And rCnt = 1) = False Then
                    ' Site files have three fields: old site code, new site code, then the
                    ' customer code. The customer code goes to OyaCd and scopes every site lookup
                    ' and update.
                    txtAry = Split(txt, vbTab)
                    '項目が３つではない
                    If txtAry.Length <> 3 Then
                        ' A line with two or four fields stops the read here, with earlier lines
                        ' already added.
                        PO_ErrMsg = rCnt & "行目の項目が３つではありません。１行に旧コードと新コード、得意先コードの３つを指定してください"
                        Exit Function
                    End If
                    '旧コードがブランク
                    If txtAry(0).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の旧コードがありません。"
                        Exit Function
                    End If
                    '新コードがブランク
                    If txtAry(1).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の新コードがありません。"
                        Exit Function
                    End If
                    '新旧ともにコードがある場合に旧コードと新コードが同一かをチェックする
                    If txtAry(0).Trim = txtAry(1).Trim Then
                        ' Trimmed old and new site codes are compared, so "001 " and "001" count
                        ' as the same code.
                        PO_ErrMsg = rCnt & "行目の旧コードと新コードが同じです。"
                        Exit Function
                    End If

                    '変更リストに追加する
                    Dim cdws As ChgInfo
                    ' All three fields are trimmed before storage, so the customer code used in
                    ' the lock filter has no stray spaces.
                    cdws.Initialize(txtAry(0).Trim, txtAry(1).Trim, txtAry(2).Trim)
                    ' Appended after any existing entries in m_ChgList.
                    m_ChgList.Add(cdws)

                End If

                rCnt += 1

            End While

            'ファイルのクローズ・オブジェクト破棄
            sr.Close()
            sr.Dispose()
            sr = Nothing

            ' 0 only after the whole file is read.
            ReadFile_Genba = 0
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            Exit Function
        Finally
            '終了処理
            Try
                '5/14-1
                If sr IsNot Nothing Then sr.Close() : sr.Dispose() : sr = Nothing
            Catch ex As Exception

            End Try
        End Try

    End Function
    ''' <summary>
    ''' Reads level-1 category pairs into m_ChgList_HinBnr, not m_ChgList. Each line needs exactly
    ''' two tab-separated fields.
    ''' </summary>
    Public Function ReadFile_HinBnr(ByVal PI_FilePath As String,
                                  ByVal PI_Skip1Line As Boolean,
                                  ByRef PO_ErrMsg As String) As Integer
        'テキストファイル読み込み用
        Dim sr As System.IO.StreamReader = Nothing

        ' Stays -255 on every early exit.
        ReadFile_HinBnr = -255

        Try
            PO_ErrMsg = ""

            Dim txt As String       '読み込んだテキストの値
            Dim txtAry() As String  '旧コードと新コードを分けたテキストの値

            'ファイルのオープン
            'Shift JIS で開く
            Try
                ' Opened as Shift-JIS, like the other readers.
                sr = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
                '2010/12/01　追加START
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Exit Function
                '　　　　　　追加END
            End Try

            Dim rCnt = 1 '1行目はrCnt=1とする

            'データを読み込む
            While sr.EndOfStream = False

                'テキスト読み込み
                txt = sr.ReadLine

                'データ設定
                If (PI_Skip1Line And rCnt = 1) = False Then
                    ' Level-1 category files have two fields: old and new code.
                    txtAry = Split(txt, vbTab)
                    '項目が２つではない
                    If txtAry.Length <> 2 Then
                        ' Any field count other than two stops the read here.
                        PO_ErrMsg = rCnt & "行目の項目が２つではありません。１行に旧コードと新コードの２つを指定してください"
                        Exit Function
                    End If
                    '旧コードがブランク
                    If txtAry(0).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の旧コードがありません。"
                        Exit Function
                    End If
                    '新コードがブランク
                    If txtAry(1).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の新コードがありません。"
                        Exit Function
                    End If
                    '新旧ともにコードがある場合に旧コードと新コードが同一かをチェックする
                    If txtAry(0).Trim = txtAry(1).Trim Then
                        PO_ErrMsg = rCnt & "行目の旧コードと新コードが同じです。"
                        Exit Function
                    End If

                    '変更リストに追加する
                    Dim cdws As ChgInfo_HinBnr
                    ' Level-1 entries carry no parent codes, so both are stored blank.
                    ' ChangeHinBnrCd still puts them into the category key condition.
                    cdws.Initialize(txtAry(0).Trim, txtAry(1).Trim, "", "")
                    ' Appended after any existing entries in m_ChgList_HinBnr.
                    m_ChgList_HinBnr.Add(cdws)

                End If

                rCnt += 1

            End While

            'ファイルのクローズ・オブジェクト破棄
            sr.Close()
            sr.Dispose()
            sr = Nothing

            ' 0 only after the whole file is read.
            ReadFile_HinBnr = 0
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            Exit Function
        Finally
            '終了処理
            Try
                '5/14-1
                If sr IsNot Nothing Then sr.Close() : sr.Dispose() : sr = Nothing
            Catch ex As Exception

            End Try
        End Try

    End Function

    ''' <summary>
    ''' Reads level-2 category pairs into m_ChgList_HinBnr. Each line needs three fields, and the
    ''' third, the level-1 parent, must not be blank.
    ''' </summary>
    Public Function ReadFile_HinBnr2(ByVal PI_FilePath As String,
                                  ByVal PI_Skip1Line As Boolean,
                                  ByRef PO_ErrMsg As String) As Integer
        'テキストファイル読み込み用
        Dim sr As System.IO.StreamReader = Nothing

        ' Stays -255 on every early exit.
        ReadFile_HinBnr2 = -255

        Try
            PO_ErrMsg = ""

            Dim txt As String       '読み込んだテキストの値
            Dim txtAry() As String  '旧コードと新コードを分けたテキストの値

            'ファイルのオープン
            'Shift JIS で開く
            Try
                ' Opened as Shift-JIS, like the other readers.
                sr = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
                '2010/12/01　追加START
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Exit Function
                '　　　　　　追加END
            End Try

            Dim rCnt = 1 '1行目はrCnt=1とする

            'データを読み込む
            While sr.EndOfStream = False

                'テキスト読み込み
                txt = sr.ReadLine

                'データ設定
                If (PI_Skip1Line And rCnt = 1) = False Then
                    ' Level-2 category files have three fields: old code, new code, and the
                    ' level-1 parent, which must not be blank.
                    txtAry = Split(txt, vbTab)
                    '項目が３つではない
                    If txtAry.Length <> 3 Then
                        ' The level-1 label shown in the message is the text held in gstrHIN_BNR1.
                        PO_ErrMsg = rCnt & "行目の項目が３つではありません。１行に旧コードと新コードと" & gstrHIN_BNR1 & "コードの３つを指定してください"
                        Exit Function
                    End If
                    '旧コードがブランク
                    If txtAry(0).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の旧コードがありません。"
                        Exit Function
                    End If
                    '新コードがブランク
                    If txtAry(1).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の新コードがありません。"
                        Exit Function
                    End If
                    '第一分類コードがブランク
                    If txtAry(2).Trim = "" Then
                        ' A parent made only of spaces counts as blank and stops the read.
                        PO_ErrMsg = rCnt & "行目の" & gstrHIN_BNR1 & "コードがありません。"
                        Exit Function
                    End If
                    '新旧ともにコードがある場合に旧コードと新コードが同一かをチェックする
                    If txtAry(0).Trim = txtAry(1).Trim Then
                        PO_ErrMsg = rCnt & "行目の旧コードと新コードが同じです。"
                        Exit Function
                    End If

                    '変更リストに追加する
                    Dim cdws As ChgInfo_HinBnr
                    ' The level-2 parent slot is stored blank.
                    cdws.Initialize(txtAry(0).Trim, txtAry(1).Trim, txtAry(2).Trim, "")
                    ' Appended after any existing entries in m_ChgList_HinBnr.
                    m_ChgList_HinBnr.Add(cdws)

                End If

                rCnt += 1

            End While

            'ファイルのクローズ・オブジェクト破棄
            sr.Close()
            sr.Dispose()
            sr = Nothing

            ' 0 only after the whole file is read.
            ReadFile_HinBnr2 = 0
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            Exit Function
        Finally
            '終了処理
            Try
                '5/14-1
                If sr IsNot Nothing Then sr.Close() : sr.Dispose() : sr = Nothing
            Catch ex As Exception

            End Try
        End Try

    End Function
    ''' <summary>
    ''' Reads level-3 category pairs into m_ChgList_HinBnr. Each line needs four fields: old, new,
    ''' level-1 parent and level-2 parent.
    ''' </summary>
    Public Function ReadFile_HinBnr3(ByVal PI_FilePath As String,
                                  ByVal PI_Skip1Line As Boolean,
                                  ByRef PO_ErrMsg As String) As Integer
        'テキストファイル読み込み用
        Dim sr As System.IO.StreamReader = Nothing

        ' Stays -255 on every early exit.
        ReadFile_HinBnr3 = -255

        Try
            PO_ErrMsg = ""

            Dim txt As String       '読み込んだテキストの値
            Dim txtAry() As String  '旧コードと新コードを分けたテキストの値

            'ファイルのオープン
            'Shift JIS で開く
            Try
                ' Opened as Shift-JIS, like the other readers.
                sr = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
                '2010/12/01　追加START
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Exit Function
                '　　　　　　追加END
            End Try

            Dim rCnt = 1 '1行目はrCnt=1とする

            'データを読み込む
            While sr.EndOfStream = False

                'テキスト読み込み
                txt = sr.ReadLine

                'データ設定
                If (PI_Skip1Line And rCnt = 1) = False Then
                    ' Level-3 category files have four fields: old code, new code, the level-1
                    ' parent and the level-2 parent.
                    txtAry = Split(txt, vbTab)
                    '項目が4つではない
                    If txtAry.Length <> 4 Then
                        ' Both parent labels in the message come from gstrHIN_BNR1 and
                        ' gstrHIN_BNR2.
                        PO_ErrMsg = rCnt & "行目の項目が４つではありません。１行に旧コードと新コードと" & gstrHIN_BNR1 & "コードと" & gstrHIN_BNR2 & "コードの４つを指定してください"
                        Exit Function
                    End If
                    '旧コードがブランク
                    If txtAry(0).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の旧コードがありません。"
                        Exit Function
                    End If
                    '新コードがブランク
                    If txtAry(1).Trim = "" Then
                        PO_ErrMsg = rCnt & "行目の新コードがありません。"
                        Exit Function
                    End If
                    '新旧ともにコードがある場合に旧コードと新コードが同一かをチェックする
                    If txtAry(0).Trim = txtAry(1).Trim Then
                        PO_ErrMsg = rCnt & "行目の旧コードと新コードが同じです。"
                        Exit Function
                    End If

                    '変更リストに追加する
                    Dim cdws As ChgInfo_HinBnr
                    ' The parents are stored in file order: the third field goes to HinBnr1 and
                    ' the fourth to HinBnr2.
                    cdws.Initialize(txtAry(0).Trim, txtAry(1).Trim, txtAry(2).Trim, txtAry(3).Trim)
                    ' Appended after any existing entries in m_ChgList_HinBnr.
                    m_ChgList_HinBnr.Add(cdws)

                End If

                rCnt += 1

            End While

            'ファイルのクローズ・オブジェクト破棄
            sr.Close()
            sr.Dispose()
            sr = Nothing

            ' 0 only after the whole file is read.
            ReadFile_HinBnr3 = 0
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            Exit Function
        Finally
            '終了処理
            Try
                '5/14-1
                If sr IsNot Nothing Then sr.Close() : sr.Dispose() : sr = Nothing
            Catch ex As Exception

            End Try
        End Try

    End Function
    ''' <summary>
    ''' コード変更履歴を読み込む
    ''' </summary>
    ''' <param name="PI_TaisyoNm">制約付き名称検索</param>
    ''' <param name="PO_Date_Inpman">日付+担当者</param>
    ''' <param name="PO_Info">変更対象+変更対象コード</param>
    ''' <param name="PO_Nm">備考2</param>
    ''' <param name="PO_ErrMsg">エラーMSG</param>
    ''' <returns>0...正常終了 -255...異常終了</returns>
    ''' <remarks></remarks>
    Public Function ReadRireki(ByVal PI_TaisyoNm As String,
                               ByRef PO_Date_Inpman As List(Of String),
                               ByRef PO_Info As List(Of String),
                               ByRef PO_Nm As List(Of String),
                               ByRef PO_ErrMsg As String) As Integer
        'DB検索結果
        Dim ds As DataSet = Nothing

        Dim strSql As String '総合SQL文

        ' Stays -255 unless the query returns Ok or Inv.
        ReadRireki = -255

        '初期処理
        Try
            ' Cleared first, so an earlier message is not carried over.
            PO_ErrMsg = ""
            ' The lists are cleared in place, so the caller must pass existing lists. Passing
            ' Nothing throws here; the exception is caught and -255 is returned.
            PO_Date_Inpman.Clear()
            PO_Info.Clear()
            PO_Nm.Clear()

            'SQL文作成
            strSql = ""
            ' The three columns map one-to-one onto the output lists: BIKOU_1 to PO_Date_Inpman,
            ' UNYO_VAL to PO_Info and BIKOU_2 to PO_Nm.
            strSql = "SELECT UNYO_VAL, BIKOU_1, BIKOU_2 FROM C15_UNYO "
            strSql = strSql & "WHERE "

            If PI_TaisyoNm.Trim <> "" Then
                ' Prefix match on UNYO_VAL with quotes doubled, so O'K becomes LIKE 'O''K%'. A
                ' blank filter lists every entry of this tool.
                strSql = strSql & " UNYO_VAL LIKE '" & PI_TaisyoNm.Trim.Replace("'", "''") & "%' AND "
            End If

            ' Only entries written by this tool (PG_ID F70) for the current company are read.
            strSql = strSql & " PG_ID = 'F70' AND KAISYA_CD = '" & gstrKaiCd & "' "

            ' BIKOU_1 is compared as text, so the order is the descending text order of that
            ' column.
            strSql = strSql & "ORDER BY BIKOU_1 DESC "

            '履歴を取得するSQL文を実行
            ds = New DataSet

            Select Case gcnnMain.ExecuteAdapter(strSql, ds, "")
                Case Com01Def.Com01Err.LockErr '//ロックエラー
                    ' The lists were already cleared, so a lock error leaves them empty.
                    PO_ErrMsg = "他の端末または他の処理で処理中のため履歴の取得に失敗しました。"
                    Exit Function
                ' Only Ok fills the lists. Each row adds one item to all three lists, so the three
                ' lists stay the same length and are aligned by index.
                Case Com01Def.Com01Err.Ok '//成功した場合

                    For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        ' Each value is trimmed. A DBNull becomes an empty string through
                        ' ToString, so a missing remark still adds an item and keeps the lists
                        ' aligned.
                        PO_Date_Inpman.Add(ds.Tables(0).Rows(i)("BIKOU_1").ToString.Trim)
                        PO_Info.Add(ds.Tables(0).Rows(i)("UNYO_VAL").ToString.Trim)
                        PO_Nm.Add(ds.Tables(0).Rows(i)("BIKOU_2").ToString.Trim)
                    Next
                ' Inv means zero rows. The lists stay empty and 0 is returned, which counts as
                ' success.
                Case Com01Def.Com01Err.Inv '//取得件数0件
                    ' Returning here skips the dispose below, and Finally releases ds instead.
                    ReadRireki = 0
                    Exit Function
                Case Else
                    ' Any other result leaves the lists empty and returns -255.
                    PO_ErrMsg = "履歴の取得に失敗しました。"
                    Exit Function
            End Select

            ds.Dispose()
            ds = Nothing

            ' 0 after every row has been copied into the three lists.
            ReadRireki = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
            Exit Function
        Finally
            '終了処理
            Try
                ' Releases ds on the early-return and exception paths.
                If ds IsNot Nothing Then ds.Dispose() : ds = Nothing
            Catch ex As Exception
                '5/14-1
            End Try
        End Try
    End Function
    ''' <summary>
    '''  変更処理前のエラーチェック・連番チェック 
    ''' </summary>
    ''' <param name="PI_Taisyo"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns>0...正常終了 -255...異常終了</returns>
    ''' <remarks></remarks>
    Public Function ChangeErrCheck(ByVal PI_Taisyo As enmTaisyo,
                                   ByRef PO_ErrMsg As String) As Integer
        ' Nothing is written here. The check walks m_ChgList (m_ChgList_HinBnr for product
        ' categories) and stops at the first pair that fails, returning -255 with the reason.
        ChangeErrCheck = -255

        ' Holds the length limit chosen for the current target and reused by the category pass.
        Dim intKetaMax As Integer       '桁数
        ' This encoding is used only to count bytes for the full-width check.
        Dim Sys_Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ' An exception anywhere below leaves -255 with the exception text and method name.
        Try
            PO_ErrMsg = ""

            '新コード
            For i As Integer = 0 To m_ChgList.Count - 1

                '全角チェック
                If Sys_Enc.GetByteCount(m_ChgList(i).NewCd) <> m_ChgList(i).NewCd.Length Then
                    ' In Shift_JIS a full-width character takes two bytes, so "Ａ1" has Length 2
                    ' but 3 bytes and is refused. Plain ASCII gives equal counts, and half-width
                    ' katakana also pass because each is one byte.
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] に全角文字が入っています"
                    Exit Function
                End If

                'シングルクォーテーションチェック
                If (m_ChgList(i).NewCd.IndexOf("'") >= 0) Then
                    ' A single quote is refused outright in a new code, even though the SQL
                    ' builders double quotes in codes.
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています"
                    Exit Function
                End If

                ' Limits per target: customer, supplier and product 14; site 6; account 7;
                ' warehouse, section, staff and all category codes 4; office 2.
                Select Case PI_Taisyo
                    Case enmTaisyo.TokskCd

                        'コードの桁数チェック
                        intKetaMax = 14
                        ' After the full-width check every character is one byte, so Length equals
                        ' the byte count. A 15-character customer code is refused, and one of 14
                        ' passes. Only the new code is measured.
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If

                    Case enmTaisyo.GenbaCd

                        'コードの桁数チェック
                        intKetaMax = 6
                        ' Sites allow six characters at most, so G00001 passes and G000001 fails.
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If

                    Case enmTaisyo.SirskCd
                        'コードの桁数チェック
                        intKetaMax = 14
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.HinCd
                        'コードの桁数チェック
                        intKetaMax = 14
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.SoukoCd

                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.JigyouCd
                        'コードの桁数チェック
                        intKetaMax = 2
                        ' Office codes allow two characters at most, so 01 passes and 001 fails.
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.BukaCd
                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If

                    Case enmTaisyo.TanCd
                        ' Staff code 9999 may be neither the old nor the new code. The code of the
                        ' staff member logged in through FK01.gstrInpMan cannot be renamed from
                        ' that session.
                        If m_ChgList(i).OldCd = "9999" Then
                            ' The old code must differ from 9999 exactly, as text; 09999 is not
                            ' caught by this test.
                            PO_ErrMsg = "旧コードに管理者の担当者コード [ 9999] は指定できません"
                            Exit Function
                        ElseIf m_ChgList(i).NewCd = "9999" Then
                            PO_ErrMsg = "新コードに管理者の担当者コード [ 9999] は指定できません"
                            Exit Function
                        ElseIf m_ChgList(i).OldCd = FK01.gstrInpMan Then
                            PO_ErrMsg = "ログイン担当者のコードを変更することはできません" & vbNewLine &
                                        "別の担当者でログインして担当者コードを変更してください"
                            Exit Function
                        Else
                            'コードの桁数チェック
                            intKetaMax = 4
                            ' The staff length limit is applied only after the three staff rules
                            ' have passed.
                            If m_ChgList(i).NewCd.Length > intKetaMax Then
                                PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                                Exit Function
                            End If
                        End If
                    Case enmTaisyo.KozaCd
                        'コードの桁数チェック
                        intKetaMax = 7
                        ' Account codes allow seven characters at most.
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.TokskBnrCd
                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.SirskBnrCd
                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.HinBnrCd1, enmTaisyo.HinBnrCd2, enmTaisyo.HinBnrCd3
                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                    Case enmTaisyo.SeibiBnrCd
                        'コードの桁数チェック
                        intKetaMax = 4
                        If m_ChgList(i).NewCd.Length > intKetaMax Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                            Exit Function
                        End If
                End Select

            Next

            '商品分類コードは商品分類用の変更リストをチェックする
            If PI_Taisyo = enmTaisyo.HinBnrCd1 OrElse PI_Taisyo = enmTaisyo.HinBnrCd2 OrElse PI_Taisyo = enmTaisyo.HinBnrCd3 Then
                ' The category levels are checked again against m_ChgList_HinBnr, with the same
                ' width and quote tests and a fixed limit of 4.
                intKetaMax = 4
                For i As Integer = 0 To m_ChgList_HinBnr.Count - 1
                    '全角チェック
                    If Sys_Enc.GetByteCount(m_ChgList_HinBnr(i).NewCd) <> m_ChgList_HinBnr(i).NewCd.Length Then
                        PO_ErrMsg = "新コード [ " & m_ChgList_HinBnr(i).NewCd & " ] に全角文字が入っています"
                        Exit Function
                    End If
                    'シングルクォーテーションチェック
                    If (m_ChgList_HinBnr(i).NewCd.IndexOf("'") >= 0) Then
                        PO_ErrMsg = "新コード [ " & m_ChgList_HinBnr(i).NewCd & " ] に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています"
                        Exit Function
                    End If
                    'コードの桁数チェック
                    If m_ChgList_HinBnr(i).NewCd.Length > intKetaMax Then
                        PO_ErrMsg = "新コード [ " & m_ChgList_HinBnr(i).NewCd & " ] の桁数が" & intKetaMax & "桁を超えています"
                        Exit Function
                    End If
                Next
            End If

            ' 0 when no entry failed, including when both lists are empty.
            ChangeErrCheck = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                         st.GetMethod().ReflectedType.ToString & vbCrLf &
                         st.GetMethod().Name
        End Try

    End Function

End Module
