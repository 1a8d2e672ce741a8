' Imports customer master rows from a tab-separated text file, read as code page 932, and inserts
' new customers or updates existing ones inside one database transaction. Import_Toksk first
' checks rights and calls GetMasterList_NeedAlways and GetOtherMaster to load lookup lists and
' defaults into module fields. It then makes two passes over the rows: the first collects every
' customer code so a bill-to code may name a customer in the same file, and the second turns each
' row into a record through CheckDataLine and the customer class's own check. The records are
' sorted through Product_Tk by parent/child flag and written one at a time by Kousin, and the
' commit happens only after every row succeeds. SetListTokskItem builds the list of selectable
' import columns and tags each with the MyId value that the column map m_arrID is matched against.
Option Strict On
Option Explicit On

Imports System.Text

Module MDL_F01_Toksk

    ''' <summary>
    ''' Program id under which FK01_GetKengen reads the importer's rights for this import.
    ''' </summary>
    Const C_PG_ID As String = "M32"

    ''' <summary>
    ''' Returns 0 on success and -255 on any failure or cancel, with PO_ErrMsg explaining why. A row
    ''' the user declined at a duplicate accounting-code prompt also ends with -255, but its message
    ''' is left empty. PI_IdLineNo is the zero-based index of the first data row, and both passes
    ''' skip the lines before it. m_insCnt and m_updCnt are reset here, and Kousin raises them for
    ''' each insert or update.
    ''' </summary>
    Public Function Import_Toksk(ByVal PI_FilePath As String, _
                                ByVal PI_IdLineNo As Integer, _
                                ByRef PO_ErrMsg As String) As Integer

        Dim intRtn As Integer
        ' Stays -255 unless every step completes. The Finally block reads it to decide whether to
        ' roll back.
        Dim intRet As Integer = -255
        Dim intKengen As Integer
        ' True only while a transaction begun by this call is open, so Finally rolls back only
        ' work this call started.
        Dim blnBegin As Boolean = False

        Try

            PO_ErrMsg = ""
            MDL_F01_Main.m_insCnt = 0
            MDL_F01_Main.m_updCnt = 0

            '権限チェック
            intRtn = FK01_GetKengen(C_PG_ID, gstrInpMan, intKengen, PO_ErrMsg)
            ' A negative result leaves the message set by the permission lookup in PO_ErrMsg.
            If intRtn < 0 Then
                GoTo exit_function
            End If
            ' Both add and edit rights are required, because one file can both create new
            ' customers and change existing ones.
            If FK01_Kengen_CanAdd(intKengen) = False Or FK01_Kengen_CanEdit(intKengen) = False Then
                PO_ErrMsg = "得意先登録の追加、変更権限がありません"
                GoTo exit_function
            End If

            If PI_FilePath = "" Then
                PO_ErrMsg = "得意先マスタインポートのファイルパスが指定されていません"
                GoTo exit_function
            End If

            ' ファイルを読み込む
            MDL_F01_Main.m_frmSyori.SetBarValue(1, 0, 0)
            ' The whole file is read into memory as code page 932, the Japanese Windows encoding.
            ' Each array element is one line without its line break, so the row index below is
            ' also the zero-based line number.
            Dim sr() As String = IO.File.ReadAllLines(PI_FilePath, System.Text.Encoding.GetEncoding(932))
            MDL_F01_Main.m_frmSyori.CountUp(0)
            ' DoEvents lets the progress form repaint and register a click on its cancel button,
            ' which is polled right after. The same pattern follows each step in all of the
            ' methods below.
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            'マスタの読込
            intRtn = GetMasterList_NeedAlways(PO_ErrMsg)
            ' These loaders must run before either row pass. They create m_clsToksk and fill the
            ' lookup lists, default codes and column-presence flags that CheckDataLine reads.
            If intRtn <> 0 Then
                GoTo exit_function
            End If
            intRtn = GetOtherMaster(PO_ErrMsg)
            If intRtn <> 0 Then
                GoTo exit_function
            End If

            '情報なしログをチェックするため、得意先コードは先に読み込む
            MDL_F01_Main.m_frmSyori.SetBarValue(sr.Length * 2, 0, 0)
            ' The progress total is two units per line, one for this code-collecting pass and one
            ' for the record-building pass. m_arrCd is emptied first so codes from an earlier
            ' import are not accepted as bill-to codes in this one.
            MDL_F01_Main.m_arrCd.Clear()
            ' First pass: only the customer-code column of each data row is extracted.
            ' CheckDataLine can then accept a bill-to code that names a customer appearing
            ' anywhere in this file, even on a later line.
            For intRow As Integer = PI_IdLineNo To sr.Length - 1

                Dim strTokens As String() = Nothing
                strTokens = sr(intRow).Split(CChar(vbTab))
                ' A line with fewer tab fields than mapped columns aborts the whole import, while
                ' extra fields beyond the mapped count are ignored. An empty line splits into a
                ' single empty field, so it fails unless only one column is mapped.
                If strTokens.Length < MDL_F01_Main.m_arrID.Count Then
                    PO_ErrMsg = "ファイルの項目数が足りません"
                    GoTo exit_function
                End If
                For intCol As Integer = 0 To MDL_F01_Main.m_arrID.Count - 1
                    ' Each field is trimmed, then one leading and one trailing double quote are
                    ' removed. For example, "AB01" in quotes becomes AB01, while quotes inside the
                    ' value are kept.
                    strTokens(intCol) = strTokens(intCol).Trim()
                    Dim strStr As String = strTokens(intCol).Trim
                    If strStr <> "" Then
                        If strStr.Substring(0, 1) = """" Then
                            strStr = strStr.Substring(1)
                        End If
                        If strStr.Substring(strStr.Length - 1, 1) = """" Then
                            strStr = strStr.Substring(0, strStr.Length - 1)
                        End If
                    End If
                    ' The column scan stops once the customer-code column is reached, since the
                    ' code is the only value this pass needs.
                    Select Case MDL_F01_Main.m_arrID(intCol)
                        Case CInt(MyId.TOKSK_CD)
                            MDL_F01_Main.m_arrCd.Add(strStr)
                            Exit For
                    End Select
                Next
                MDL_F01_Main.m_frmSyori.CountUp(3)
                Application.DoEvents()
                If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    GoTo exit_function
                End If
            Next

            'データをProduct_Tkにして、一件ずつ登録する
            Dim objProducts As New ArrayList

            ' The transaction opens only after the first pass. It covers the record lookups
            ' CheckDataLine makes as well as the writes in Kousin, and any failure from here on is
            ' rolled back in Finally.
            If gcnnMain.BeginTrans <> 0 Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                GoTo exit_function
            End If
            blnBegin = True

            ' Second pass: every data line becomes a fully checked record. All rows are validated
            ' and collected before any insert or update runs.
            For intRow As Integer = PI_IdLineNo To sr.Length - 1

                ' Each row gets a fresh record, which CheckDataLine fills with defaults, or with
                ' the stored record when the code already exists, and then with the row's values.
                Dim tgtToksk As New CLS_M32_Toksk.gtypToksk
                ' The 1-based line number is passed only for the prompt text shown on a duplicate
                ' accounting code.
                intRtn = CheckDataLine(intRow + 1, sr(intRow), tgtToksk, PO_ErrMsg)
                If intRtn < 0 Then
                    ' -100 means the user answered No to a duplicate prompt and the message is
                    ' empty, so no row prefix is added. Every other failure is prefixed with its
                    ' 1-based line number.
                    If intRtn <> -100 Then
                        PO_ErrMsg = CStr(intRow + 1) & "行目" & vbNewLine & PO_ErrMsg
                    End If
                    GoTo exit_function
                End If
                Dim arrChk As List(Of MstDef.gtypMstErrCheck)
                ' After the column checks, the customer class runs its own pre-registration checks
                ' on the whole record. Each returned entry becomes one bullet line under the row
                ' number, and any entry at all stops the import.
                arrChk = m_clsToksk.FncErrCheck(tgtToksk, PO_ErrMsg)
                If arrChk.Count <> 0 Then
                    PO_ErrMsg = CStr(intRow + 1) & "行目" & vbNewLine & "登録前チェックでエラー"
                    For intErr As Integer = 0 To arrChk.Count - 1
                        PO_ErrMsg = PO_ErrMsg & vbNewLine & "・" & arrChk(intErr).ErrMsg
                    Next
                    GoTo exit_function
                End If

                ' Records are only collected here, so a bad row late in the file stops the import
                ' before any write has run.
                objProducts.Add(New Product_Tk(tgtToksk))
                MDL_F01_Main.m_frmSyori.CountUp(3)
                Application.DoEvents()
                If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    GoTo exit_function
                End If
            Next

            'コードの情報がある順にソートする
            objProducts.Sort()

            ' The sort just above uses Product_Tk.CompareTo, which orders records by descending
            ' OYA_FL, so records are written grouped by that flag, highest value first.
            ' ArrayList.Sort is not stable, so file order inside a group is not kept.
            If objProducts.Count > 0 Then
                ' The progress bar restarts with one unit per record for the write phase.
                MDL_F01_Main.m_frmSyori.SetBarValue(objProducts.Count, 0, 0)

                For Each product As Product_Tk In objProducts

                    Dim tgtToksk As New CLS_M32_Toksk.gtypToksk
                    tgtToksk = product.gtypToksk
                    ' Kousin inserts or updates according to the KousinSiji mark that
                    ' CheckDataLine set on the record.
                    intRtn = Kousin(tgtToksk, PO_ErrMsg)
                    If intRtn <> 0 Then
                        ' After sorting, the write order no longer follows the file lines, so a
                        ' write error names the customer code instead of a row number.
                        PO_ErrMsg = "ｺｰﾄﾞ[" & tgtToksk.CD & "] " & vbNewLine & PO_ErrMsg
                        GoTo exit_function
                    End If
                    MDL_F01_Main.m_frmSyori.CountUp(4)
                    Application.DoEvents()
                    If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                        PO_ErrMsg = "処理を中止しました。"
                        GoTo exit_function
                    End If
                Next
            End If

            ' The commit is reached only when every row was checked and written. Clearing blnBegin
            ' afterwards keeps Finally from rolling back committed work.
            gcnnMain.Commit()
            blnBegin = False
            intRet = 0
        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message ends with this module's
            ' type and method name after the exception text.
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        sf.GetMethod().ReflectedType.ToString & vbNewLine & _
                        sf.GetMethod().Name
        Finally
            ' This runs on every exit, including the GoTo jumps out of the Try block, so a failure
            ' or cancel after BeginTrans discards every insert and update made in this run.
            If intRet <> 0 And blnBegin = True Then
                gcnnMain.RollBack()
                blnBegin = False
            End If

        End Try
exit_function:

        Return intRet
    End Function
    ''' <summary>
    ''' Creates the customer, collection-method, staff and office accessors on the shared connection
    ''' and loads the full collection-method, staff and office lists into module fields, then picks
    ''' default codes. It returns 0 on success and -255 on error, cancel or an empty master. A
    ''' lookup result of 15 is treated as an empty master, and each message says a customer cannot
    ''' be registered without at least one entry.
    ''' </summary>
    Private Function GetMasterList_NeedAlways(ByRef PO_ErrMsg As String) As Integer
        Dim intRtn As Integer

        Dim intRet As Integer = -255
        Try

            PO_ErrMsg = ""

            MDL_F01_Main.m_frmSyori.SetBarValue(4, 0, 0)
            ' m_clsToksk is created here and used later by CheckDataLine, Import_Toksk and Kousin,
            ' so this method has to run before any of them.
            m_clsToksk = New CLS_M32_Toksk(gcnnMain)
            MDL_F01_Main.m_frmSyori.CountUp(1)
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            '回収方法取得
            m_clsKaisyu = New CLS_M23_Kaisyu(gcnnMain)
            ' This call passes an empty string where the per-code check in CheckDataLine passes a
            ' collection code. The list it fills is searched by each collection-code column and by
            ' the default choice below.
            intRtn = m_clsKaisyu.GetKaisyu(m_lstKaisyu, PO_ErrMsg, "", 0)
            If intRtn < 0 Then
                GoTo exit_function
            End If
            If intRtn = 15 Then
                PO_ErrMsg = "回収方法が１つも登録されていないので得意先登録はできません"
                GoTo exit_function
            End If
            MDL_F01_Main.m_frmSyori.CountUp(1)
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            '担当者取得
            m_clsTanto = New CLS_M29_Tanto(gcnnMain)
            ' The staff list loaded here is what the sales-staff column is matched against.
            intRtn = m_clsTanto.GetTanto(m_lstTanto, PO_ErrMsg)
            If intRtn < 0 Then
                GoTo exit_function
            End If
            If intRtn = 15 Then
                PO_ErrMsg = "担当者が１つも登録されていないので得意先登録はできません"
                GoTo exit_function
            End If
            MDL_F01_Main.m_frmSyori.CountUp(1)
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            '事業所取得
            m_clsJigyou = New CLS_M20_Jigyou(gcnnMain)
            ' The office list loaded here is what the office-code column is matched against.
            intRtn = m_clsJigyou.GetJigyou(m_lstJigyou, PO_ErrMsg)
            If intRtn < 0 Then
                GoTo exit_function
            End If
            If intRtn = 15 Then
                PO_ErrMsg = "事業所が１つも登録されていないので得意先登録はできません"
                GoTo exit_function
            End If
            ' Index 0 is reached only after the lookup returned neither a negative value nor 15.
            ' The first office's trimmed code is kept as the default office code.
            m_defaultJigyouCd = m_lstJigyou(0).CD.Trim
            MDL_F01_Main.m_frmSyori.CountUp(1)
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            MDL_F01_Main.m_frmSyori.CountUp(1)
            Application.DoEvents()
            If MDL_F01_Main.m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo exit_function
            End If

            'デフォルト回収方法
            Dim blnExist As Boolean = False
            ' The default collection code starts empty, and the loop looks for a list entry whose
            ' trimmed code matches it. The first entry of the list becomes the default unless such
            ' a match is found.
            m_defaultKaisyuCd = ""
            For I As Integer = 0 To m_lstKaisyu.Count - 1
                If m_lstKaisyu(I).KAISYU_CD.Trim = m_defaultKaisyuCd Then
                    blnExist = True
                    Exit For
                End If
            Next
            If blnExist = False Then
                ' CheckDataLine copies this default into the four collection-code fields of every
                ' record before reading the row.
                m_defaultKaisyuCd = m_lstKaisyu(0).KAISYU_CD.Trim
            End If

            intRet = 0

        Catch ex As Exception
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
                                          sf.GetMethod().ReflectedType.ToString & vbNewLine &
                                          sf.GetMethod().Name
        End Try
exit_function:

        Return intRet
    End Function
    ''' <summary>
    ''' Records which optional columns are mapped. It loads the account, supplier and customer-class masters only
    ''' when their columns are present, because only those columns' cases search them.
    ''' </summary>
    Private Function GetOtherMaster(ByRef PO_ErrMsg As String) As Integer
        Dim intRet As Integer = -255
        Dim intRtn As Integer
        Try

            PO_ErrMsg = ""

            ' The flags are reset on each call so a column map from an earlier import does not
            ' carry over. CheckDataLine reads m_existIdRm and m_existIdYayoiHjo to decide whether
            ' to derive the short name and the Yayoi sub-account from name 1.
            m_existIdRm = False
            m_existIdYayoiHjo = False
            m_existIdSiyoKbn = False

            For intCol As Integer = 0 To MDL_F01_Main.m_arrID.Count - 1

                If MDL_F01_Main.m_arrID(intCol) = MyId.TOKSK_RM Then
                    m_existIdRm = True
                End If
                If MDL_F01_Main.m_arrID(intCol) = MyId.YAYOI_HJO Then
                    m_existIdYayoiHjo = True
                End If
                If MDL_F01_Main.m_arrID(intCol) = MyId.SIYO_KBN Then
                    m_existIdSiyoKbn = True
                End If

                ' A list that is not loaded keeps whatever it held before. CheckDataLine searches
                ' each of these lists only in the case for its own column, and that case is
                ' reached only when the column is mapped and the list was loaded here.
                Select Case MDL_F01_Main.m_arrID(intCol)
                    Case CInt(MyId.KOZA_CD)
                        '口座
                        m_clsKoza = New CLS_M24_Koza(gcnnMain)
                        intRtn = m_clsKoza.GetKoza(m_lstKoza, PO_ErrMsg)
                        If intRtn < 0 Then
                            GoTo exit_function
                        End If
                    Case CInt(MyId.SOUSAI_SIRSK_CD)
                        '仕入先
                        m_clsSirsk = New CLS_M42_Sirsk(gcnnMain)
                        intRtn = m_clsSirsk.GetSirsk(m_lstSirsk, PO_ErrMsg)
                        If intRtn < 0 Then
                            GoTo exit_function
                        End If
                    Case CInt(MyId.TOKSK_BNR_CD)
                        '得意先分類
                        m_clsTokskBnr = New CLS_M31_TokskBnr(gcnnMain)
                        intRtn = m_clsTokskBnr.GetTokskBnr(m_lstTokskBnr, PO_ErrMsg)
                        If intRtn < 0 Then
                            GoTo exit_function
                        End If
                End Select
            Next

            intRet = 0

        Catch ex As Exception
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
                                          sf.GetMethod().ReflectedType.ToString & vbNewLine &
                                          sf.GetMethod().Name
        End Try
exit_function:

        Return intRet

    End Function
    ''' <summary>
    ''' Parses one tab-separated line into PO_Struct according to the column map m_arrID, checks
    ''' each mapped field, and applies defaults. It then runs cross-field checks for auto-debit and
    ''' marks the record for insert or update. It returns 0 on success, -255 with PO_ErrMsg on a
    ''' rule violation or error, and -100 with an empty message when the user declines a duplicate
    ''' accounting code. Columns are handled in map order, and that order matters: see the
    ''' customer-code case.
    ''' </summary>
    Private Function CheckDataLine(ByVal PI_LineNo As Integer, ByVal PI_Line As String, ByRef PO_Struct As CLS_M32_Toksk.gtypToksk, ByRef PO_ErrMsg As String) As Integer

        Dim intRtn As Integer
        Dim intRet As Integer = -255
        Dim strHead As String
        Dim blnExist As Boolean
        ' This encoder is used to detect full-width characters: a string whose Shift_JIS byte
        ' count equals its character count holds only single-byte characters. For example, "A12"
        ' gives 3 bytes for 3 characters and passes, while "Ａ12" gives 4 bytes for 3 characters
        ' and is rejected.
        Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")

        Try
            PO_ErrMsg = ""

            'Ｐりは初期値をセットする
            PO_Struct.Initialize()

            ' These defaults last only for new customers. For a code already in the database, the
            ' customer-code case replaces the whole structure with the stored record and discards
            ' them.
            PO_Struct.NM1 = "(名称なし)"
            PO_Struct.RM = "(名称なし)"
            PO_Struct.KAISYU_CD_TUDO = m_defaultKaisyuCd
            PO_Struct.KAISYU_CD1 = m_defaultKaisyuCd
            PO_Struct.CHUKET_KAISYU_CD = m_defaultKaisyuCd
            PO_Struct.HONKET_KAISYU_CD = m_defaultKaisyuCd

            '初期担当者は常にインポーター
            PO_Struct.EIG_TNT_CD = gstrInpMan

            '初期設定：事業所コード
            PO_Struct.JIGYOU_CD = gstrInpJigyou

            '初期値：保証日数
            PO_Struct.HOSYO_NISSU = 0


            Dim strTokens As String() = Nothing
            strTokens = PI_Line.Split(CChar(vbTab))
            ' This is the same field-count rule as the first pass, repeated because this method
            ' parses the raw line on its own.
            If strTokens.Length < MDL_F01_Main.m_arrID.Count Then
                PO_ErrMsg = "ファイルの項目数が足りません"
                GoTo exit_function
            End If
            ' Fields are read in the order of the column map. Each field is trimmed and loses one
            ' enclosing double quote at each end, exactly as in the first pass.
            For intCol As Integer = 0 To MDL_F01_Main.m_arrID.Count - 1
                strTokens(intCol) = strTokens(intCol).Trim()
                Dim strStr As String = strTokens(intCol).Trim
                If strStr <> "" Then
                    If strStr.Substring(0, 1) = """" Then
                        strStr = strStr.Substring(1)
                    End If
                    If strStr.Substring(strStr.Length - 1, 1) = """" Then
                        strStr = strStr.Substring(0, strStr.Length - 1)
                    End If
                End If
                Select Case MDL_F01_Main.m_arrID(intCol)
                    Case CInt(MyId.TOKSK_CD)
                        strHead = "得意先コード (" & CStr(intCol + 1) & "列目) "
                        ' The code is required and must pass the checks below before the database
                        ' is asked about it.
                        If strStr = "" Then
                            PO_ErrMsg = strHead & "が指定されていません"
                            GoTo exit_function
                        End If
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' Any one of the listed symbols rejects the code. The list covers both
                        ' half-width brackets and the full-width 「」 and 【】 pairs.
                        If strStr.IndexOf("*") >= 0 Or strStr.IndexOf("/") >= 0 Or strStr.IndexOf("!") >= 0 Or strStr.IndexOf("#") >= 0 Or
                        strStr.IndexOf("&") >= 0 Or strStr.IndexOf("?") >= 0 Or strStr.IndexOf("@") >= 0 Or strStr.IndexOf("(") >= 0 Or
                        strStr.IndexOf(")") >= 0 Or strStr.IndexOf("<") >= 0 Or strStr.IndexOf(">") >= 0 Or strStr.IndexOf("[") >= 0 Or
                        strStr.IndexOf("]") >= 0 Or strStr.IndexOf("「") >= 0 Or strStr.IndexOf("」") >= 0 Or strStr.IndexOf("{") >= 0 Or
                        strStr.IndexOf("}") >= 0 Or strStr.IndexOf("【") >= 0 Or strStr.IndexOf("】") >= 0 Or strStr.IndexOf("|") >= 0 Or
                        strStr.IndexOf("~") >= 0 Or strStr.IndexOf("`") >= 0 Or strStr.IndexOf("^") >= 0 Or strStr.IndexOf("_") >= 0 Or
                        strStr.IndexOf("=") >= 0 Or strStr.IndexOf(":") >= 0 Or strStr.IndexOf(";") >= 0 Then
                            PO_ErrMsg = strHead & "に下記いずれかの使用禁止記号が入っています" & vbNewLine &
                            "* / ! # & ? @  () <> [] 「」{} 【】| ~ ` ^ _ = : ; " & vbNewLine &
                            "値 = " & strStr
                            GoTo exit_function
                        End If
                        ' After the full-width check, the character count equals the Shift_JIS
                        ' byte count, so this 14-character limit is also the 14 bytes named in the
                        ' message. A 15-character code fails.
                        If strStr.Length > 14 Then
                            PO_ErrMsg = strHead & "が" & CStr(14) & "ﾊﾞｲﾄを超えています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.CD = strStr
                        ' The bill-to code defaults to the customer's own code, which makes the
                        ' customer its own parent unless a bill-to column or the stored record
                        ' says otherwise.
                        PO_Struct.SEQSK_CD = PO_Struct.CD

                        '自分のレコードがあるか
                        m_existMyRec = False
                        ' The lookup runs inside the import transaction. A result of 0 means the
                        ' code exists: the stored record is read and replaces PO_Struct entirely.
                        ' Values from columns handled earlier on this line are then lost, while
                        ' columns handled later overwrite stored values. A result of -150 marks a
                        ' new customer, and any other result aborts with the lookup's message.
                        intRtn = m_clsToksk.FncLockMyRec(PO_Struct.CD, PO_ErrMsg, -1)
                        If intRtn = 0 Then
                            m_existMyRec = True
                            intRtn = m_clsToksk.GetOneToksk(PO_Struct.CD, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
                            If intRtn < 0 Then
                                GoTo exit_function
                            Else
                                PO_Struct = m_clsToksk.myData
                            End If
                        Else
                            If intRtn = -150 Then
                                m_existMyRec = False
                            Else
                                GoTo exit_function
                            End If
                        End If

                    Case CInt(MyId.SEQSK_CD)
                        strHead = "請求先コード (" & CStr(intCol + 1) & "列目 ) "
                        If strStr = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & strHead & "は必ず値を指定してください"
                            GoTo exit_function
                        End If
                        ' A bill-to code equal to this customer's code needs no lookup.
                        ' PO_Struct.CD holds this line's code only if the customer-code column was
                        ' handled earlier in the map.
                        If strStr <> PO_Struct.CD.Trim Then
                            ' Otherwise the code must exist as a bill-to code in the database, or
                            ' appear among the customer codes collected from this file in the
                            ' first pass. A code from the file is then created by this same
                            ' import.
                            intRtn = FK02.FK02_Search_Seqsk(strStr, False, FK02.FK02Siyokbn.SiyoAll, "")
                            If intRtn <> 0 Then
                                '得意先登録同時の場合、MDL_F01_Main.m_arrCdに得意先コードが入っている。それであればコードがみとうろくでもOKとする
                                If MDL_F01_Main.m_arrCd.Count > 0 Then
                                    For intRow As Integer = 0 To MDL_F01_Main.m_arrCd.Count - 1
                                        If strStr = MDL_F01_Main.m_arrCd(intRow) Then
                                            GoTo after_search_seqsk
                                        End If
                                    Next
                                End If
                                PO_ErrMsg = strHead & "に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
after_search_seqsk:
                        PO_Struct.SEQSK_CD = strStr

                    Case CInt(MyId.TOKSK_NM1)
                        strHead = "得意先名１ (" & CStr(intCol + 1) & "列目 ) "
                        If strStr = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & strHead & "は必ず値を指定してください"
                            GoTo exit_function
                        End If
                        ' Half-width single quotes become the full-width ’ so the stored text
                        ' holds no '. The value is cut to 100 by the shared helper, matching the
                        ' "100 bytes" in this column's tooltip.
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 100, "L", False)
                        PO_Struct.NM1 = strStr
                        '略名をインポート項目に指定しない場合
                        If m_existIdRm = False And (PO_Struct.RM.Trim = "(名称なし)" Or PO_Struct.RM.Trim = "") Then
                            PO_Struct.RM = Com06_StrCut(strStr, 20, "L", False)
                        End If
                        '弥生補助をインポート項目に指定しない場合
                        If m_existIdYayoiHjo = False And PO_Struct.YAYOI_HJO.Trim = "" And gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi Then
                            PO_Struct.YAYOI_HJO = Com06_StrCut(strStr, 24, "L", False)
                        End If


                    Case CInt(MyId.TOKSK_NM2)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 100, "L", False)
                        PO_Struct.NM2 = strStr

                    Case CInt(MyId.KEISYO_NM)
                        strStr = strStr.Replace("'", "’")
                        ' The honorific is cut to 4, as its tooltip states.
                        strStr = Com06_StrCut(strStr, 4, "L", False)
                        PO_Struct.KEISYO_NM = strStr

                    Case CInt(MyId.TOKSK_RM)
                        strHead = "得意先略名 (" & CStr(intCol + 1) & "列目 ) "
                        ' Mapping the short-name column makes it mandatory. An empty cell stops
                        ' the import instead of falling back to the derived value.
                        If strStr = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & strHead & "は必ず値を指定してください"
                            GoTo exit_function
                        End If
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 20, "L", False)
                        PO_Struct.RM = strStr

                    Case CInt(MyId.POST_NO)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 8, "L", False)
                        PO_Struct.POST_NO = strStr

                    Case CInt(MyId.ADR1)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 100, "L", False)
                        PO_Struct.ADR1 = strStr

                    Case CInt(MyId.ADR2)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 100, "L", False)
                        PO_Struct.ADR2 = strStr

                    Case CInt(MyId.TELNO)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 15, "L", False)
                        PO_Struct.TELNO = strStr

                    Case CInt(MyId.FAXNO)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 15, "L", False)
                        PO_Struct.FAXNO = strStr

                    Case CInt(MyId.MAIL)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 50, "L", False)
                        PO_Struct.MAIL = strStr

                    Case CInt(MyId.URL)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 50, "L", False)
                        PO_Struct.URL = strStr

                    Case CInt(MyId.TOKSK_KM)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 100, "L", False)
                        PO_Struct.KM = strStr

                    Case CInt(MyId.GOTANTOU)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 20, "L", False)
                        PO_Struct.GOTANTOU = strStr

                    Case CInt(MyId.EIG_TNT_CD)
                        strHead = "営業担当コード (" & CStr(intCol + 1) & "列目 ) "
                        ' A mapped staff column must have a value. That value must match a trimmed
                        ' code in m_lstTanto by exact string comparison, or the import stops.
                        If strStr = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & strHead & "は必ず値を指定してください"
                            GoTo exit_function
                        End If

                        blnExist = False
                        For intRow As Integer = 0 To m_lstTanto.Count - 1
                            If m_lstTanto(intRow).CD.Trim = strStr Then
                                blnExist = True
                                Exit For
                            End If
                        Next
                        If blnExist = False Then
                            PO_ErrMsg = strHead & "に未登録のコードが指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.EIG_TNT_CD = strStr

                    Case CInt(MyId.JIGYOU_CD)
                        strHead = "事業所コード (" & CStr(intCol + 1) & "列目 ) "
                        ' A mapped office column must have a value found among the trimmed codes
                        ' in m_lstJigyou. It replaces the importer's default office.
                        If strStr = "" Then
                            PO_ErrMsg = "項目IDを指定する場合、" & strHead & "は必ず値を指定してください"
                            GoTo exit_function
                        End If

                        blnExist = False
                        For intRow As Integer = 0 To m_lstJigyou.Count - 1
                            If m_lstJigyou(intRow).CD.Trim = strStr Then
                                blnExist = True
                                Exit For
                            End If
                        Next
                        If blnExist = False Then
                            PO_ErrMsg = "事業所コード (" & CStr(intCol + 1) & "列目 ) に未登録のコードが指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.JIGYOU_CD = strStr

                    Case CInt(MyId.NYUKIN_GRP_KBN)
                        strHead = "入金グループ(" & CStr(intCol + 1) & "列目 ) "
                        ' The payment group is not validated. An empty cell stores an empty value,
                        ' and any other value is cut to 10.
                        strStr = Com06_StrCut(strStr, 10, "L", False)
                        PO_Struct.NYUKIN_GRP_KBN = strStr

                    Case CInt(MyId.SIME_TYPE)
                        ' Only the exact strings "0" and "2" pass, so "00" or an empty cell is
                        ' rejected. CType then turns the digit string into the enum value that the
                        ' auto-debit check later compares with Tudo.
                        If strStr <> CStr(0) And strStr <> CStr(2) Then
                            PO_ErrMsg = "締切形式 (" & CStr(intCol + 1) & "列目 ) に " & CStr(0) & "," & CStr(2) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.SIME_TYPE = CType(strStr, FKDef.genmSimeType)

                    Case CInt(MyId.KAISYU_CD_TUDO)
                        ' A non-empty code must exist in the collection-method list. An empty cell
                        ' stores "0000" rather than the default code set at the start.
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(I).KAISYU_CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "回収方法コード都度請求用 (" & CStr(intCol + 1) & "列目 ) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        Else
                            strStr = "0000"
                        End If
                        PO_Struct.KAISYU_CD_TUDO = strStr

                    Case CInt(MyId.SIME_YMD1)
                        strHead = "締日 (" & CStr(intCol + 1) & "列目 ) "
                        ' Only numeric form is checked here, so an empty cell is rejected. A
                        ' closing day of 0 later excludes KAISYU_CD1 from the auto-debit
                        ' collection-type check.
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.SIME_YMD1 = CInt(strStr)

                    Case CInt(MyId.KAISYU_CD1)
                        ' This follows the same rule as the per-occasion collection code: it is
                        ' checked against the list if given, or else set to "0000".
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(I).KAISYU_CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "回収方法コード (" & CStr(intCol + 1) & "列目 ) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        Else
                            strStr = "0000"
                        End If
                        PO_Struct.KAISYU_CD1 = strStr

                    Case CInt(MyId.CHUKET_MD)
                        If strStr <> "" Then
                            strHead = "中間決算月日 (" & CStr(intCol + 1) & "列目 ) "
                            If IsNumeric(strStr) = False Then
                                PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' The value must be exactly four digits in mmdd form. For example,
                            ' "0331" splits into month 3 and day 31.
                            If strStr.Length <> 4 Then
                                PO_ErrMsg = strHead & "が4桁(mmdd)ありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            Dim intMm As Integer = CInt(strStr.Substring(0, 2))
                            Dim intDd As Integer = CInt(strStr.Substring(2, 2))
                            If intMm < 1 Or intMm > 12 Then
                                PO_ErrMsg = strHead & "の月部分が1～12ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' Days 1 to 27 or the value 99 pass. So "1299" and "0527" are
                            ' accepted, while "0228" (day 28) and "0100" (day 0) are rejected.
                            If intDd < 1 Or (intDd > 27 And intDd <> 99) Then
                                PO_ErrMsg = strHead & "の日部分が1～27または99ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        ' An empty value is stored as empty, and the auto-debit check then skips
                        ' the interim-settlement collection code.
                        PO_Struct.CHUKET_MD = strStr

                    Case CInt(MyId.CHUKET_KAISYU_CD)
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(I).KAISYU_CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "中間決算　回収方法コード (" & CStr(intCol + 1) & "列目) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        Else
                            strStr = "0000"
                        End If
                        PO_Struct.CHUKET_KAISYU_CD = strStr

                    ' The final-settlement date uses the same mmdd and day rules as the interim
                    ' date above.
                    Case CInt(MyId.HONKET_MD)
                        If strStr <> "" Then
                            strHead = "本決算月日 (" & CStr(intCol + 1) & "列目) "
                            If IsNumeric(strStr) = False Then
                                PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            If strStr.Length <> 4 Then
                                PO_ErrMsg = strHead & "が4桁(mmdd)ありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            Dim intMm As Integer = CInt(strStr.Substring(0, 2))
                            Dim intDd As Integer = CInt(strStr.Substring(2, 2))
                            If intMm < 1 Or intMm > 12 Then
                                PO_ErrMsg = strHead & "の月部分が1～12ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                            If intDd < 1 Or (intDd > 27 And intDd <> 99) Then
                                PO_ErrMsg = strHead & "の日部分が1～27または99ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.HONKET_MD = strStr

                    Case CInt(MyId.HONKET_KAISYU_CD)
                        ' This follows the same rule as the other collection codes: it is checked
                        ' against the list if given, or else set to "0000".
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(I).KAISYU_CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "本決算　回収方法コード (" & CStr(intCol + 1) & "列目) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        Else
                            strStr = "0000"
                        End If
                        PO_Struct.HONKET_KAISYU_CD = strStr

                    Case CInt(MyId.SEK_PRN_FL)
                        ' Flag columns accept only the exact digit strings listed. A trimmed " 1"
                        ' passes, but "01" or an empty cell is rejected, and CType then converts
                        ' the accepted string to the enum.
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "請求書種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.SEK_PRN_FL = CType(strStr, FKDef.genmSekPrnFl)

                    Case CInt(MyId.TOKSK_SYUBETU)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "得意先種別 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TOKSK_SYUBETU = CType(strStr, FKDef.genmTokskSyubetu)

                    Case CInt(MyId.KNG_HSU_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) And strStr <> CStr(2) Then
                            PO_ErrMsg = "金額端数区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.KNG_HSU_FL = CType(strStr, FKDef.genmKngHsuFl)

                    Case CInt(MyId.TAX_PROC_FL)
                        ' The only accepted tax-handling values are 0, 4 and 9. 1, 2 and 3 are
                        ' rejected.
                        If strStr <> CStr(0) And strStr <> CStr(4) And strStr <> CStr(9) Then
                            PO_ErrMsg = "税処理区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(4) & "," & CStr(9) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TAX_PROC_FL = CType(strStr, FKDef.genmTaxProcFl)

                    Case CInt(MyId.TAX_HSU_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) And strStr <> CStr(2) Then
                            PO_ErrMsg = "税端数区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TAX_HSU_FL = CType(strStr, FKDef.genmTaxHsuFl)

                    Case CInt(MyId.GENKAKE_FL)
                        strHead = "現掛区分 (" & CStr(intCol + 1) & "列目) "
                        ' The cash/credit flag accepts 1 or 2, not 0.
                        If strStr <> CStr(1) And strStr <> CStr(2) Then
                            PO_ErrMsg = strHead & "に " & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.GENKAKE_FL = CType(strStr, FKDef.genmGenKakeFl)

                    Case CInt(MyId.TESUURYO_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "手数料負担区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TESUURYO_FL = CType(strStr, FKDef.genmTesuuryoFl)

                    Case CInt(MyId.TEGATA_SITE)
                        strHead = "手形サイト (" & CStr(intCol + 1) & "列目) "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' IsNumeric runs first, so CInt receives a numeric string. Values from 0
                        ' to 999 pass, for example 90 passes and 1000 fails.
                        If CInt(strStr) < 0 Or CInt(strStr) > 999 Then
                            PO_ErrMsg = strHead & "が範囲外です(指定可能範囲　0～999)     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TEGATA_SITE = CInt(strStr)

                    Case CInt(MyId.KOZA_CD)
                        ' An empty account code is allowed and stored as empty. A non-empty code
                        ' must be in m_lstKoza, which GetOtherMaster loaded because this column is
                        ' mapped.
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstKoza.Count - 1
                                If m_lstKoza(I).CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "口座コード (" & CStr(intCol + 1) & "列目) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.KOZA_CD = strStr

                    Case CInt(MyId.YAYOI_HJO)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 24, "L", False)
                        Dim postKey As String = ""
                        ' The duplicate check runs only when Yayoi is the configured software and
                        ' a value is given. The current customer code is passed so that its own
                        ' use of the value is not counted against it.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi And strStr <> "" Then
                            intRtn = m_clsToksk.FncCheckYayoiHjo(PO_Struct.CD, strStr, postKey, PO_ErrMsg)
                            ' -100 reports the value is already used by the customer in postKey.
                            ' Answering No makes this method return -100 and ends the whole
                            ' import; answering Yes keeps the value.
                            If intRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbNewLine & "弥生補助「" & strStr & "」は他の得意先「" & postKey & "」で既に使用されていますがよろしいですか？" & vbNewLine & vbNewLine & "続行する場合は「はい」をクリックしてください", "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                    PO_ErrMsg = ""
                                    intRet = -100
                                    GoTo exit_function
                                Else
                                    GoTo after_hojo
                                End If
                            ElseIf intRtn < 0 Then
                                GoTo exit_function
                            End If
                        End If
after_hojo:
                        PO_Struct.YAYOI_HJO = strStr

                    Case CInt(MyId.BUGYO_TORISK)
                        strHead = "奉行取引先 (" & CStr(intCol + 1) & "列目) "
                        ' The Bugyo partner code must be single-byte and free of half-width single
                        ' quotes before the duplicate check.
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        Dim postKey As String = ""
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i And strStr <> "" Then
                            intRtn = m_clsToksk.FncCheckBugyoTorisk(PO_Struct.CD, strStr, postKey, PO_ErrMsg)
                            If intRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbNewLine & "奉行取引先「" & strStr & "」は他の得意先「" & postKey & "」で既に使用されていますがよろしいですか？" & vbNewLine & vbNewLine & "続行する場合は「はい」をクリックしてください", "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                    PO_ErrMsg = ""
                                    intRet = -100
                                    GoTo exit_function
                                Else
                                    GoTo after_bugyoTorisk
                                End If
                            ElseIf intRtn < 0 Then
                                GoTo exit_function
                            End If
                        End If
after_bugyoTorisk:
                        ' The cut to 13 happens after the duplicate check, so the check sees the
                        ' full value while the stored value is the truncated one.
                        strStr = Com06_StrCut(strStr, 13, "L", False)
                        PO_Struct.BUGYO_TORISK = strStr

                    Case CInt(MyId.DAIJIN_HJO)
                        strHead = "大臣補助 (" & CStr(intCol + 1) & "列目) "
                        ' The Daijin sub-account follows the same half-width, quote and duplicate
                        ' rules as the Bugyo code, for the Daijin software setting.
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        Dim postKey As String = ""
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin And strStr <> "" Then
                            intRtn = m_clsToksk.FncCheckDaijinHjo(PO_Struct.CD, strStr, postKey, PO_ErrMsg)
                            If intRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbNewLine & "大臣補助「" & strStr & "」は他の得意先「" & postKey & "」で既に使用されていますがよろしいですか？" & vbNewLine & vbNewLine & "続行する場合は「はい」をクリックしてください", "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                                    PO_ErrMsg = ""
                                    intRet = -100
                                    GoTo exit_function
                                Else
                                    GoTo after_daijin
                                End If
                            ElseIf intRtn < 0 Then
                                GoTo exit_function
                            End If
                        End If
after_daijin:
                        ' The value is cut to 4 after the duplicate check, as in the Bugyo case.
                        strStr = Com06_StrCut(strStr, 4, "L", False)
                        PO_Struct.DAIJIN_HJO = strStr

                    Case CInt(MyId.SOUSAI_SIRSK_CD)
                        ' An empty offset-supplier code is allowed. A non-empty code must be in
                        ' m_lstSirsk, loaded by GetOtherMaster for this column.
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstSirsk.Count - 1
                                If m_lstSirsk(I).CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = "相殺仕入先コード (" & CStr(intCol + 1) & "列目) に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.SOUSAI_SIRSK_CD = strStr

                    Case CInt(MyId.IRAININ_NM)
                        If strStr <> "" Then
                            ' A non-empty payer name must pass the shared bank-format character
                            ' check. No length cut is applied here.
                            If Com06_IsZenginString(strStr) = False Then
                                PO_ErrMsg = "振込依頼人名 (" & CStr(intCol + 1) & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.IRAININ_NM = strStr

                    Case CInt(MyId.JIDO_HIKI_YOUHI)
                        ' The auto-debit request is mandatory when mapped. Only "0" or "1" are
                        ' accepted, and 1 turns on the cross-field checks after the loop.
                        If strStr <> "0" And strStr <> "1" Then
                            PO_ErrMsg = "FB振替依頼 (" & CStr(intCol + 1) & "列目) に 0,1  以外の値が指定されています"
                            GoTo exit_function
                        End If
                        PO_Struct.JIDO_HIKI_YOUHI = CInt(strStr)

                    Case CInt(MyId.JIDO_HIKI_KOZA_FL)
                        ' A value of 0 means the trading account given by KOZA_CD is used. A value
                        ' of 1 means the six bank fields below must be filled in.
                        If strStr <> "0" And strStr <> "1" Then
                            PO_ErrMsg = "引落口座指定 (" & CStr(intCol + 1) & "列目) に 0,1  以外の値が指定されています"
                            GoTo exit_function
                        End If
                        PO_Struct.JIDO_HIKI_KOZA_FL = CInt(strStr)

                    Case CInt(MyId.JIDO_BANK_CD)
                        strHead = "引落銀行コード (" & CStr(intCol + 1) & "列目) "
                        If strStr.Trim <> "" Then
                            If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                                PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                                GoTo exit_function
                            End If
                            If IsNumeric(strStr) = False Then
                                PO_ErrMsg = strHead & "に数字以外が含まれています     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' The value must be numeric and exactly 4 single-byte characters, so
                            ' "0005" passes and "05" fails. An empty cell skips these checks and
                            ' is checked again after the loop if auto-debit needs it.
                            If sjisEnc.GetByteCount(strStr) <> 4 Then
                                PO_ErrMsg = "指定された" & strHead & "が" & CStr(4) & "桁ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.JIDO_BANK_CD = strStr

                    Case CInt(MyId.JIDO_BANK_NM)
                        If strStr <> "" Then
                            If Com06_IsZenginString(strStr) = False Then
                                PO_ErrMsg = "引落銀行名 (" & CStr(intCol + 1) & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' A non-empty bank name must pass the bank-format check and is then
                            ' cut to 15.
                            strStr = Com06_StrCut(strStr, 15, "L", False)
                        End If
                        PO_Struct.JIDO_BANK_NM = strStr

                    Case CInt(MyId.JIDO_SITEN_CD)
                        strHead = "引落支店コード (" & CStr(intCol + 1) & "列目) "
                        If strStr.Trim <> "" Then
                            If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                                PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                                GoTo exit_function
                            End If
                            If IsNumeric(strStr) = False Then
                                PO_ErrMsg = strHead & "に数字以外が含まれています     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' The branch code follows the same rules as the bank code, but its
                            ' length must be 3.
                            If sjisEnc.GetByteCount(strStr) <> 3 Then
                                PO_ErrMsg = "指定された" & strHead & "が" & CStr(3) & "桁ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.JIDO_SITEN_CD = strStr

                    Case CInt(MyId.JIDO_SITEN_NM)
                        If strStr <> "" Then
                            If Com06_IsZenginString(strStr) = False Then
                                PO_ErrMsg = "引落支店名 (" & CStr(intCol + 1) & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                            strStr = Com06_StrCut(strStr, 15, "L", False)
                        End If
                        PO_Struct.JIDO_SITEN_NM = strStr

                    Case CInt(MyId.JIDO_KOZA_SYU)
                        ' An empty cell leaves the account type unchanged, either the initialized
                        ' value or the one from the stored record. A given value must be "1" or
                        ' "2".
                        If strStr.Trim() <> "" Then
                            If strStr <> CStr(2) And strStr <> CStr(1) Then
                                PO_ErrMsg = "引落口座種別 (" & CStr(intCol + 1) & "列目) に " & CStr(2) & "," & CStr(1) & " 以外の値が指定されています"
                                GoTo exit_function
                            End If
                            PO_Struct.JIDO_KOZA_SYU = CType(strStr, FKDef.genmKozaSyu)
                        End If

                    Case CInt(MyId.JIDO_KOZA_NO)
                        If strStr.Trim <> "" Then
                            strHead = "引落口座番号 (" & CStr(intCol + 1) & "列目) "
                            If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                                PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                                GoTo exit_function
                            End If
                            If IsNumeric(strStr) = False Then
                                PO_ErrMsg = strHead & "に数字以外が含まれています     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' The account number follows the same rules as the bank code, but its
                            ' length must be 7.
                            If sjisEnc.GetByteCount(strStr) <> 7 Then
                                PO_ErrMsg = "指定された" & strHead & "が" & CStr(7) & "桁ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.JIDO_KOZA_NO = strStr

                    Case CInt(MyId.JIDO_MEIGI)
                        If strStr <> "" Then
                            If Com06_IsZenginString(strStr) = False Then
                                PO_ErrMsg = "引落口座名義 (" & CStr(intCol + 1) & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                            ' A non-empty account holder name must pass the bank-format check and
                            ' is then cut to 30.
                            strStr = Com06_StrCut(strStr, 30, "L", False)
                        End If
                        PO_Struct.JIDO_MEIGI = strStr

                    Case CInt(MyId.YSN_T_DAY)
                        If strStr <> "" Then
                            ' An empty date is allowed and stored as empty. A non-empty one must
                            ' pass the shared date check, which returns 0 for a valid date.
                            If Com06_CheckYmd(strStr) <> 0 Then
                                PO_ErrMsg = "与信常備終了日 (" & CStr(intCol + 1) & "列目) が正しい日付ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.YSN_T_DAY = strStr

                    Case CInt(MyId.YSN_T_GAK)
                        strHead = "予信常備限度額 (" & CStr(intCol + 1) & "列目) "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' Because IsNumeric rejects an empty cell, a mapped limit column always
                        ' needs a value. The range is 0 to 999,999,999,999, so a 13-digit amount
                        ' fails.
                        If CDec(strStr) < 0 Or CDec(strStr) > 999999999999D Then
                            PO_ErrMsg = strHead & "が範囲外です(指定可能範囲 0～" & CStr(999999999999) & ")     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.YSN_T_GAK = CDec(strStr)

                    Case CInt(MyId.YSN_R_DAY)
                        If strStr <> "" Then
                            ' The temporary credit end date follows the same rule as the standing
                            ' one: empty is allowed, otherwise it must be a valid date.
                            If Com06_CheckYmd(strStr) <> 0 Then
                                PO_ErrMsg = "与信臨時終了日 (" & CStr(intCol + 1) & "列目) が正しい日付ではありません     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.YSN_R_DAY = strStr

                    Case CInt(MyId.YSN_R_GAK)
                        strHead = "予信臨時限度額 (" & CStr(intCol + 1) & "列目) "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' The temporary credit limit has the same mandatory, numeric and 0 to
                        ' 999,999,999,999 rules as the standing limit.
                        If CDec(strStr) < 0 Or CDec(strStr) > 999999999999D Then
                            PO_ErrMsg = strHead & "が範囲外です(指定可能範囲 0～" & CStr(999999999999) & ")     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.YSN_R_GAK = CDec(strStr)

                    Case CInt(MyId.HOSYO_SEIQ_FL)
                        If strStr <> CStr(1) And strStr <> CStr(0) Then
                            PO_ErrMsg = "保証請求区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.HOSYO_SEIQ_FL = CType(strStr, FKDef.genmHosyoSeqFl)

                    Case CInt(MyId.HOSYO_NISSU)
                        strHead = "保証日数 (" & CStr(intCol + 1) & "列目)  "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' The range check uses CDec before the value is stored with CInt, so "100"
                        ' fails and "99" passes.
                        If CDec(strStr) < 0 Or CDec(strStr) > 99 Then
                            PO_ErrMsg = strHead & "が範囲外(0～" & CStr(99) & ")です     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.HOSYO_NISSU = CInt(strStr)

                    Case CInt(MyId.TKA_SYURUI)
                        ' The sales price type accepts 0 through 5.
                        If strStr <> CStr(0) And strStr <> CStr(1) And strStr <> CStr(2) And strStr <> CStr(3) And strStr <> CStr(4) And strStr <> CStr(5) Then
                            PO_ErrMsg = "販売単価種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & "," & CStr(3) & "," & CStr(4) & "," & CStr(5) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TKA_SYURUI = CType(strStr, FKDef.genmTokskTkaSyurui)

                    Case CInt(MyId.TKA_KAKE_RATE)
                        strHead = "販売単価掛率 (" & CStr(intCol + 1) & "列目) "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' The sales rate must be numeric and between 0 and 255.
                        If CInt(strStr) < 0 Or CInt(strStr) > 255 Then
                            PO_ErrMsg = strHead & "が範囲外です(指定可能範囲 0～255)     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TKA_KAKE_RATE = CInt(strStr)

                    Case CInt(MyId.TKA_SYURUI_RENT)
                        ' The rental price type accepts 0 through 4, one fewer than the sales
                        ' price type.
                        If strStr <> CStr(0) And strStr <> CStr(1) And strStr <> CStr(2) And strStr <> CStr(3) And strStr <> CStr(4) Then
                            PO_ErrMsg = "ﾚﾝﾀﾙ単価種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & "," & CStr(3) & "," & CStr(4) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TKA_SYURUI_RENT = CType(strStr, FKDef.genmTokskTkaSyurui)

                    Case CInt(MyId.TKA_KAKE_RATE_RENT)
                        strHead = "ﾚﾝﾀﾙ単価掛率 (" & CStr(intCol + 1) & "列目) "
                        If IsNumeric(strStr) = False Then
                            PO_ErrMsg = strHead & "が数値ではありません     値 = " & strStr
                            GoTo exit_function
                        End If
                        ' The rental rate follows the same numeric rule and 0 to 255 range as the
                        ' sales rate.
                        If CInt(strStr) < 0 Or CInt(strStr) > 255 Then
                            PO_ErrMsg = strHead & "が範囲外です(指定可能範囲 0～255)     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.TKA_KAKE_RATE_RENT = CInt(strStr)

                    Case CInt(MyId.NHN_PRN_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "納品書種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.NHN_PRN_FL = CType(strStr, FKDef.genmNhnPrnFl)

                    Case CInt(MyId.NHNSEQ_PRN_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "納品請求書種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.NHNSEQ_PRN_FL = CType(strStr, FKDef.genmNhnSeqPrnFl)

                    Case CInt(MyId.HIKITORI_PRN_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "引取書種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.HIKITORI_PRN_FL = CType(strStr, FKDef.genmHikitoriPrnFl)

                    Case CInt(MyId.KENSYU_PRN_FL)
                        If strStr <> CStr(0) And strStr <> CStr(1) Then
                            PO_ErrMsg = "検収報告書種類 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & strStr
                            GoTo exit_function
                        End If
                        PO_Struct.KENSYU_PRN_FL = CType(strStr, FKDef.genmKensyuPrnFl)

                    Case CInt(MyId.TOKSK_BNR_CD)
                        strHead = "得意先分類コード (" & CStr(intCol + 1) & "列目 ) "
                        ' An empty customer class is allowed. A non-empty class must be in
                        ' m_lstTokskBnr, loaded by GetOtherMaster for this column.
                        If strStr <> "" Then
                            blnExist = False
                            For I As Integer = 0 To m_lstTokskBnr.Count - 1
                                If m_lstTokskBnr(I).CD.Trim = strStr Then
                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then
                                PO_ErrMsg = strHead & "に未登録のコードが指定されています     値 = " & strStr
                                GoTo exit_function
                            End If
                        End If
                        PO_Struct.TOKSK_BNR_CD = strStr

                    Case CInt(MyId.TOKSK_KBN1)
                        strHead = "得意先区分１  (" & CStr(intCol + 1) & "列目 ) "
                        ' Customer category fields must be single-byte with no half-width quote
                        ' and are cut to 1. An empty cell passes and stores empty.
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        strStr = Com06_StrCut(strStr, 1, "L", False)
                        PO_Struct.TOKSK_KBN1 = strStr

                    Case CInt(MyId.TOKSK_KBN2)
                        strHead = "得意先区分２  (" & CStr(intCol + 1) & "列目 ) "
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        strStr = Com06_StrCut(strStr, 1, "L", False)
                        PO_Struct.TOKSK_KBN2 = strStr

                    Case CInt(MyId.TOKSK_KBN3)
                        strHead = "得意先区分３  (" & CStr(intCol + 1) & "列目 ) "
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        strStr = Com06_StrCut(strStr, 1, "L", False)
                        PO_Struct.TOKSK_KBN3 = strStr

                    Case CInt(MyId.TOKSK_KBN4)
                        strHead = "得意先区分４  (" & CStr(intCol + 1) & "列目 ) "
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        strStr = Com06_StrCut(strStr, 1, "L", False)
                        PO_Struct.TOKSK_KBN4 = strStr

                    Case CInt(MyId.TOKSK_KBN5)
                        strHead = "得意先区分５  (" & CStr(intCol + 1) & "列目 ) "
                        If sjisEnc.GetByteCount(strStr) <> strStr.Length Then
                            PO_ErrMsg = strHead & "に全角文字が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        If strStr.IndexOf("'") >= 0 Then
                            PO_ErrMsg = strHead & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & strStr
                            GoTo exit_function
                        End If
                        strStr = Com06_StrCut(strStr, 1, "L", False)
                        PO_Struct.TOKSK_KBN5 = strStr

                    Case CInt(MyId.BIKOU)
                        ' Notes have half-width quotes turned full-width and are cut to 40, the
                        ' same as the two notes columns below.
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 40, "L", False)
                        PO_Struct.BIKOU = strStr

                    Case CInt(MyId.BIKOU2)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 40, "L", False)
                        PO_Struct.BIKOU2 = strStr

                    Case CInt(MyId.BIKOU3)
                        strStr = strStr.Replace("'", "’")
                        strStr = Com06_StrCut(strStr, 40, "L", False)
                        PO_Struct.BIKOU3 = strStr

                    Case CInt(MyId.SIYO_KBN)
                        ' The usage flag accepts 0, 1 or 2.
                        If strStr <> CStr(0) And strStr <> CStr(1) And strStr <> CStr(2) Then
                            PO_ErrMsg = "使用区分 (" & CStr(intCol + 1) & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています"
                            GoTo exit_function
                        End If
                        PO_Struct.SIYO_KBN = CType(strStr, FKDef.genmSiyoKbn)

                    ' Any id in the column map with no case above stops the import.
                    Case Else
                        PO_ErrMsg = "指定された項目IDが見つかりません"
                        GoTo exit_function

                End Select
            Next
            ' The parent/child flag is set from the final codes. With CD "A001", a bill-to code of
            ' "A001" makes the record a parent and "B001" makes it a child, and this flag drives
            ' the write order in Import_Toksk.
            If PO_Struct.CD.Trim = PO_Struct.SEQSK_CD.Trim Then
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Oya
            Else
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Ko
            End If
            ' The auto-debit rules are checked on the finished record, so they also cover values
            ' taken from a stored record rather than from the file.
            If PO_Struct.JIDO_HIKI_YOUHI = 1 Then
                ' When the trading account is used for the debit, an account code must be present.
                If PO_Struct.JIDO_HIKI_KOZA_FL = 0 Then
                    If PO_Struct.KOZA_CD.Trim = "" Then
                        PO_ErrMsg = "振替依頼をする、かつ、引落口座に取引口座を使用する場合は取引口座の設定が必要です"
                        GoTo exit_function
                    End If
                Else
                    ' When the customer supplies its own debit account, all six bank fields must
                    ' be non-blank.
                    If PO_Struct.JIDO_BANK_CD.Trim = "" OrElse
                    PO_Struct.JIDO_BANK_NM.Trim = "" OrElse
                    PO_Struct.JIDO_SITEN_CD.Trim = "" OrElse
                    PO_Struct.JIDO_SITEN_NM.Trim = "" OrElse
                    PO_Struct.JIDO_KOZA_NO.Trim = "" OrElse
                    PO_Struct.JIDO_MEIGI.Trim = "" Then
                        PO_ErrMsg = "振替依頼をする、かつ、得意先で口座情報を指定する場合は引落銀行コードから引落口座名義まで指定が必要です"
                        GoTo exit_function
                    End If
                    ' The lengths are checked again because stored-record values never passed the
                    ' per-column checks, which ran only on values read from the file.
                    If PO_Struct.JIDO_BANK_CD.Trim.Length <> 4 Then
                        PO_ErrMsg = "引落口座の銀行ｺｰﾄﾞは" & CStr(4) & "桁を指定してください"
                        GoTo exit_function
                    End If
                    If PO_Struct.JIDO_SITEN_CD.Trim.Length <> 3 Then
                        PO_ErrMsg = "引落口座の支店ｺｰﾄﾞは" & CStr(3) & "桁を指定してください"
                        GoTo exit_function
                    End If
                    If PO_Struct.JIDO_KOZA_NO.Trim.Length <> 7 Then
                        PO_ErrMsg = "引落口座の口座番号は" & CStr(7) & "桁を指定してください"
                        GoTo exit_function
                    End If
                End If

                ' Indices 0, 3, 4 and 5 stand for the collection code of the monthly close,
                ' interim settlement, final settlement and per-occasion billing, and 1 and 2 are
                ' skipped. Each code that applies must name a single-line collection method of the
                ' direct-debit type.
                For I As Integer = 0 To 5
                    Dim strKaisyuCD As String = ""
                    Select Case I
                        Case 0
                            If PO_Struct.SIME_YMD1 = 0 Then
                                Continue For
                            End If
                            strHead = "KAISYU_CD1"
                            strKaisyuCD = PO_Struct.KAISYU_CD1.Trim
                        Case 3
                            If PO_Struct.CHUKET_MD.Trim = "" Then
                                Continue For
                            End If
                            strHead = "CHUKET_KAISYU_CD"
                            strKaisyuCD = PO_Struct.CHUKET_KAISYU_CD.Trim
                        Case 4
                            If PO_Struct.HONKET_MD.Trim = "" Then
                                Continue For
                            End If
                            strHead = "HONKET_KAISYU_CD"
                            strKaisyuCD = PO_Struct.HONKET_KAISYU_CD.Trim
                        Case 5
                            If PO_Struct.SIME_TYPE <> FKDef.genmSimeType.Tudo Then
                                Continue For
                            End If
                            strHead = "KAISYU_CD_TUDO"
                            strKaisyuCD = PO_Struct.KAISYU_CD_TUDO.Trim
                        Case 1, 2
                            Continue For
                    End Select

                    Dim lstKaisyu As New List(Of CLS_M23_Kaisyu.gtypKaisyu)
                    ' Any nonzero result fails the record, including 15, which
                    ' GetMasterList_NeedAlways treats as no entry found, so an unknown code such
                    ' as "0000" stops here.
                    intRtn = m_clsKaisyu.GetKaisyu(lstKaisyu, "", strKaisyuCD, 0)
                    If intRtn <> 0 Then
                        PO_ErrMsg = "回収方法マスタのチェックに失敗しました。（回収方法ｺｰﾄﾞ＝" & strKaisyuCD & ")"
                        GoTo exit_function
                    End If
                    ' A collection code defined with several lines is rejected for auto-debit
                    ' customers.
                    If lstKaisyu.Count > 1 Then
                        PO_ErrMsg = "自動引落をする得意先の場合、回収方法コードには回収方法が１行のみのコードを指定してください"
                        GoTo exit_function
                    End If
                    ' Index 0 is reached only after the lookup returned 0 and at most one row, and
                    ' that row's first type must be the direct-debit type.
                    If lstKaisyu(0).KAISYU_SYU_FL_1 <> FKDef.genmKaisyuSyuFl.Koufuri Then
                        PO_ErrMsg = "自動引落をする得意先の場合、回収種別が「口振」の回収方法コードを指定してください"
                        GoTo exit_function
                    End If
                Next


            End If

            ' The record is marked for update when the code was found and for insert otherwise.
            ' Inserts also get a registration time, and both take server time rather than local
            ' time.
            If m_existMyRec = True Then
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.INPMAN = gstrInpMan
                PO_Struct.KousinSiji = MstDef.defKousin.Upd
            Else
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.TRK_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.INPMAN = gstrInpMan
                PO_Struct.KousinSiji = MstDef.defKousin.Add
            End If
            intRet = 0

        Catch ex As Exception
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        sf.GetMethod().ReflectedType.ToString & vbNewLine & _
                        sf.GetMethod().Name
        End Try
exit_function:

        Return intRet

    End Function
    ''' <summary>
    ''' Writes one prepared record: a KousinSiji of Add inserts it, and any other value updates it.
    ''' The counters rise for each write that succeeds, before the commit, so after a rolled-back
    ''' import they still count those calls. Returns 0 on success and -255 otherwise.
    ''' </summary>
    Private Function Kousin(ByRef PI_Struct As CLS_M32_Toksk.gtypToksk, ByRef PO_ErrMsg As String) As Integer
        Dim intRet As Integer = -255

        Try

            PO_ErrMsg = ""

            If PI_Struct.KousinSiji = MstDef.defKousin.Add Then
                If m_clsToksk.FncInsert(PI_Struct, False, PO_ErrMsg) < 0 Then
                    GoTo exit_function
                Else
                    MDL_F01_Main.m_insCnt += 1
                End If
            Else
                If m_clsToksk.FncUpdate(PI_Struct, False, PO_ErrMsg) < 0 Then
                    GoTo exit_function
                Else
                    MDL_F01_Main.m_updCnt += 1
                End If
            End If
            intRet = 0

        Catch ex As Exception
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                                          sf.GetMethod().ReflectedType.ToString & vbNewLine & _
                                          sf.GetMethod().Name
        End Try
exit_function:

        Return intRet

    End Function
    ''' <summary>
    ''' Fills PO_ListView with one item per selectable import column, each tagged with its MyId
    ''' value and given a tooltip stating the accepted format or limit. Accounting-software columns
    ''' appear only for the configured software, and the bank-transfer columns appear only when
    ''' gunyFB_HIKI_NYUKIN_OPTION is nonzero. Returns 0 on success, or -255 when the list view is
    ''' Nothing or an error occurs.
    ''' </summary>
    Public Function SetListTokskItem(ByRef PO_ListView As ListView, ByRef PO_ErrMsg As String) As Integer

        Dim intRet As Integer = -255
        Try

            PO_ErrMsg = ""

            If PO_ListView Is Nothing Then
                PO_ErrMsg = "システムエラーです。インポート項目の設定先がNothingです"
                GoTo exit_function
            End If

            ' The list is cleared first, so calling this again rebuilds it without duplicates.
            PO_ListView.Items.Clear()

            ' ListEnd is the number of ids, so this visits every MyId value in declaration order.
            For intId As Integer = 0 To MyId.ListEnd - 1

                Dim item As New ListViewItem

                Select Case intId

                    Case CInt(MyId.TOKSK_CD)
                        '０は、Import_Tokskの呼び出し前に呼び出し元で設定している
                        GoTo cont
                    Case CInt(MyId.TOKSK_NM1)
                        item.Text = "名称１"
                        ' A new item's tooltip starts empty, so assigning with = and appending
                        ' with &= give the same result. Every tooltip therefore begins with a line
                        ' break.
                        item.ToolTipText = vbNewLine & CStr(100) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TOKSK_NM2)
                        item.Text = "名称２"
                        item.ToolTipText = vbNewLine & CStr(100) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.KEISYO_NM)
                        item.Text = "敬称"
                        item.ToolTipText = vbNewLine & CStr(4) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TOKSK_RM)
                        item.Text = "略名"
                        item.ToolTipText = vbNewLine & CStr(20) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.POST_NO)
                        item.Text = "郵便番号"
                        item.ToolTipText &= vbNewLine & CStr(8) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.ADR1)
                        item.Text = "住所１"
                        item.ToolTipText &= vbNewLine & CStr(100) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.ADR2)
                        item.Text = "住所２"
                        item.ToolTipText &= vbNewLine & CStr(100) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TELNO)
                        item.Text = "電話番号"
                        item.ToolTipText &= vbNewLine & CStr(15) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FAXNO)
                        item.Text = "ＦＡＸ番号"
                        item.ToolTipText &= vbNewLine & CStr(15) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.MAIL)
                        item.Text = "メールアドレス"
                        item.ToolTipText &= vbNewLine & CStr(50) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.URL)
                        item.Text = "URL"
                        item.ToolTipText &= vbNewLine & CStr(50) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TOKSK_KM)
                        item.Text = "カナ名"
                        item.ToolTipText = vbNewLine & CStr(100) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.GOTANTOU)
                        item.Text = "先方担当者"
                        item.ToolTipText &= vbNewLine & CStr(20) & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.EIG_TNT_CD)
                        item.Text = "営業担当コード"
                        item.ToolTipText &= vbNewLine & "担当者マスタに登録済みのコードを指定"
                    Case CInt(MyId.JIGYOU_CD)
                        item.Text = "事業所コード"
                        item.ToolTipText &= vbNewLine & "事業所マスタに登録済みのコードを指定"
                    Case CInt(MyId.SEQSK_CD)
                        item.Text = "請求先コード"
                        item.ToolTipText &= vbNewLine & "自得意先コードまたは登録済みの請求先コードを指定"
                    Case CInt(MyId.NYUKIN_GRP_KBN)
                        item.Text = "入金グループ"
                        item.ToolTipText = vbNewLine & CStr(10) & " ﾊﾞｲﾄまで"

                    Case CInt(MyId.SIME_TYPE)
                        item.Text = "締切形式"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":月締め　" & CStr(2) & ":都度請求"

                    Case CInt(MyId.KAISYU_CD_TUDO)
                        item.Text = "回収方法都度請求用"
                        item.ToolTipText &= vbNewLine & "回収・決済方法マスタに登録済みのコードを指定"

                    Case CInt(MyId.SIME_YMD1)
                        item.Text = "締日"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & "月締めの場合1～27または99（末日）、都度の場合は0"

                    Case CInt(MyId.KAISYU_CD1)
                        item.Text = "回収方法コード"
                        item.ToolTipText &= vbNewLine & "回収・決済方法マスタに登録済みのコードを指定"

                    Case CInt(MyId.CHUKET_MD)
                        item.Text = "中間決算月日"
                        item.ToolTipText &= vbNewLine & "数字4桁　yymm形式　で指定"

                    Case CInt(MyId.CHUKET_KAISYU_CD)
                        item.Text = "中間決算　回収方法コード"
                        item.ToolTipText &= vbNewLine & "回収・決済方法マスタに登録済みのコードを指定"

                    Case CInt(MyId.HONKET_MD)
                        item.Text = "本決算月日"
                        item.ToolTipText &= vbNewLine & "数字4桁　yymm形式　で指定"

                    Case CInt(MyId.HONKET_KAISYU_CD)
                        item.Text = "本決算　回収方法コード"
                        item.ToolTipText &= vbNewLine & "回収・決済方法マスタに登録済みのコードを指定"

                    Case CInt(MyId.SEK_PRN_FL)
                        item.Text = "請求書種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & "=不要　" & CStr(1) & ":標準"

                    Case CInt(MyId.TOKSK_SYUBETU)
                        item.Text = "得意先種別"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":通常得意先　" & CStr(1) & ":自社"

                    Case CInt(MyId.KNG_HSU_FL)
                        item.Text = "金額端数区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":切捨 " & CStr(1) & ":切上 " & CStr(2) & ":四捨五入"

                    Case CInt(MyId.TAX_PROC_FL)
                        item.Text = "税処理区分"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":請求時外税　" & CStr(4) & ":行毎外税　" & CStr(9) & ":税計算なし"
                        item.ToolTipText &= vbNewLine & "都度請求の場合、「0:請求時外税」は指定できません"

                    Case CInt(MyId.TAX_HSU_FL)
                        item.Text = "税端数区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":切捨 " & CStr(1) & ":切上 " & CStr(2) & ":四捨五入"

                    Case CInt(MyId.GENKAKE_FL)
                        item.Text = "現掛区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(1) & ":掛売上　" & CStr(2) & ":現金売上"

                    Case CInt(MyId.TESUURYO_FL)
                        item.Text = "手数料負担区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":当方　" & CStr(1) & ":先方"

                    Case CInt(MyId.TEGATA_SITE)
                        item.Text = "手形サイト"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & "0～999"

                    Case CInt(MyId.KOZA_CD)
                        item.Text = "口座コード"
                        item.ToolTipText &= vbNewLine & "口座マスタに登録済みのコードを指定"

                    Case CInt(MyId.YAYOI_HJO)
                        ' The column is offered only when the configured accounting software
                        ' matches; otherwise no item is added. The Bugyo and Daijin cases below
                        ' follow the same rule.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi Then
                            item.Text = "弥生補助"
                            item.ToolTipText = vbNewLine & CStr(24) & " ﾊﾞｲﾄまで"
                        Else
                            GoTo cont
                        End If

                    Case CInt(MyId.BUGYO_TORISK)
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i Then
                            item.Text = "奉行取引先"
                            item.ToolTipText = vbNewLine & "半角文字のみ"
                            item.ToolTipText &= vbNewLine & CStr(13) & " ﾊﾞｲﾄまで"
                        Else
                            GoTo cont
                        End If

                    Case CInt(MyId.DAIJIN_HJO)
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin Then
                            item.Text = "大臣補助"
                            item.ToolTipText = vbNewLine & "半角文字のみ"
                            item.ToolTipText &= vbNewLine & CStr(4) & " ﾊﾞｲﾄまで"
                        Else
                            GoTo cont
                        End If

                    Case CInt(MyId.SOUSAI_SIRSK_CD)
                        item.Text = "相殺仕入先コード"
                        item.ToolTipText &= vbNewLine & "仕入先マスタに登録済みのコードを指定"

                    ' This range relies on the ids from IRAININ_NM to JIDO_MEIGI being declared
                    ' next to each other in MyId.
                    Case CInt(MyId.IRAININ_NM) To CInt(MyId.JIDO_MEIGI)
                        If gunyFB_HIKI_NYUKIN_OPTION <> 0 Then

                            Select Case intId

                                Case CInt(MyId.IRAININ_NM)
                                    item.Text = "振込依頼人名"
                                    item.ToolTipText &= vbNewLine & "振込依頼人名のカナを指定"
                                    item.ToolTipText &= vbNewLine & CStr(48) & " ﾊﾞｲﾄまで"

                                Case CInt(MyId.JIDO_HIKI_YOUHI)
                                    item.Text = "FB振替依頼"
                                    item.ToolTipText &= vbNewLine & "数字を指定"
                                    item.ToolTipText &= vbNewLine & CStr(0) & ":しない " & CStr(1) & ":する"

                                Case CInt(MyId.JIDO_HIKI_KOZA_FL)
                                    item.Text = "引落口座指定"
                                    item.ToolTipText &= vbNewLine & "数字を指定"
                                    item.ToolTipText &= vbNewLine & CStr(0) & ":取引口座を使用 " & CStr(1) & ":得意先で設定"

                                Case CInt(MyId.JIDO_BANK_CD)
                                    item.Text = "引落銀行コード"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "銀行コード（半角数字 " & CStr(4) & " 桁）を指定"

                                Case CInt(MyId.JIDO_BANK_NM)
                                    item.Text = "引落銀行名"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "銀行名（半角カナ " & CStr(15) & " 桁まで）を指定"

                                Case CInt(MyId.JIDO_SITEN_CD)
                                    item.Text = "引落支店コード"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "支店コード（半角数字 " & CStr(3) & " 桁）を指定"

                                Case CInt(MyId.JIDO_SITEN_NM)
                                    item.Text = "引落支店名"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "支店名（半角カナ " & CStr(15) & " 桁まで）を指定"

                                Case CInt(MyId.JIDO_KOZA_SYU)
                                    item.Text = "引落口座種別"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & CStr(1) & ":普通、" & CStr(2) & ":当座"

                                Case CInt(MyId.JIDO_KOZA_NO)
                                    item.Text = "引落口座番号"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "口座番号（半角数字 " & CStr(7) & " 桁）を指定"

                                Case CInt(MyId.JIDO_MEIGI)
                                    item.Text = "引落口座名義"
                                    item.ToolTipText &= vbNewLine & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                                    item.ToolTipText &= vbNewLine & ""
                                    item.ToolTipText &= vbNewLine & "口座名義（半角カナ " & CStr(30) & " 桁まで）を指定"

                            End Select

                        Else
                            GoTo cont
                        End If

                    Case CInt(MyId.YSN_T_DAY)
                        item.Text = "与信常備終了日"
                        item.ToolTipText &= vbNewLine & "日付を指定　yyyymmdd形式"

                    Case CInt(MyId.YSN_T_GAK)
                        item.Text = "与信常備限度額"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & "0～ " & CStr(999999999999)

                    Case CInt(MyId.YSN_R_DAY)
                        item.Text = "与信臨時終了日"
                        item.ToolTipText &= vbNewLine & "日付を指定　yyyymmdd形式"

                    Case CInt(MyId.YSN_R_GAK)
                        item.Text = "与信臨時限度額"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & "0～ " & CStr(999999999999)

                    Case CInt(MyId.HOSYO_SEIQ_FL)
                        item.Text = "保証請求区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":出庫時　" & CStr(1) & ":入庫時"

                    Case CInt(MyId.HOSYO_NISSU)
                        item.Text = "保証日数"
                        item.ToolTipText &= vbNewLine & "保証日数を指定"
                        item.ToolTipText &= vbNewLine & "範囲（" & CStr(0) & "～" & CStr(99) & "）"

                    Case CInt(MyId.TKA_SYURUI)
                        item.Text = "販売単価種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":標準売上単価　" & CStr(1) & "～" & CStr(4) & ":売上単価1～4　" & CStr(5) & ":売上原単価　" & CStr(6) & "=最終売上単価"

                    Case CInt(MyId.TKA_KAKE_RATE)
                        item.Text = "販売単価掛率"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & "0～255"

                    Case CInt(MyId.TKA_SYURUI_RENT)
                        item.Text = "ﾚﾝﾀﾙ単価種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":標準売上単価　" & CStr(1) & "～" & CStr(4) & ":売上単価1～4"

                    Case CInt(MyId.TKA_KAKE_RATE_RENT)
                        item.Text = "ﾚﾝﾀﾙ単価掛率"
                        item.ToolTipText &= vbNewLine & "数値を指定"
                        item.ToolTipText &= vbNewLine & "0～255"

                    Case CInt(MyId.NHN_PRN_FL)
                        item.Text = "納品書種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":不要　" & CStr(1) & ":標準"

                    Case CInt(MyId.NHNSEQ_PRN_FL)
                        item.Text = "納品請求書種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":不要　" & CStr(1) & ":標準"

                    Case CInt(MyId.HIKITORI_PRN_FL)
                        item.Text = "引取書種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":不要　" & CStr(1) & ":標準"

                    Case CInt(MyId.KENSYU_PRN_FL)
                        item.Text = "検収報告書種類"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":不要　" & CStr(1) & ":標準"

                    Case CInt(MyId.TOKSK_BNR_CD)
                        item.Text = "得意先分類コード"
                        item.ToolTipText &= vbNewLine & "得意先分類マスタに登録済みのコードを指定"

                    Case CInt(MyId.TOKSK_KBN1) To CInt(MyId.TOKSK_KBN5)
                        ' The number is the offset from TOKSK_KBN1 plus one. For example,
                        ' TOKSK_KBN3 gives the suffix 3.
                        item.Text = "得意先区分" & CStr(intId - CInt(MyId.TOKSK_KBN1) + 1)
                        item.ToolTipText &= vbNewLine & "半角1文字のみ"

                    Case CInt(MyId.BIKOU)
                        item.Text = "備考"
                        item.ToolTipText &= vbNewLine & CStr(40) & " ﾊﾞｲﾄまで"

                    Case CInt(MyId.BIKOU2)
                        item.Text = "備考2"
                        item.ToolTipText &= vbNewLine & CStr(40) & " ﾊﾞｲﾄまで"

                    Case CInt(MyId.BIKOU3)
                        item.Text = "備考3"
                        item.ToolTipText &= vbNewLine & CStr(40) & " ﾊﾞｲﾄまで"

                    Case CInt(MyId.SIYO_KBN)
                        item.Text = "使用区分"
                        item.ToolTipText &= vbNewLine & "数字を指定"
                        item.ToolTipText &= vbNewLine & CStr(0) & ":使用しない　" & CStr(1) & ":使用する　" & CStr(2) & ":売上停止"

                End Select

                ' The Tag holds the boxed id, so the column chosen from this item can be matched
                ' against MyId.
                item.Tag = intId

                ' An id whose case set no text is not added, even though it reached this point.
                If item.Text.Trim <> "" Then
                    PO_ListView.Items.Add(item)
                End If

' This is the target for ids that are skipped, so they get no item and move straight to the next
' id.
cont:
            Next

            intRet = 0

        Catch ex As Exception
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        sf.GetMethod().ReflectedType.ToString & vbNewLine & _
                        sf.GetMethod().Name
        End Try
exit_function:

        Return intRet

    End Function

#Region "親子区分ソート用クラス"
    ''' <summary>
    ''' Wraps one prepared customer record so an ArrayList of them can be sorted by the parent/child
    ''' flag OYA_FL.
    ''' </summary>
    Public Class Product_Tk
        Implements IComparable

        Private _gtypToksk As New CLS_M32_Toksk.gtypToksk
        Public ReadOnly Property gtypToksk() As CLS_M32_Toksk.gtypToksk
            Get
                Return _gtypToksk
            End Get
        End Property
        Public Sub New(ByVal product_Tk As CLS_M32_Toksk.gtypToksk)
            _gtypToksk = product_Tk
        End Sub
        ''' <summary>
        ''' Returns the other record's OYA_FL minus this one's, which sorts in descending flag
        ''' order. For example, with this flag 0 and the other 1, the result is 1, so this record
        ''' sorts after the other.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer _
                        Implements IComparable.CompareTo

            ' Nothing counts as smaller than any record, so it sorts first.
            If obj Is Nothing Then
                Return 1
            End If
            If Me.GetType() Is obj.GetType() Then
                Return CInt(DirectCast(obj, Product_Tk)._gtypToksk.OYA_FL - _gtypToksk.OYA_FL)
            Else
                ' Comparing with any other type throws, so the list being sorted must hold only
                ' Product_Tk items.
                Throw New ArgumentException("別の型とは比較できません。", "obj")
            End If
        End Function

    End Class
#End Region

    ''' <summary>
    ''' This flag is shared between the customer-code case of CheckDataLine and the insert-or-update
    ''' decision at the end of that method, and it is overwritten for each line.
    ''' </summary>
    Private m_existMyRec As Boolean
    ''' <summary>
    ''' Set by GetOtherMaster from the column map. The short-name and Yayoi flags let CheckDataLine
    ''' derive those values from name 1 only when their columns are absent.
    ''' </summary>
    Private m_existIdRm As Boolean
    Private m_existIdYayoiHjo As Boolean
    Private m_existIdSiyoKbn As Boolean

    ''' <summary>
    ''' Accessors created by the two loader methods on the shared connection. The customer accessor
    ''' is also used for locking, loading, checks and writes.
    ''' </summary>
    Private m_clsToksk As CLS_M32_Toksk = Nothing
    Private m_clsJigyou As CLS_M20_Jigyou = Nothing
    Private m_clsKaisyu As CLS_M23_Kaisyu = Nothing
    Private m_clsKoza As CLS_M24_Koza = Nothing
    Private m_clsTanto As CLS_M29_Tanto = Nothing
    Private m_clsTokskBnr As CLS_M31_TokskBnr = Nothing
    Private m_clsSirsk As CLS_M42_Sirsk = Nothing

    ''' <summary>
    ''' Lookup lists filled by the loaders and searched by the code-column cases in CheckDataLine.
    ''' </summary>
    Private m_lstJigyou As New List(Of CLS_M20_Jigyou.gtypJigyou)
    Private m_lstKaisyu As New List(Of CLS_M23_Kaisyu.gtypKaisyu)
    Private m_lstKoza As New List(Of CLS_M24_Koza.gtypKoza)
    Private m_lstTanto As New List(Of CLS_M29_Tanto.gtypTanto)
    Private m_lstTokskBnr As New List(Of MstDef.gtypBnr)
    Private m_lstSirsk As New List(Of CLS_M42_Sirsk.gtypSirsk)

    ''' <summary>
    ''' The default collection code picked in GetMasterList_NeedAlways is copied into each record's
    ''' four collection-code fields before the row is read.
    ''' </summary>
    Private m_defaultKaisyuCd As String = ""
    Private m_defaultJigyouCd As String = ""

    ''' <summary>
    ''' Column ids matched against m_arrID entries, numbered from 0 in declaration order. The range
    ''' cases in SetListTokskItem depend on that order, and ListEnd must stay last because it serves
    ''' as the count of ids.
    ''' </summary>
    Private Enum MyId
        TOKSK_CD = 0
        TOKSK_NM1
        TOKSK_NM2
        KEISYO_NM
        TOKSK_RM
        POST_NO
        ADR1
        ADR2
        TELNO
        FAXNO
        MAIL
        URL
        TOKSK_KM
        GOTANTOU
        EIG_TNT_CD
        JIGYOU_CD
        SEQSK_CD
        NYUKIN_GRP_KBN
        SIME_TYPE
        KAISYU_CD_TUDO
        SIME_YMD1
        KAISYU_CD1
        CHUKET_MD
        CHUKET_KAISYU_CD
        HONKET_MD
        HONKET_KAISYU_CD
        SEK_PRN_FL
        TOKSK_SYUBETU
        KNG_HSU_FL
        TAX_PROC_FL
        TAX_HSU_FL
        GENKAKE_FL
        TESUURYO_FL
        TEGATA_SITE
        KOZA_CD
        YAYOI_HJO
        BUGYO_TORISK
        DAIJIN_HJO
        SOUSAI_SIRSK_CD
        IRAININ_NM
        JIDO_HIKI_YOUHI
        JIDO_HIKI_KOZA_FL
        JIDO_BANK_CD
        JIDO_BANK_NM
        JIDO_SITEN_CD
        JIDO_SITEN_NM
        JIDO_KOZA_SYU
        JIDO_KOZA_NO
        JIDO_MEIGI
        YSN_T_DAY
        YSN_T_GAK
        YSN_R_DAY
        YSN_R_GAK
        HOSYO_SEIQ_FL
        HOSYO_NISSU
        TKA_SYURUI
        TKA_KAKE_RATE
        TKA_SYURUI_RENT
        TKA_KAKE_RATE_RENT
        NHN_PRN_FL
        NHNSEQ_PRN_FL
        HIKITORI_PRN_FL
        KENSYU_PRN_FL
        TOKSK_BNR_CD
        TOKSK_KBN1
        TOKSK_KBN2
        TOKSK_KBN3
        TOKSK_KBN4
        TOKSK_KBN5
        BIKOU
        BIKOU2
        BIKOU3
        SIYO_KBN
        ListEnd
    End Enum

End Module
