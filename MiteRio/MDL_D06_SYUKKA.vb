''' <summary>
''' Turns one order, picked by its data number, into shipment records and sales slips, then writes
''' them. SyukkaProc drives the work: ReadJyuData runs up to three SELECTs into a shared DataSet and
''' turns the rows into module-level lists (shipments to add, order body lines to flag, the order
''' header to lock, sales slips to add). WriteDataToDb then writes those lists in a fixed order,
''' inside its own transaction when the caller allows commit. Sales slips are built through the
''' SetUri helpers and UpdateUriStruct, which renumbers lines, totals by tax rate, appends a slip
''' tax line and sets collection-schedule fields. Two public helpers build warning and error texts
''' for cancelling or redoing a shipment from a list of sales slips.
''' </summary>
Module MDL_D06_SYUKKA

    '============================================================================================
    '
    '	モジュール｀名：MDL_D06_SYUKKA
    '
    '	機能：出荷処理（更新系）
    '
    '============================================================================================

    Private Enum enmJyuZanType
        ''' <summary>
        ''' Read scope for MakeSqlReadJyu: All adds no item-class clause, and Rental keeps only rows
        ''' whose class is 101 or more. Hanbai is never passed by this module, because sales rows
        ''' come from MakeSqlReadJyu_Hanbai.
        ''' </summary>
        All = 0
        Rental = 1
        Hanbai = 2
    End Enum

    ''' <summary>
    ''' Chooses how SetUriHdStruct_Common sets the slip date: Rental always takes START_YMD, and
    ''' Hanbai takes START_YMD or HAIT_YMD depending on gunySYUKKA_URI_YMD.
    ''' </summary>
    Private Enum enmUriDenType
        Rental = 0
        Hanbai = 1
    End Enum

    ''' <summary>
    ''' Used by UpdateUriStruct: IkkatuZei receives the rounded slip tax from CalcDenpyoZei, and
    ''' LineZei receives the difference between that tax and the summed line taxes. MeiSeq is only
    ''' reset.
    ''' </summary>
    Public Structure typTaxLine
        Public MeiSeq As Integer
        Public LineZei As Decimal
        Public IkkatuZei As Decimal

        Public Sub Initialize()
            Me.MeiSeq = 0
            Me.LineZei = 0
            Me.IkkatuZei = 0
        End Sub

    End Structure

    ''' <summary>
    ''' Running slip totals that UpdateUriStruct accumulates per body line, with each base-fee
    ''' sub-line counted into the same amount, pre-tax and tax sums.
    ''' </summary>
    Public Structure typBdTotal
        Public LineCnt As Integer
        Public KIN As Decimal
        Public ZEIOFF As Decimal
        Public ZEI As Decimal

        Public Sub Initialize()
            Me.LineCnt = 0
            Me.KIN = 0
            Me.ZEIOFF = 0
            Me.ZEI = 0
        End Sub

    End Structure

    ''' <summary>
    ''' One entry per tax rate in the array that AddToTotalByZeirit grows and CalcDenpyoZei reads;
    ''' ZEIRIT is the lookup key and the other fields are sums.
    ''' </summary>
    Public Structure typTotalByZeirit
        Public ZEIRIT As Decimal
        Public KIN As Decimal
        Public ZEIOFF As Decimal
        Public ZEI As Decimal

        Public Sub Initialize()
            Me.ZEIRIT = 0
            Me.KIN = 0
            Me.ZEIOFF = 0
            Me.ZEI = 0
        End Sub

    End Structure

    ''' <summary>
    ''' One order body line to mark as shipped; MakeList_JyuBd fills it and
    ''' UpdateJyuBdSyukkaFlFromList writes it.
    ''' </summary>
    Private Structure typJyuBdUpd
        Dim JDATA_NO As Integer
        Dim JMEI_SEQ As Integer
        Dim SYUKKA_FL As FKDef.genmSyukkaFl
    End Structure

    Private Structure typJyuHdUpd
        ''' <summary>
        ''' CNTER is the header counter as it stood at read time; UpdateJyuHdCnterFromList passes it
        ''' to Lock_D06_JYU_HD together with the data number.
        ''' </summary>
        Dim JDATA_NO As Integer
        Dim CNTER As Integer
    End Structure

    ''' <summary>
    ''' Item name written on the slip tax line that UpdateUriStruct appends.
    ''' </summary>
    Private Const C_DENPYOUZEI_HINMEI As String = "消費税"

    '出荷処理で取り扱う変数
    Private m_sStartYmd As String
    ''' <summary>
    ''' Work lists shared by the read and write steps. SyukkaProc clears them, ReadJyuData and its
    ''' MakeList helpers fill them, and WriteDataToDb and its Insert/Update helpers consume them.
    ''' Each call therefore handles exactly one order.
    ''' </summary>
    Private m_UriData_AddLst As New List(Of CLS_D11_Uri.gtypUriHd)
    Private m_JyuHd_UpdLst As New List(Of typJyuHdUpd)
    ''' <summary>
    ''' SYUKKA_DATA_NO in these records has a value only after InsertSyukkaDataFromList writes the
    ''' assigned numbers back, and the sales insert depends on those numbers.
    ''' </summary>
    Private m_SyukkaData_AddLst As New List(Of CLS_D08_Syukka.gtypSyukka)
    Private m_JyuBd_UpdLst As New List(Of typJyuBdUpd)

    'SQL実行用オブジェクト
    Private m_ds As DataSet = Nothing

    '============================================================================================
    '[機能]      指定された受注データを元に、出荷データ・売上データを作成する
    '[引数]      PI_JDataNo     :受注データNo
    '            PI_sStartYmd   :作成年月日
    '            PI_UpDateOnly  :出荷フラグ”済”だけ読み込む
    '            PO_UriHanDataNo:返品なしレンタル税込一括の売上データの売上データNoを返す
    '            PI_CanCommit   :True→トランザクション中であっても、Commit可
    '                            False→トランザクション中は、Commit不可
    '            PO_ErrMsg      :エラー内容 
    '            PO_SaiWrnMsg   :再出荷する場合の警告メッセージ（請求済み警告）
    '[戻り値]    0      :正常
    '            0以外  :エラー
    '============================================================================================
    Public Function SyukkaProc(ByVal PI_JDataNo As Integer,
                               ByVal PI_sStartYmd As String,
                               ByVal PI_UpDateOnly As Boolean,
                               ByRef PO_UriHanDataNo As Integer,
                               ByVal PI_CanCommit As Boolean,
                               ByRef PO_ErrMsg As String,
                               ByRef PO_SaiWrnMsg As String) As Integer

        ' The result stays C_ERROR unless every step succeeds; an exception only fills PO_ErrMsg.
        ' The two steps must run in this order, because WriteDataToDb writes only what ReadJyuData
        ' left in the module lists.
        SyukkaProc = C_ERROR
        Try
            PO_ErrMsg = ""
            PO_SaiWrnMsg = ""

            ' m_sStartYmd is used later for the customer closing-flag update. The lists are
            ' cleared so nothing from an earlier order is written for this one.
            m_sStartYmd = PI_sStartYmd
            m_UriData_AddLst.Clear()
            m_JyuHd_UpdLst.Clear()
            m_SyukkaData_AddLst.Clear()
            m_JyuBd_UpdLst.Clear()

            '------------------------------------------------------------------------------------
            '処理①出荷処理のため、未出荷の受注データの読込、Addデータ作成
            '------------------------------------------------------------------------------------
            '受注データを読み込む
            '--------------------
            Dim lngStat As Integer
            lngStat = ReadJyuData(PI_JDataNo, PI_UpDateOnly, PO_ErrMsg)
            ' Status 15 counts as success with nothing written, and PO_UriHanDataNo then keeps the
            ' value the caller passed.
            Select Case lngStat
                Case 15
                    SyukkaProc = C_NORMAL
                    Exit Function
                Case C_NORMAL
                Case Else
                    SyukkaProc = C_ERROR
                    Exit Function
            End Select

            '------------------------------------------------------------------------------------
            '処理②データセット（リスト）の内容をDBへ反映
            '------------------------------------------------------------------------------------
            'テーブル更新
            '--------------------
            lngStat = WriteDataToDb(PI_CanCommit, PO_ErrMsg, PO_SaiWrnMsg)
            Select Case lngStat
                ' C_ERR_BUNFU and C_ERR_UPDAFTRDEL pass through unchanged so the caller can tell
                ' them apart; any other failure is reported as C_ERROR.
                Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                    SyukkaProc = lngStat
                    Exit Function
                Case C_NORMAL
                Case Else
                    SyukkaProc = C_ERROR
                    Exit Function
            End Select

            ' Picks the first slip whose first body line has a class below 101, or whose customer
            ' closing type is Tudo and whose first line is Rent_Ikkatu or Rent_HigimeIkkatu.
            ' DATA_NO is read from the list entry that InsertUriDataFromList replaced after
            ' inserting. Slips with no lines are skipped. If no slip qualifies, PO_UriHanDataNo
            ' keeps its incoming value.
            If m_UriData_AddLst.Count > 0 Then
                For i As Integer = 0 To m_UriData_AddLst.Count - 1
                    If m_UriData_AddLst(i).Bd.Count > 0 Then
                        '一括重複フラグが立っていない税込レンタル一括が存在すれば、その売上データNoを返す
                        If m_UriData_AddLst(i).Bd(0).HIN_SYU_BNR < 101 OrElse m_UriData_AddLst(i).M32_SIME_TYPE = FKDef.genmSimeType.Tudo And (m_UriData_AddLst(i).Bd(0).HIN_SYU_BNR = FKDef.genmHinSyuBnr.Rent_Ikkatu Or m_UriData_AddLst(i).Bd(0).HIN_SYU_BNR = FKDef.genmHinSyuBnr.Rent_HigimeIkkatu) Then
                            PO_UriHanDataNo = m_UriData_AddLst(i).DATA_NO
                            Exit For
                        End If
                    End If
                Next
            End If

            SyukkaProc = C_NORMAL
        Catch ex As Exception
            ' The error text is the exception message plus the type and name of frame 0 of a new
            ' stack trace, which is the current method; every handler below repeats this pattern.
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      指定された受注データを判断し、必要なデータを読み込んで、出荷処理、
    '            売上データ作成処理に必要な情報を取得する
    '[引数]      PI_JDataNo     :受注データNo
    '            PI_UpDateOnly  :出荷フラグ”済”だけ読み込む
    '            PO_ErrMsg      :エラー内容
    '[戻り値]    0      :正常
    '            0以外  :エラー
    '============================================================================================
    Private Function ReadJyuData(ByVal PI_JDataNo As Integer,
                                 ByVal PI_UpDateOnly As Boolean,
                                 ByRef PO_ErrMsg As String) As Integer

        ' Any early exit leaves C_ERROR with PO_ErrMsg set, except the Com01Err.Inv case, which
        ' returns 15. On success the module lists hold everything WriteDataToDb needs: shipments
        ' and body flags from the full read, sales slips from the rental and sales reads, and the
        ' header counter.
        ReadJyuData = C_ERROR
        Try
            PO_ErrMsg = ""

            'SQL作成（所定のレコードを読み込む）
            '----------------------------------------------------
            Dim sSqlTmpAll As String = MakeSqlReadJyu(PI_JDataNo, enmJyuZanType.All, PI_UpDateOnly)
            ' Three queries over the same order. The full read feeds shipments, body flags and
            ' base-fee lookups; the rental read feeds the rental slip; the sales read feeds the
            ' sales slip. All three strings are built even when a flag below keeps one of them
            ' from running.
            Dim sSqlTmpRental As String = MakeSqlReadJyu(PI_JDataNo, enmJyuZanType.Rental, PI_UpDateOnly)
            Dim sSqlTmpHanbai As String = MakeSqlReadJyu_Hanbai(PI_JDataNo, PI_UpDateOnly)

            ' m_ds exists only for the length of this call. The Finally block disposes it, and
            ' Select_D07_JYU_BD_SubLine, reached through MakeList_UriHd during this call, reads
            ' Tables(0) from it.
            m_ds = New DataSet

            '読込実施
            '----------------------------------------------------
            Dim lngStat As Com01Def.Com01Err
            ' The full read runs first, so it becomes Tables(0). Com01Err.Inv maps to 15, which
            ' SyukkaProc treats as success with nothing to write; any other non-zero status is an
            ' error.
            lngStat = gcnnMain.ExecuteAdapter(sSqlTmpAll, m_ds, "")
            Select Case lngStat
                Case 0
                Case Com01Def.Com01Err.Inv
                    ReadJyuData = 15
                    Exit Function
                Case Else
                    PO_ErrMsg = "受注データの読み込みに失敗しました。(全て)"
                    Exit Function
            End Select

            If g_UriAraikaeFl_Rental = True Then

                ' The optional reads fail only on a negative status, so an empty rental or sales
                ' result is accepted and simply produces no slip.
                lngStat = gcnnMain.ExecuteAdapter(sSqlTmpRental, m_ds, "Rental")
                If lngStat < 0 Then
                    PO_ErrMsg = "受注データの読み込みに失敗しました。(レンタルのみ)"
                    Exit Function
                End If

            End If
            If g_UriAraikaeFl_Hanbai = True Then
                lngStat = gcnnMain.ExecuteAdapter(sSqlTmpHanbai, m_ds, "Hanbai")
                If lngStat < 0 Then
                    PO_ErrMsg = "受注データの読み込みに失敗しました。(販売のみ)"
                    Exit Function
                End If

            End If


            'ボディ行から出荷データの元になる情報を取得
            '----------------------------------------------------
            If MakeList_Syukka(m_ds.Tables(0), PO_ErrMsg) <> C_NORMAL Then Exit Function

            'ボディ行から受注データ（ボディ）更新用の情報を取得
            '----------------------------------------------------
            If MakeList_JyuBd(m_ds.Tables(0), PO_ErrMsg) <> C_NORMAL Then Exit Function

            ' Cleared again so that, when the write step runs, the list holds only slips built
            ' from this read.
            m_UriData_AddLst.Clear()

            If g_UriAraikaeFl_Rental = True Then

                ' Tables(1) is the rental read, which runs right after the first read. The
                ' sales read is addressed by its name, because it is Tables(1) when rental is off.
                If m_ds.Tables(1).Rows.Count > 0 Then
                    If MakeList_UriHd(m_ds.Tables(1), enmUriDenType.Rental, PO_ErrMsg) <> C_NORMAL Then Exit Function
                End If
            End If
            If g_UriAraikaeFl_Hanbai = True Then
                ' Sales rows go through the same builder as rental rows. Only the slip-type
                ' argument differs, and it changes the slip date rule in SetUriHdStruct_Common.
                If m_ds.Tables("Hanbai").Rows.Count > 0 Then
                    If MakeList_UriHd(m_ds.Tables("Hanbai"), enmUriDenType.Hanbai, PO_ErrMsg) <> C_NORMAL Then Exit Function
                End If


            End If

            '(受注ヘッダテーブル用データ）
            Dim JyuHDtmp As New typJyuHdUpd
            With JyuHDtmp
                ' Every row of the full read carries the same header columns, because the query
                ' filters on one JDATA_NO, so the first row supplies the header's data number and
                ' counter.
                .JDATA_NO = CInt(m_ds.Tables(0).Rows(0)("JDATA_NO"))
                .CNTER = CInt(m_ds.Tables(0).Rows(0)("CNTER"))
            End With
            m_JyuHd_UpdLst.Add(JyuHDtmp)
            ReadJyuData = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            Try
                ' Disposal errors are swallowed so they cannot replace the result already set.
                If m_ds IsNot Nothing Then
                    m_ds.Dispose()
                    m_ds = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

    End Function

    '============================================================================================
    '[機能]      受注データを読み込むSELECT文文字列を作成する
    '[引数]      PI_JDataNo     :受注データNo
    '            PI_JyuZanType  :読込種別（全て／レンタル税込一括の売上データがない場合、レンタル／販売のみ）
    '            PI_UpDateOnly  :TRUE　　 ：更新処理（データがあるレコードのみを読み込む）
    '                           :FALSEorPI_JyuZanType.Hanbai：更新処理していない（データがないレコードも読み込む）
    '[戻り値]    SELECT文文字列
    '============================================================================================
    Private Function MakeSqlReadJyu(ByVal PI_JDataNo As Integer,
                                    ByVal PI_JyuZanType As enmJyuZanType,
                                    ByVal PI_UpDateOnly As Boolean) As String

        Dim SBw As New Text.StringBuilder
        ' Single quotes in the company code are doubled so the code can sit inside the SQL string
        ' literals used in the joins and the WHERE clause.
        Dim sKaiCd As String = Replace(gstrKaiCd, "'", "''")

        '①更新処理の時、”出荷”済みの受注データだけを読み込む
        '--------------------------------------------------------
        SBw.Length = 0
        ' The WHERE conditions are built first into sSqlTmp. Each one ends in AND so any of them
        ' can be left out, and the company-code test closes the chain. Example with update-only,
        ' the Rental scope and both flags on: D07.SYUKKA_FL = 1 AND (M62.HIN_SYU_BNR >= 101) AND
        ' NOT (...) AND D07.DENKU_CD NOT IN ('490') AND D06.JDATA_NO = n AND D06.KAISYA_CD =
        ' '...'.
        If PI_UpDateOnly = True Then
            SBw.AppendLine(" D07.SYUKKA_FL = 1 AND ")
        End If

        '②読込種別
        '-------------------
        Select Case PI_JyuZanType
            Case enmJyuZanType.Rental
                ' The Rental scope keeps classes 101 and above; the All scope adds nothing here.
                SBw.AppendLine(" (M62.HIN_SYU_BNR >= 101) AND ")

        End Select

        '〇販売売上になる行が抜ける品目分類に該当する場合
        '   受注ボディ：出荷フラグ更新済″済”の行は読み込まない
        '-------------------------------------------------------------------------------------------------------------
        SBw.AppendLine(" NOT (M62.HIN_SYU_BNR IN (111,121,141) AND D07.SYUKKA_FL = 1) AND ")

        '販売を使用するに設定されていない場合、販売系の品種分類の行を除外する。
        '----------------------------------------------------
        If g_UriAraikaeFl_Hanbai = False Then
            ' Before this point, lines of class 111, 121 or 141 already flagged as shipped are
            ' always dropped, whatever the scope. When sales slips are off, classes 0, 51 and 41
            ' are dropped too, so they produce neither shipments nor body flag updates.
            SBw.AppendLine(" M62.HIN_SYU_BNR NOT IN (0,51,41) AND ")

        End If
        '「レンタルの売上データを同時に計上するか」がFalseの場合
        'レンタル系の品種分類の行を除外する。
        '----------------------------------------------------
        If g_UriAraikaeFl_Rental = False Then
            ' In the same way, classes 101 and 102 are dropped when rental slips are off.
            SBw.AppendLine(" M62.HIN_SYU_BNR NOT IN (101,102) AND ")
        End If

        '受注伝票明細ボディレコードの伝区コードが”490”（その他伝票消費税）のレコードは除外する
        '---------------------------------------------------
        SBw.AppendLine(" D07.DENKU_CD NOT IN ('490') AND ")

        ' The data number is joined into the text as is; the header row is chosen by data number
        ' and company code together.
        SBw.AppendLine(" D06.JDATA_NO = " & PI_JDataNo & " AND ")
        SBw.AppendLine(" D06.KAISYA_CD = '" & sKaiCd & "' ")

        Dim sSqlTmp As String = SBw.ToString()

        '(1)query(1):受注データを読み込む
        '==============================================================================
        SBw.Length = 0
        SBw.AppendLine("SELECT ")
        SBw.AppendLine(" D06.KAISYA_CD, ")
        SBw.AppendLine(" D06.JDATA_NO, ")
        SBw.AppendLine(" D06.JYU_NO, ")
        SBw.AppendLine(" D06.MIT_NO, ")
        SBw.AppendLine(" D06.SETL_YMD, ")
        SBw.AppendLine(" D06.DEN_YMD, ")
        SBw.AppendLine(" D06.START_YMD, ")
        SBw.AppendLine(" D06.HAIT_YMD, ")
        SBw.AppendLine(" D06.HAIT_TIME, ")
        SBw.AppendLine(" D06.SIME_YMD_FL, ")
        SBw.AppendLine(" D06.SIME_YMD_FIRST, ")
        SBw.AppendLine(" D06.TOKSK_TNO, ")
        SBw.AppendLine(" D06.TOKSK_CD, ")
        SBw.AppendLine(" D06.TOKSK_NM1, ")
        SBw.AppendLine(" D06.TOKSK_NM2, ")
        SBw.AppendLine(" D06.GENBA_CD, ")
        SBw.AppendLine(" D06.GENBA_NM1, ")
        SBw.AppendLine(" D06.GENBA_NM2, ")
        SBw.AppendLine(" D06.GOTANTOU, ")
        SBw.AppendLine(" D06.GENKAKE_FL, ")
        SBw.AppendLine(" D06.TAX_PROC_FL, ")
        SBw.AppendLine(" D06.TAN_CD, ")
        SBw.AppendLine(" D06.BUKA_CD, ")
        SBw.AppendLine(" D06.JIGYOU_CD, ")
        SBw.AppendLine(" D06.UNSO_TAN_CD, ")
        SBw.AppendLine(" D06.KENMEI, ")
        SBw.AppendLine(" D06.POST_NO, ")
        SBw.AppendLine(" D06.ADR1, ")
        SBw.AppendLine(" D06.ADR2, ")
        SBw.AppendLine(" D06.TELNO, ")
        SBw.AppendLine(" D06.TEKI_CD, ")
        SBw.AppendLine(" D06.TEKI_NM, ")
        SBw.AppendLine(" D06.MEMO, ")
        SBw.AppendLine(" D06.CHECK_FL, ")
        SBw.AppendLine(" D06.DENHA_FL, ")
        SBw.AppendLine(" D06.TRK_YMD, ")
        SBw.AppendLine(" D06.MNT_YMD, ")
        SBw.AppendLine(" D06.CHG_YMD, ")
        SBw.AppendLine(" D06.INPMAN, ")
        SBw.AppendLine(" D06.CNTER, ")
        SBw.AppendLine(" D07.JMEI_SEQ, ")
        SBw.AppendLine(" D07.LINE_NO, ")
        SBw.AppendLine(" D07.GYO_SYU_FL, ")
        SBw.AppendLine(" D07.DENKU_CD, ")
        SBw.AppendLine(" D07.SYUKKA_FL, ")
        SBw.AppendLine(" D07.SOUKO_CD, ")
        SBw.AppendLine(" D07.HIN_CD, ")
        SBw.AppendLine(" D07.HIN_NM1, ")
        SBw.AppendLine(" D07.KIKAKU, ")
        SBw.AppendLine(" D07.HIN_SYU_CD, ")
        SBw.AppendLine(" D07.KAZEI_CD, ")
        SBw.AppendLine(" D07.ZEIRIT, ")
        SBw.AppendLine(" D07.SUR, ")
        SBw.AppendLine(" D07.TANI_NM, ")
        SBw.AppendLine(" D07.TANKA, ")
        SBw.AppendLine(" D07.KIN, ")
        SBw.AppendLine(" D07.ZEIOFF, ")
        SBw.AppendLine(" D07.ZEI, ")
        SBw.AppendLine(" D07.IKKATUZEI, ")
        SBw.AppendLine(" D07.GENTANKA, ")
        SBw.AppendLine(" D07.GENKA, ")
        SBw.AppendLine(" D07.GEN_ZEIOFF, ")
        SBw.AppendLine(" D07.GEN_ZEI, ")
        SBw.AppendLine(" D07.HAIT_KBN, ")
        SBw.AppendLine(" D07.HENK_KBN, ")
        SBw.AppendLine(" D07.HENK_YMD, ")
        SBw.AppendLine(" D07.TUKISU, ")
        SBw.AppendLine(" D07.NISSU, ")
        SBw.AppendLine(" D07.HOSYO_NISSU, ")
        SBw.AppendLine(" D07.IDLE_VALID_FL, ")
        SBw.AppendLine(" D07.BIKOU, ")
        SBw.AppendLine(" D07.SIRSK_CD, ")
        SBw.AppendLine(" D07.CHECK_MK, ")
        ' ISNULL supplies defaults when a master row is absent: class 0, empty tax and closing
        ' codes, 0 for the numeric item settings and 2 for both customer rounding flags.
        SBw.AppendLine(" ISNULL(M62.HIN_SYU_BNR, 0) AS M62_HIN_SYU_BNR, ")
        SBw.AppendLine(" ISNULL(M52.KAZEI_URICD, '') AS M52_KAZEI_URICD, ")
        SBw.AppendLine(" ISNULL(M52.KAZEI_SIRCD, '') AS M52_KAZEI_SIRCD, ")
        SBw.AppendLine(" ISNULL(M52.JISYA_TASYA_FL, 0) AS M52_JISYA_TASYA_FL, ")
        SBw.AppendLine(" ISNULL(M52.HOSYO_NISSU, 0) AS M52_HOSYO_NISSU, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI, 0) AS M52_HGEN_TNK_NUKI, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_RENT, 0) AS M52_HGEN_TNK_NUKI_RENT, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_HI, 0) AS M52_HGEN_TNK_NUKI_HI, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_TUKI, 0) AS M52_HGEN_TNK_NUKI_TUKI, ")
        SBw.AppendLine(" ISNULL(M52.HURI_TNK_NUKI_KIHON, 0) AS M52_HURI_TNK_NUKI_KIHON, ")
        SBw.AppendLine(" ISNULL(M52.MESSON_TNK_NUKI, 0) AS M52_MESSON_TNK_NUKI, ")
        SBw.AppendLine(" ISNULL(M52.TANI_JUR, 0) AS M52_TANI_JUR, ")
        SBw.AppendLine(" ISNULL(M52.JISYA_TASYA_FL, 0) AS M52_JISYA_TASYA_FL, ")
        SBw.AppendLine(" ISNULL(M52.ZAIKO_YOUHI, 0) AS M52_ZAIKO_YOUHI, ")
        SBw.AppendLine(" ISNULL(M52.GENKA_HOU, 0) AS M52_GENKA_HOU, ")
        SBw.AppendLine(" ISNULL(M32.KNG_HSU_FL, 2) AS M32_KNG_HSU_FL, ")
        SBw.AppendLine(" ISNULL(M32.TAX_HSU_FL, 2) AS M32_TAX_HSU_FL, ")
        SBw.AppendLine(" ISNULL(M32.SIME_TYPE, '') AS M32_SIME_TYPE")
        SBw.AppendLine("FROM ")
        SBw.AppendLine(" D06_JYU_HD AS D06 ")
        ' The body table is LEFT JOINed, but the WHERE tests on D07 columns, such as DENKU_CD NOT
        ' IN, are not true for NULL. A header with no body line therefore yields no row.
        SBw.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
        SBw.AppendLine("   D07.JDATA_NO = D06.JDATA_NO AND ")
        SBw.AppendLine("   D07.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M62_HIN_SYU AS M62 ON ")
        SBw.AppendLine("   M62.HIN_SYU_CD = D07.HIN_SYU_CD AND ")
        SBw.AppendLine("   M62.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M32_TOKSK AS M32 ON ")
        SBw.AppendLine("   M32.TOKSK_CD = D06.TOKSK_CD AND ")
        SBw.AppendLine("   M32.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M52_HIN AS M52 ON ")
        SBw.AppendLine("   M52.HIN_CD = D07.HIN_CD AND ")
        SBw.AppendLine("   M52.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine("WHERE ")
        SBw.AppendLine(sSqlTmp)
        SBw.AppendLine("ORDER BY ")
        ' Rows come out in slip line order, with a line's main row and sub-rows kept together by
        ' JMEI_SEQ and GYO_SYU_FL; every list built from them keeps this order.
        SBw.AppendLine(" D07.LINE_NO, D07.JMEI_SEQ, D07.GYO_SYU_FL ")

        Return SBw.ToString()

    End Function

    '============================================================================================
    '[機能]      売上データを作成するための受注データを読み込むSELECT文文字列を作成する
    '            （読込種別がレンタル時もこれでOK）
    '            また、レンタル繰越分のデータは繰返さないため取得しない
    '            （テーブル2）
    '[引数]      PI_JDataNo     :受注データNo
    '            PI_UpDateOnly  :TRUE　　 ：更新処理（データがあるレコードのみを読み込む
    '                           :FALSE：更新処理していない（データがないレコードも読み込む
    '[戻り値]    SELECT文文字列
    '============================================================================================
    Private Function MakeSqlReadJyu_Hanbai(ByVal PI_JDataNo As Integer, ByVal PI_UpDateOnly As Boolean) As String

        Dim SBw As New Text.StringBuilder
        Dim sSqlTmp As String
        Dim sKaiCd As String = Replace(gstrKaiCd, "'", "''")

        SBw.Length = 0
        sSqlTmp = SBw.ToString()

        SBw.Length = 0

        'レンタルでない明細行をもってくる
        '（レンタルの出荷取消時もこれでOK）
        '---------------------------------------------------
        SBw.AppendLine("SELECT ")
        SBw.AppendLine(" D06.KAISYA_CD, ")
        SBw.AppendLine(" D06.JDATA_NO, ")
        SBw.AppendLine(" D06.JYU_NO, ")
        SBw.AppendLine(" D06.MIT_NO, ")
        SBw.AppendLine(" D06.SETL_YMD, ")
        SBw.AppendLine(" D06.DEN_YMD, ")
        SBw.AppendLine(" D06.START_YMD, ")
        SBw.AppendLine(" D06.HAIT_YMD, ")
        SBw.AppendLine(" D06.HAIT_TIME, ")
        SBw.AppendLine(" D06.SIME_YMD_FL, ")
        SBw.AppendLine(" D06.SIME_YMD_FIRST, ")
        SBw.AppendLine(" D06.TOKSK_TNO, ")
        SBw.AppendLine(" D06.TOKSK_CD, ")
        SBw.AppendLine(" D06.TOKSK_NM1, ")
        SBw.AppendLine(" D06.TOKSK_NM2, ")
        SBw.AppendLine(" D06.GENBA_CD, ")
        SBw.AppendLine(" D06.GENBA_NM1, ")
        SBw.AppendLine(" D06.GENBA_NM2, ")
        SBw.AppendLine(" D06.GOTANTOU, ")
        SBw.AppendLine(" D06.GENKAKE_FL, ")
        SBw.AppendLine(" D06.TAX_PROC_FL, ")
        SBw.AppendLine(" D06.TAN_CD, ")
        SBw.AppendLine(" D06.BUKA_CD, ")
        SBw.AppendLine(" D06.JIGYOU_CD, ")
        SBw.AppendLine(" D06.UNSO_TAN_CD, ")
        SBw.AppendLine(" D06.KENMEI, ")
        SBw.AppendLine(" D06.POST_NO, ")
        SBw.AppendLine(" D06.ADR1, ")
        SBw.AppendLine(" D06.ADR2, ")
        SBw.AppendLine(" D06.TELNO, ")
        SBw.AppendLine(" D06.TEKI_CD, ")
        SBw.AppendLine(" D06.TEKI_NM, ")
        SBw.AppendLine(" D06.MEMO, ")
        SBw.AppendLine(" D06.CHECK_FL, ")
        SBw.AppendLine(" D06.DENHA_FL, ")
        SBw.AppendLine(" D06.TRK_YMD, ")
        SBw.AppendLine(" D06.MNT_YMD, ")
        SBw.AppendLine(" D06.CHG_YMD, ")
        SBw.AppendLine(" D06.INPMAN, ")
        SBw.AppendLine(" D06.CNTER, ")
        SBw.AppendLine(" D07.JMEI_SEQ, ")
        SBw.AppendLine(" D07.LINE_NO, ")
        SBw.AppendLine(" D07.GYO_SYU_FL, ")
        SBw.AppendLine(" D07.DENKU_CD, ")
        SBw.AppendLine(" D07.SYUKKA_FL, ")
        SBw.AppendLine(" D07.SOUKO_CD, ")
        SBw.AppendLine(" D07.HIN_CD, ")
        SBw.AppendLine(" D07.HIN_NM1, ")
        SBw.AppendLine(" D07.KIKAKU, ")
        SBw.AppendLine(" D07.HIN_SYU_CD, ")
        SBw.AppendLine(" D07.KAZEI_CD, ")
        SBw.AppendLine(" D07.ZEIRIT, ")
        SBw.AppendLine(" D07.SUR, ")
        SBw.AppendLine(" D07.TANI_NM, ")
        SBw.AppendLine(" D07.TANKA, ")
        SBw.AppendLine(" D07.KIN, ")
        SBw.AppendLine(" D07.ZEIOFF, ")
        SBw.AppendLine(" D07.ZEI, ")
        SBw.AppendLine(" D07.IKKATUZEI, ")
        SBw.AppendLine(" D07.GENTANKA, ")
        SBw.AppendLine(" D07.GENKA, ")
        SBw.AppendLine(" D07.GEN_ZEIOFF, ")
        SBw.AppendLine(" D07.GEN_ZEI, ")
        SBw.AppendLine(" D07.HAIT_KBN, ")
        SBw.AppendLine(" D07.HENK_KBN, ")
        SBw.AppendLine(" D07.HENK_YMD, ")
        SBw.AppendLine(" D07.TUKISU, ")
        SBw.AppendLine(" D07.NISSU, ")
        SBw.AppendLine(" D07.HOSYO_NISSU, ")
        SBw.AppendLine(" D07.IDLE_VALID_FL, ")
        SBw.AppendLine(" D07.BIKOU, ")
        SBw.AppendLine(" D07.SIRSK_CD, ")
        SBw.AppendLine(" D07.CHECK_MK, ")
        SBw.AppendLine(" ISNULL(M62.HIN_SYU_BNR, 0) AS M62_HIN_SYU_BNR, ")
        SBw.AppendLine(" ISNULL(M52.KAZEI_URICD, '') AS M52_KAZEI_URICD, ")
        SBw.AppendLine(" ISNULL(M52.KAZEI_SIRCD, '') AS M52_KAZEI_SIRCD, ")
        SBw.AppendLine(" ISNULL(M52.JISYA_TASYA_FL, 0) AS M52_JISYA_TASYA_FL, ")
        SBw.AppendLine(" ISNULL(M52.HOSYO_NISSU, 0) AS M52_HOSYO_NISSU, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI, 0) AS M52_HGEN_TNK_NUKI, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_RENT, 0) AS M52_HGEN_TNK_NUKI_RENT, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_HI, 0) AS M52_HGEN_TNK_NUKI_HI, ")
        SBw.AppendLine(" ISNULL(M52.HGEN_TNK_NUKI_TUKI, 0) AS M52_HGEN_TNK_NUKI_TUKI, ")
        SBw.AppendLine(" ISNULL(M52.HURI_TNK_NUKI_KIHON, 0) AS M52_HURI_TNK_NUKI_KIHON, ")
        SBw.AppendLine(" ISNULL(M52.MESSON_TNK_NUKI, 0) AS M52_MESSON_TNK_NUKI, ")
        SBw.AppendLine(" ISNULL(M52.TANI_JUR, 0) AS M52_TANI_JUR, ")
        SBw.AppendLine(" ISNULL(M52.JISYA_TASYA_FL, 0) AS M52_JISYA_TASYA_FL, ")
        SBw.AppendLine(" ISNULL(M52.ZAIKO_YOUHI, 0) AS M52_ZAIKO_YOUHI, ")
        SBw.AppendLine(" ISNULL(M52.GENKA_HOU, 0) AS M52_GENKA_HOU, ")
        SBw.AppendLine(" ISNULL(M32.KNG_HSU_FL, 2) AS M32_KNG_HSU_FL, ")
        SBw.AppendLine(" ISNULL(M32.TAX_HSU_FL, 2) AS M32_TAX_HSU_FL, ")
        SBw.AppendLine(" ISNULL(M32.SIME_TYPE, '') AS M32_SIME_TYPE")
        SBw.AppendLine("FROM ")
        SBw.AppendLine(" D06_JYU_HD AS D06 ")
        SBw.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
        SBw.AppendLine("   D07.JDATA_NO = D06.JDATA_NO AND ")
        SBw.AppendLine("   D07.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M62_HIN_SYU AS M62 ON ")
        SBw.AppendLine("   M62.HIN_SYU_CD = D07.HIN_SYU_CD AND ")
        SBw.AppendLine("   M62.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M32_TOKSK AS M32 ON ")
        SBw.AppendLine("   M32.TOKSK_CD = D06.TOKSK_CD AND ")
        SBw.AppendLine("   M32.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine(" LEFT JOIN M52_HIN AS M52 ON ")
        SBw.AppendLine("   M52.HIN_CD = D07.HIN_CD AND ")
        SBw.AppendLine("   M52.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine("WHERE ")

        ' The sales read has no scope, flag or 490 clauses. Apart from the optional shipped
        ' filter, it keeps only classes below 61, so 490 order lines in those classes reach the
        ' sales slip, where SetUriBdStruct_Common turns them into 590 lines.
        If PI_UpDateOnly = True Then
            SBw.AppendLine(" D07.SYUKKA_FL = 1 AND ")
        End If

        ' A NULL class from the LEFT JOIN fails this test, so body lines without an item-class
        ' master row never reach the sales slip.
        SBw.AppendLine(" (M62.HIN_SYU_BNR < 61) AND ")
        SBw.AppendLine(" D06.JDATA_NO = " & PI_JDataNo & " AND ")
        SBw.AppendLine(" D06.KAISYA_CD = '" & sKaiCd & "' ")
        SBw.AppendLine("ORDER BY ")
        SBw.AppendLine(" D07.LINE_NO, D07.JMEI_SEQ, D07.GYO_SYU_FL ")

        Return SBw.ToString()

    End Function

    '============================================================================================
    '[機能]      ボディ行から出荷データ元データの取得するための
    '            出荷データ作成リスト（m_SyukkaData_AddLst）のリストを作成する
    '[引数]      PI_dtJyuZan   ：0行以上のデータが格納されたデータテーブルオブジェクト
    '            PO_ErrMsg     ：システムエラー時のエラー内容  
    '[戻り値]    0             ：成功
    '            0以外         ：エラー
    '============================================================================================
    Private Function MakeList_Syukka(ByRef PI_dtJyuZan As DataTable,
                                     ByRef PO_ErrMsg As String) As Integer

        ' Builds one shipment record per main order line (GYO_SYU_FL 0), leaving out 490 tax
        ' lines; sub-rows such as base-fee lines are skipped. The list is rebuilt from scratch on
        ' each call. A DBNull in any copied column makes its CType throw, which lands in the
        ' handler and leaves C_ERROR.
        MakeList_Syukka = C_ERROR
        Try
            PO_ErrMsg = ""

            m_SyukkaData_AddLst.Clear()

            For i As Integer = 0 To PI_dtJyuZan.Rows.Count - 1
                Dim dr As DataRow = PI_dtJyuZan.Rows(i)
                Dim strDenkuCd As String = CType(dr("DENKU_CD"), String).Trim()
                Dim intHinSyuBnr As Integer = CInt(dr("M62_HIN_SYU_BNR"))
                Select Case CInt(dr("GYO_SYU_FL"))
                    Case 0
                        Select Case strDenkuCd
                            Case "490"
                                '「その他消費税（伝区"490"）」はSkipする
                                '　伝区の変更もありえるため、ここのSkip処理は必要
                                '-----------------------------------------------------
                            Case Else '売上明細行（出荷データ作成対象データ）の場合は、リストに追加する
                                Dim tmp As New CLS_D08_Syukka.gtypSyukka
                                With tmp
                                    .Initialize()
                                    .Initialize()
                                    .KAISYA_CD = CType(dr("KAISYA_CD"), String).Trim()
                                    .JDATA_NO = CType(dr("JDATA_NO"), Integer)
                                    .JYU_NO = CType(dr("JYU_NO"), String)
                                    .JMEI_SEQ = CType(dr("JMEI_SEQ"), Integer)
                                    ' The shipped quantity is the full ordered quantity; this path
                                    ' has no partial shipment.
                                    .SYUKKA_SUR = CType(dr("SUR"), Decimal)
                                    .START_YMD = CType(dr("START_YMD"), String)
                                    .HAIT_YMD = CType(dr("HAIT_YMD"), String)
                                    .TOKSK_CD = CType(dr("TOKSK_CD"), String)
                                    .GENBA_CD = CType(dr("GENBA_CD"), String)
                                    ' Every shipment record gets the fixed code B10, whatever the
                                    ' order line's code was.
                                    .DENKU_CD = "B10"
                                    .SOUKO_CD = CType(dr("SOUKO_CD"), String)
                                    .HIN_CD = CType(dr("HIN_CD"), String)
                                    .HIN_NM1 = CType(dr("HIN_NM1"), String)
                                    .KIKAKU = CType(dr("KIKAKU"), String)
                                    .HIN_SYU_CD = CType(dr("HIN_SYU_CD"), String)
                                    .SIRSK_CD = CType(dr("SIRSK_CD"), String)
                                    .HAIT_KBN = CType(dr("HAIT_KBN"), String)
                                    .HENK_KBN = CType(dr("HENK_KBN"), String)
                                    .HOSYO_NISSU = CType(dr("HOSYO_NISSU"), Decimal)
                                    .IDLE_VALID_FL = CType(dr("IDLE_VALID_FL"), FKDef.genmIdleValidKbn)
                                    .TANKA = CType(dr("TANKA"), Decimal)
                                    .GENTANKA = CType(dr("GENTANKA"), Decimal)
                                End With
                                m_SyukkaData_AddLst.Add(tmp)
                        End Select
                End Select
            Next

            MakeList_Syukka = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      ボディ行から受注データ（ボディ）更新するためのリストを作成する
    '[引数]      PI_dtJyuZan   ：0行以上のデータが格納されたデータテーブルオブジェクト
    '            PO_ErrMsg     ：システムエラー時のエラー内容  
    '[戻り値]    0             ：成功
    '            0以外         ：エラー
    '============================================================================================
    Private Function MakeList_JyuBd(ByRef PI_dtJyuZan As DataTable,
                                    ByRef PO_ErrMsg As String) As Integer

        ' Builds one shipped-flag update per main order line, using the same GYO_SYU_FL 0 test as
        ' MakeList_Syukka but without the 490 skip. The full read never returns 490 lines, so both
        ' lists cover the same lines.
        MakeList_JyuBd = C_ERROR
        Try
            PO_ErrMsg = ""

            m_JyuBd_UpdLst.Clear()

            For i As Integer = 0 To PI_dtJyuZan.Rows.Count - 1
                Dim dr As DataRow = PI_dtJyuZan.Rows(i)
                Select Case CInt(dr("GYO_SYU_FL"))
                    Case 0
                        Dim tmp As New typJyuBdUpd
                        With tmp
                            .JDATA_NO = CInt(dr("JDATA_NO"))
                            .JMEI_SEQ = CInt(dr("JMEI_SEQ"))
                            '出荷済
                            '----------------------------------------
                            .SYUKKA_FL = FKDef.genmSyukkaFl.All
                        End With

                        m_JyuBd_UpdLst.Add(tmp)

                End Select
            Next

            MakeList_JyuBd = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      ボディ行から売上データを作成するための
    '            売上データ作成構造体（m_UriData_AddLst）のリストを作成する
    '[引数]      PI_dtJyuZan   ：0行以上のデータが格納されたデータテーブルオブジェクト
    '            PI_UriDenType ：売上伝票種別(Enumで設定）
    '            PO_ErrMsg     ：システムエラー時のエラー内容  
    '[戻り値]    0             ：成功
    '            0以外         ：エラー
    '============================================================================================
    Private Function MakeList_UriHd(ByRef PI_dtJyuZan As DataTable,
                                    ByVal PI_UriDenType As enmUriDenType,
                                    ByRef PO_ErrMsg As String) As Integer


        ' Builds at most one sales slip from the given table and appends it to m_UriData_AddLst; a
        ' table whose rows are all skipped adds nothing. The header comes from the first
        ' qualifying row, and each qualifying main row becomes one body line. UpdateUriStruct
        ' recomputes totals and the tax line after each row and once more at the end.
        MakeList_UriHd = C_ERROR
        Dim UriHd As New CLS_D11_Uri.gtypUriHd
        Try
            PO_ErrMsg = ""

            UriHd.Initialize()

            For i As Integer = 0 To PI_dtJyuZan.Rows.Count - 1
                Dim dr As DataRow = PI_dtJyuZan.Rows(i)
                Dim strDenkuCd As String = CType(dr("DENKU_CD"), String).Trim()
                ' The class is read through its ISNULL alias, so a row with no class master shows
                ' as 0.
                Dim intHinSyuBnr As FKDef.genmHinSyuBnr = CType(dr("M62_HIN_SYU_BNR"), Integer)
                Select Case CInt(dr("GYO_SYU_FL"))
                    Case 0
                        Select Case intHinSyuBnr

                            ' These three rental classes never become sales lines here, so they
                            ' also stay out of the slip totals.
                            Case FKDef.genmHinSyuBnr.Rent_Higime, FKDef.genmHinSyuBnr.Rent_TukigimeHiwariNew, FKDef.genmHinSyuBnr.Rent_TukigimeOnly
                                Exit Select
                            Case Else '売上明細行（売上データ作成対象データ）の場合、売上データ用データをセットする

                                '売上構造体（N11ヘッダ）のデータ項目のうち、
                                '行の伝区・品種分類に関わらず決定する項目をセットする。
                                '------------------------------------------------------------------

                                If UriHd.TOKSK_CD = "" Then
                                    ' The header is filled only while its customer code compares
                                    ' equal to "" (VB treats Nothing as equal to "" here). That
                                    ' happens on the first qualifying row, so later rows do not
                                    ' reset the header. A negative status ends the build with
                                    ' PO_ErrMsg set.
                                    Dim intStat As Integer = SetUriHdStruct_Common(dr, UriHd, PI_UriDenType, PO_ErrMsg)
                                    If intStat < 0 Then Exit Function
                                End If


                                '売上構造体のBDデータ項目を決定して、
                                '　　売上構造体（N11）のBDにデータをセットする。
                                '------------------------------------------------------------------
                                Dim UriBd As New CLS_D11_Uri.gtypUriBd
                                ' Classes 101 and 102 become lump (Ikkatu) lines, which carry a
                                ' period and a base-fee sub-line; every other class takes the
                                ' plain sales path.
                                Select Case intHinSyuBnr
                                    Case 101, 102

                                        Dim intStat As Integer = SetUriBdStruct_Ikkatu(dr, UriHd, UriBd, PO_ErrMsg)
                                        If intStat < 0 Then Exit Function

                                    Case Else
                                        Dim intStat As Integer = SetUriBdStruct_Hanbai(dr, UriHd, UriBd, PO_ErrMsg)
                                        If intStat < 0 Then Exit Function

                                End Select

                                'ヘッダー項目追加・更新
                                '----------------------
                                Dim intStat2 As Integer = UpdateUriStruct(UriHd, PO_ErrMsg)

                                ' This pass runs before the new line is appended, so its totals
                                ' and tax line cover only the earlier lines. The removal at the
                                ' top of UpdateUriStruct drops that tax line again on the next
                                ' pass.
                                If intStat2 <> C_NORMAL Then Exit Function

                                UriHd.Bd.Add(UriBd)

                        End Select
                End Select
            Next

            ' The final pass covers every line, renumbers them all and leaves exactly one slip tax
            ' line at the end. The slip is added only if it holds at least one line.
            If UriHd.Bd.Count > 0 Then
                '品種がある場合（0明細のデータの場合、UriHd.Bd.Count=0）

                '売上構造体（N11ヘッダ）で、行単位で決定できるデータ項目をセットする
                '（消費税行、消費税の自動計算など）
                '------------------------------------------------------
                Dim intStatEnd As Integer = UpdateUriStruct(UriHd, PO_ErrMsg)

                If intStatEnd <> C_NORMAL Then Exit Function

                m_UriData_AddLst.Add(UriHd)
            End If

            MakeList_UriHd = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try


    End Function

    '============================================================================================
    '[機能]      売上データ作成構造体（m_UriData_AddLst）の中で、一行単位で決定できるデータ項目のうち、
    '            共通項目(N11ヘッダのNNN項目）に値をセットする
    '[引数]      PI_dr         ：ボディ行のデータテーブルオブジェクト
    '            PO_UriHd      ：売上データ作成構造体 
    '            PI_UriDenType ：売上伝票種別(Enumで設定）
    '            PO_ErrMsg     ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]    0             ：正常
    '            0以外         ：エラー
    '============================================================================================
    Private Function SetUriHdStruct_Common(ByRef PI_dr As DataRow,
                                           ByRef PO_UriHd As CLS_D11_Uri.gtypUriHd,
                                           ByVal PI_UriDenType As enmUriDenType,
                                           ByRef PO_ErrMsg As String) As Integer

        ' Fills the slip header from one order row. It first initializes the header, which
        ' discards any earlier values, so MakeList_UriHd calls it only once, before the first body
        ' line is built.
        SetUriHdStruct_Common = C_ERROR
        Try
            PO_ErrMsg = ""

            '初期化
            '---------------
            PO_UriHd.Initialize()

            '出荷単位で一意に定まる項目の値が必要な構造体に値をセットする
            '------------------------------------------------------------------
            PO_UriHd.M32_KNG_HSU_FL = CType(PI_dr("M32_KNG_HSU_FL"), FKDef.genmKngHsuFl)
            PO_UriHd.M32_TAX_HSU_FL = CType(PI_dr("M32_TAX_HSU_FL"), FKDef.genmTaxHsuFl)
            ' Rounding and closing settings come from the customer master columns of the row.
            PO_UriHd.M32_SIME_TYPE = CType(PI_dr("M32_SIME_TYPE"), FKDef.genmSimeType)


            '売上構造体に行レベルでの作成元から値をセットする項目をセットする
            '------------------------------------------------------
            PO_UriHd.KAISYA_CD = CType(PI_dr("KAISYA_CD"), String).Trim()
            Dim intStat As Integer
            ' For a sales slip, the slip date is the start date when gunySYUKKA_URI_YMD is 0 and
            ' the delivery date for any other value; a rental slip always uses the start date. The
            ' closing, settlement and month-end dates below are all derived from this slip date.
            Select Case PI_UriDenType
                Case enmUriDenType.Rental
                    PO_UriHd.DEN_YMD = CType((PI_dr("START_YMD")), String).Trim()
                Case enmUriDenType.Hanbai
                    If gunySYUKKA_URI_YMD = 0 Then
                        PO_UriHd.DEN_YMD = CType((PI_dr("START_YMD")), String).Trim()
                    Else
                        PO_UriHd.DEN_YMD = CType((PI_dr("HAIT_YMD")), String).Trim()
                    End If
            End Select

            PO_UriHd.START_YMD = CType(PI_dr("START_YMD"), String)

            ' SIME_YMD_FL 0 derives the closing date from the slip date and the global closing
            ' settings, then converts it with Com06_DDto99. Any other value takes the order's
            ' first closing date as stored.
            If CType((PI_dr("SIME_YMD_FL")), Integer) = 0 Then
                '締日が自動セットの場合
                '----------------------------------
                intStat = FK01.FK01_CalcSimeYmd(PO_UriHd.DEN_YMD, g_SimeYmdChkArgs.SIME_TYPE, g_SimeYmdChkArgs.SIME_YMD, g_SimeYmdChkArgs.KET_MD, PO_UriHd.SIME_YMD)
                PO_UriHd.SIME_YMD = Com06_DDto99(PO_UriHd.SIME_YMD)

            Else
                '受注伝票の初回締日を売上データの締日としてセットする
                '----------------------------------
                PO_UriHd.SIME_YMD = CType(PI_dr("SIME_YMD_FIRST"), String)
            End If
            ' The initial closing date keeps a copy of the date chosen here.
            PO_UriHd.SIME_YMD_INIT = PO_UriHd.SIME_YMD
            ' KEIJO_FL is always Sumi for slips built here, and UpdateUriStruct tests it when
            ' deciding on collection-schedule data.
            PO_UriHd.KEIJO_FL = FKDef.genmKeijoFl.Sumi

            ' Status -100 means no fiscal period covers the slip date and gets a message naming
            ' that date; any other non-normal status gets a general message. Both cases leave
            ' C_ERROR.
            intStat = FK01.FK01_CalcKessanYmd(PO_UriHd.DEN_YMD, PO_UriHd.SETL_YMD)
            Select Case intStat
                Case C_NORMAL
                Case -100   '対象の決算期が存在しない場合
                    PO_ErrMsg = "登録されている販売年度情報の最古の決算期より古い日付を売上日に設定することはできません。" &
                        ControlChars.CrLf &
                        "「" &
                        Com06.ToYMDFormat(PO_UriHd.DEN_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) &
                        "」を含む決算期の販売年度情報の登録を行って下さい。"
                    Exit Function
                Case Else
                    PO_ErrMsg = "決算年月日の算出に失敗しました。"
                    Exit Function
            End Select

            FK01.FK01_CalcMonSimYmd(PO_UriHd.DEN_YMD, PO_UriHd.MON_SIMYMD)

            PO_UriHd.HAIT_YMD = CType((PI_dr("HAIT_YMD")), String).Trim()
            PO_UriHd.HAIT_TIME = CType((PI_dr("HAIT_TIME")), String).Trim()
            ' SEQSK_CD comes from the global g_Toksk, not from the row, so it reflects whichever
            ' customer g_Toksk holds when this runs.
            PO_UriHd.SEQSK_CD = g_Toksk.SEQSK_CD
            PO_UriHd.TOKSK_CD = CType(PI_dr("TOKSK_CD"), String).Trim()
            PO_UriHd.TOKSK_NM1 = CType(PI_dr("TOKSK_NM1"), String).Trim()
            PO_UriHd.TOKSK_NM2 = CType(PI_dr("TOKSK_NM2"), String).Trim()
            PO_UriHd.GENBA_CD = CType(PI_dr("GENBA_CD"), String).Trim()
            PO_UriHd.GENBA_NM1 = CType(PI_dr("GENBA_NM1"), String).Trim()
            PO_UriHd.GENBA_NM2 = CType(PI_dr("GENBA_NM2"), String).Trim()
            PO_UriHd.POST_NO = CType(PI_dr("POST_NO"), String).Trim()
            PO_UriHd.ADR1 = CType(PI_dr("ADR1"), String).Trim()
            PO_UriHd.ADR2 = CType(PI_dr("ADR2"), String).Trim()
            PO_UriHd.TELNO = CType(PI_dr("TELNO"), String).Trim()
            PO_UriHd.GOTANTOU = CType(PI_dr("GOTANTOU"), String).Trim()
            PO_UriHd.TAX_PROC_FL = CType(PI_dr("TAX_PROC_FL"), Integer)
            PO_UriHd.GENKAKE_FL = CType(PI_dr("GENKAKE_FL"), Integer)
            ' With TAX_PROC_FL 0, a Cash slip is switched to Kake; other tax modes keep the
            ' order's setting. The resulting value later chooses between the 51x and 52x sales
            ' codes and between the 961 and 971 tax lines.
            If PO_UriHd.TAX_PROC_FL = 0 Then
                If PO_UriHd.GENKAKE_FL = FKDef.genmGenKakeFl.Cash Then
                    PO_UriHd.GENKAKE_FL = FKDef.genmGenKakeFl.Kake
                End If
            End If

            '受注関連項目のセット
            '----------------------
            PO_UriHd.JDATA_NO = CType((PI_dr("JDATA_NO")), Integer)
            PO_UriHd.JYU_NO = CType((PI_dr("JYU_NO")), String).Trim()
            PO_UriHd.TOKSK_TNO = CType((PI_dr("TOKSK_TNO")), String).Trim()
            PO_UriHd.TAN_CD = CType((PI_dr("TAN_CD")), String).Trim()
            PO_UriHd.BUKA_CD = CType((PI_dr("BUKA_CD")), String).Trim()
            PO_UriHd.JIGYOU_CD = CType((PI_dr("JIGYOU_CD")), String).Trim()
            PO_UriHd.KENMEI = CType(PI_dr("KENMEI"), String).Trim()
            PO_UriHd.TEKI_CD = CType(PI_dr("TEKI_CD"), String).Trim()
            PO_UriHd.TEKI_NM = CType(PI_dr("TEKI_NM"), String).Trim()
            ' The check, print, transfer and billing flags start cleared, and the slip is marked
            ' for insert.
            PO_UriHd.CHECK_FL = 0
            PO_UriHd.DEN_FL = 0
            PO_UriHd.TENSO_FL = FKDef.genmTensoFl.Mi
            PO_UriHd.SEIQ_FL = 0

            'その他 
            '----------------
            PO_UriHd.INPMAN = gstrInpMan
            PO_UriHd.KousinSiji = CLS_D11_Uri.enmKouSiji.Add

            SetUriHdStruct_Common = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try
    End Function

    '============================================================================================
    '[機能]      売上データ作成構造体（m_UriData_AddLst）の中で、売上データ明細行ごとに決定できるデータ項目に
    '            データをそれぞれ項目ごとに挿入する。
    '[引数]      PI_dr         ：ボディ行のデータテーブルオブジェクト
    '            PI_UriHd      ：売上データヘッダ作成構造体 
    '            PO_UriBd      ：売上データ作成構造体明細 　
    '            PO_ErrMsg     ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]    0             ：正常
    '            0以外         ：エラー
    '============================================================================================
    Private Function SetUriBdStruct_Common(ByRef PI_dr As DataRow,
                                           ByRef PI_UriHd As CLS_D11_Uri.gtypUriHd,
                                           ByRef PO_UriBd As CLS_D11_Uri.gtypUriBd,
                                           ByRef PO_ErrMsg As String) As Integer

        ' Fills the fields that every sales line shares, maps the order code to a sales code, then
        ' computes amount, cost and taxes with zero days. The lump and sales builders call it
        ' first, then overwrite days and recompute, so values set here are a base and not final.
        SetUriBdStruct_Common = C_ERROR
        Try
            PO_ErrMsg = ""

            PO_UriBd.KousinSiji = CLS_D11_Uri.enmKouSiji.Add
            ' Sequence and line number start at 0; UpdateUriStruct later renumbers all lines from
            ' 1.
            PO_UriBd.MEI_SEQ = 0
            PO_UriBd.LINE_NO = 0

            ' Order codes map to sales codes in pairs, with the cash or credit choice taken from
            ' the header. For example, 410 or 420 on a Cash slip becomes 520 and on any other slip
            ' 510; 412/422 give 522/512, and 413/423 give 523/513.
            Select Case CType(PI_dr("DENKU_CD"), String).Trim()
                Case "410", "420"
                    Select Case PI_UriHd.GENKAKE_FL
                        Case FKDef.genmGenKakeFl.Cash
                            PO_UriBd.DENKU_CD = "520"
                        Case Else
                            PO_UriBd.DENKU_CD = "510"
                    End Select
                Case "412", "422"
                    Select Case PI_UriHd.GENKAKE_FL
                        Case FKDef.genmGenKakeFl.Cash
                            PO_UriBd.DENKU_CD = "522"
                        Case Else
                            PO_UriBd.DENKU_CD = "512"
                    End Select
                Case "413", "423"
                    Select Case PI_UriHd.GENKAKE_FL
                        Case FKDef.genmGenKakeFl.Cash
                            PO_UriBd.DENKU_CD = "523"
                        Case Else
                            PO_UriBd.DENKU_CD = "513"
                    End Select
                ' 490 becomes 590 whatever GENKAKE_FL is. AutoCalc_Kin has no 590 branch, so such
                ' a line gets amount 0 from the calculation below.
                Case "490"
                    '       →590その他消費税
                    PO_UriBd.DENKU_CD = "590"
                ' Any other code stops the line with a message naming the order, sequence, line
                ' and code.
                Case Else
                    PO_ErrMsg = "システムエラーです。" &
                                ControlChars.CrLf &
                                "出荷対象の受注明細に予期しない伝区が入力されています。" &
                                ControlChars.CrLf &
                                "（受注No＝" & PI_UriHd.JYU_NO &
                                ControlChars.CrLf &
                                "  受注データNo＝" & PI_UriHd.JDATA_NO &
                                ControlChars.CrLf &
                                "　受注明細SEQ＝" & CType(PI_dr("JMEI_SEQ"), Integer) &
                                ControlChars.CrLf &
                                "　受注行No＝" & CType(PI_dr("LINE_NO"), Integer) &
                                ControlChars.CrLf &
                                "　伝区コード＝" & CType(PI_dr("DENKU_CD"), String).Trim() &
                                "）"
                    Exit Function
            End Select

            PO_UriBd.JDATA_NO = CType(PI_dr("JDATA_NO"), Integer)
            PO_UriBd.JYU_NO = CType(PI_dr("JYU_NO"), String)
            PO_UriBd.JMEI_SEQ = CType(PI_dr("JMEI_SEQ"), Integer)
            PO_UriBd.JLINE_NO = CType(PI_dr("LINE_NO"), Integer)

            PO_UriBd.SOUKO_CD = CType(PI_dr("SOUKO_CD"), String).Trim()
            PO_UriBd.HIN_CD = CType(PI_dr("HIN_CD"), String).Trim()
            PO_UriBd.HIN_NM1 = CType(PI_dr("HIN_NM1"), String).Trim()
            PO_UriBd.KIKAKU = CType(PI_dr("KIKAKU"), String).Trim()
            PO_UriBd.HIN_SYU_CD = CType(PI_dr("HIN_SYU_CD"), String).Trim()

            PO_UriBd.HIN_SYU_BNR = CType(PI_dr("M62_HIN_SYU_BNR"), FKDef.genmHinSyuBnr)

            PO_UriBd.TANI_NM = CType(PI_dr("TANI_NM"), String).Trim()
            PO_UriBd.HAIT_KBN = CType(PI_dr("HAIT_KBN"), String).Trim()

            ' Period, months and days are cleared here. Only the lump builder fills the period,
            ' and the sales builder fills days again for 512/522.
            PO_UriBd.KIKAN_FROM = ""
            PO_UriBd.KIKAN_TO = ""
            PO_UriBd.TUKISU = 0

            PO_UriBd.NISSU = 0

            PO_UriBd.BIKOU = CType(PI_dr("BIKOU"), String).Trim()
            PO_UriBd.SIRSK_CD = CType(PI_dr("SIRSK_CD"), String).Trim()
            PO_UriBd.CHECK_MK = CType(PI_dr("CHECK_MK"), Integer)
            PO_UriBd.KAZEI_CD = CType(PI_dr("KAZEI_CD"), String).Trim()
            PO_UriBd.TANKA = CType(PI_dr("TANKA"), Decimal)
            PO_UriBd.SUR = CType(PI_dr("SUR"), Decimal)
            '売上データの原単価
            PO_UriBd.GENTANKA = CType(PI_dr("GENTANKA"), Decimal)
            PO_UriBd.INPMAN = gstrInpMan


            ' The rate is looked up for the tax code at the slip date, so the header's DEN_YMD
            ' must be set before any line is built.
            PO_UriBd.ZEIRIT = FK14_GetZeirit(g_Kazei, PO_UriBd.KAZEI_CD, PI_UriHd.DEN_YMD)
            PO_UriBd.KIN = AutoCalc_Kin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.TANKA, PO_UriBd.NISSU, PI_UriHd.M32_KNG_HSU_FL)
            PO_UriBd.GENKA = AutoCalc_Genka(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.GENTANKA, PO_UriBd.NISSU)

            ' Tax is split twice: once for the amount, which also fills the line's IKKATUZEI, and
            ' once for the cost. Both use the header's tax mode and tax rounding.
            AutoCalc_LineZei(PO_UriBd.KIN, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.ZEIOFF, PO_UriBd.ZEI, PO_UriBd.IKKATUZEI)
            AutoCalc_LineZei(PO_UriBd.GENKA, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.GEN_ZEIOFF, PO_UriBd.GEN_ZEI)

            SetUriBdStruct_Common = C_NORMAL

        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      売上明細一括構造体（一括伝票での売上データ作成構造体）の中で行ごとに決定できるデータ項目に
    '            データをそれぞれ項目ごとに挿入する。
    '[引数]      PI_dr         ：ボディ行のデータテーブルオブジェクト
    '            PI_UriHd      ：売上データヘッダ作成構造体  　
    '            PO_UriBd      ：売上データ作成構造体 　
    '            PO_ErrMsg     ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]    0             ：正常
    '            0以外         ：エラー
    '============================================================================================
    Private Function SetUriBdStruct_Ikkatu(ByRef PI_dr As DataRow,
                                           ByRef PI_UriHd As CLS_D11_Uri.gtypUriHd,
                                           ByRef PO_UriBd As CLS_D11_Uri.gtypUriBd,
                                           ByRef PO_ErrMsg As String) As Integer

        ' Builds a lump line. Common fields come first, then the period, month and day counts,
        ' then a recomputation with those days, and finally the base-fee sub-row found in the full
        ' read.
        SetUriBdStruct_Ikkatu = C_ERROR

        Try
            PO_ErrMsg = ""

            PO_UriBd.Initialize()

            '行単位で共通の項目をセットする
            '---------------------------------------------------------------------
            If SetUriBdStruct_Common(PI_dr, PI_UriHd, PO_UriBd, PO_ErrMsg) < C_NORMAL Then Exit Function

            ' The period runs from the header start date to the row's HENK_YMD.
            PO_UriBd.KIKAN_FROM = PI_UriHd.START_YMD
            PO_UriBd.KIKAN_TO = CType(PI_dr("HENK_YMD"), String).Trim()
            PO_UriBd.TUKISU = CType(PI_dr("TUKISU"), Decimal)
            PO_UriBd.NISSU = CType(PI_dr("NISSU"), Decimal)

            ' Recomputed because the common step used zero days. Example: class Rent_HigimeIkkatu,
            ' code 510, quantity 2, 10 days and unit price 300 give 2 × 10 × 300 = 6,000, rounded
            ' by the customer's amount rounding.
            PO_UriBd.ZEIRIT = FK14_GetZeirit(g_Kazei, PO_UriBd.KAZEI_CD, PI_UriHd.DEN_YMD)
            PO_UriBd.KIN = AutoCalc_Kin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.TANKA, PO_UriBd.NISSU, PI_UriHd.M32_KNG_HSU_FL)
            PO_UriBd.GENKA = AutoCalc_Genka(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.GENTANKA, PO_UriBd.NISSU)
            AutoCalc_LineZei(PO_UriBd.KIN, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.ZEIOFF, PO_UriBd.ZEI, PO_UriBd.IKKATUZEI)
            AutoCalc_LineZei(PO_UriBd.GENKA, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.GEN_ZEIOFF, PO_UriBd.GEN_ZEI)


            '基本料行に関する項目のセット
            '----------------------------------
            PO_UriBd.KihonLine.Initialize()

            ' The base-fee row must appear in the full read with the same data number and
            ' sequence. If it is absent, or was filtered out (for example by the shipped-only
            ' filter), the lookup returns 15 and this builder returns C_ERROR with the not-found
            ' message.
            If Select_D07_JYU_BD_SubLine(PO_UriBd.JDATA_NO, PO_UriBd.JMEI_SEQ, FKDef.genmGyoSyuFl.KihonLine, PO_UriBd.KihonLine, PO_ErrMsg) <> C_NORMAL Then Exit Function

            With PO_UriBd.KihonLine
                .KousinSiji = CLS_D11_Uri.enmKouSiji.Add
                ' The base fee has its own tax code, so its rate is looked up separately and may
                ' land in a different rate total.
                .ZEIRIT = FK14_GetZeirit(g_Kazei, .KAZEI_CD, PI_UriHd.DEN_YMD)

                ' Base fee and base cost are quantity times the base unit price, with no days.
                ' Example: quantity 2 at base price 500 gives 1,000. For codes other than 510/520
                ' both are 0.
                .KIN = AutoCalc_KihonKin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, .TANKA, PI_UriHd.M32_KNG_HSU_FL)
                .GENKA = AutoCalc_KihonKin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, .GENTANKA, PI_UriHd.M32_KNG_HSU_FL)
                AutoCalc_LineZei(.KIN, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, .ZEIRIT, .ZEIOFF, .ZEI, .IKKATUZEI)
                AutoCalc_LineZei(.GENKA, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, .ZEIRIT, .GEN_ZEIOFF, .GEN_ZEI)

            End With

            SetUriBdStruct_Ikkatu = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try
    End Function

    '============================================================================================
    '[機能]      売上明細構造体（一括扱いでない売上データ作成構造体）の中で行ごとに決定できるデータ項目に
    '            データをそれぞれ項目ごとに挿入する。
    '[引数]      PI_dr         ：ボディ行のデータテーブルオブジェクト
    '            PI_UriHd      ：売上データヘッダ作成構造体  　
    '            PO_UriBd      ：売上データ作成構造体 　
    '            PO_ErrMsg     ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]    0             ：正常
    '            0以外         ：エラー
    '============================================================================================
    Private Function SetUriBdStruct_Hanbai(ByRef PI_dr As DataRow,
                                           ByRef PI_UriHd As CLS_D11_Uri.gtypUriHd,
                                           ByRef PO_UriBd As CLS_D11_Uri.gtypUriBd,
                                           ByRef PO_ErrMsg As String) As Integer

        ' Builds a plain sales line. Common fields come first, then days for 512/522 only, then
        ' amount and cost, both through AutoCalc_Kin with the customer's amount rounding.
        SetUriBdStruct_Hanbai = C_ERROR

        Try
            PO_ErrMsg = ""

            PO_UriBd.Initialize()

            '行単位で共通の項目をセットする
            '---------------------------------------------------------------------
            If SetUriBdStruct_Common(PI_dr, PI_UriHd, PO_UriBd, PO_ErrMsg) < C_NORMAL Then Exit Function

            ' Only 512 and 522 take days; for every other code, days stay 0 from the common step.
            Select Case PO_UriBd.DENKU_CD
                Case "512", "522"
                    '購入品売上の場合（日数がある→日割り計算）
                    PO_UriBd.NISSU = CType(PI_dr("NISSU"), Decimal)

            End Select

            ' Example: code 512, quantity 3 and unit price 1,000 give 3,000 with 0 days and 15,000
            ' with 5 days.
            PO_UriBd.ZEIRIT = FK14_GetZeirit(g_Kazei, PO_UriBd.KAZEI_CD, PI_UriHd.DEN_YMD)
            PO_UriBd.KIN = AutoCalc_Kin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.TANKA, PO_UriBd.NISSU, PI_UriHd.M32_KNG_HSU_FL)
            ' Cost goes through AutoCalc_Kin here, so codes 512/522/513/523 get a computed cost;
            ' AutoCalc_Genka handles only 510/520.
            PO_UriBd.GENKA = AutoCalc_Kin(PO_UriBd.DENKU_CD, PO_UriBd.HIN_SYU_BNR, PO_UriBd.SUR, PO_UriBd.GENTANKA, PO_UriBd.NISSU, PI_UriHd.M32_KNG_HSU_FL)


            AutoCalc_LineZei(PO_UriBd.KIN, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.ZEIOFF, PO_UriBd.ZEI, PO_UriBd.IKKATUZEI)
            AutoCalc_LineZei(PO_UriBd.GENKA, PI_UriHd.TAX_PROC_FL, PI_UriHd.M32_TAX_HSU_FL, PO_UriBd.ZEIRIT, PO_UriBd.GEN_ZEIOFF, PO_UriBd.GEN_ZEI)

            SetUriBdStruct_Hanbai = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try


    End Function

    '============================================================================================
    '[機能]      テーブル更新処理を行う
    '[引数]      PI_CanCommit     ：Commit可否
    '            PO_ErrMsg        ：エラー内容 
    '            PO_SaiWrnMsg     :再出荷する場合の警告メッセージ（請求済み警告）
    '[戻り値]    0                ：正常
    '            0以外            ：エラー
    '============================================================================================
    Private Function WriteDataToDb(ByVal PI_CanCommit As Boolean,
                                   ByRef PO_ErrMsg As String,
                                   ByRef PO_SaiWrnMsg As String) As Integer

        ' Writes the module lists in a fixed order: header lock and counter, shipments, sales
        ' slips, customer lock and closing flag, then body shipped flags. Shipments come before
        ' sales slips because InsertUriDataFromList links each sales line to a shipment number
        ' that InsertSyukkaDataFromList assigns. C_ERR_BUNFU and C_ERR_UPDAFTRDEL pass up
        ' unchanged; other failures leave C_ERROR.
        WriteDataToDb = C_ERROR

        Dim lngStat As Integer
        Dim BeginTran As Boolean = False
        Dim sMntYmd As String

        Try
            PO_ErrMsg = ""
            PO_SaiWrnMsg = ""

            ' A transaction is opened and committed here only when PI_CanCommit is True. Otherwise
            ' any transaction belongs to the caller, and rolling back after a failure is the
            ' caller's job.
            If PI_CanCommit = True Then
                'トランザクションを開始（親処理にて行っていないことが明確な場合）
                '---------------------------------------------------------------
                If gcnnMain.BeginTrans() <> 0 Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Function
                End If

                BeginTran = True
            End If

            ' One server time stamp is used for every record written in this call.
            sMntYmd = gcnnMain.GetSvrTime(False)

            'ヘッダテーブルのカウンタを更新する（同日の出荷処理前の他処理対処）
            '----------------------------------------------------
            lngStat = UpdateJyuHdCnterFromList(PO_ErrMsg)
            ' The header is locked first, so a lock failure stops the write before any shipment is
            ' inserted.
            Select Case lngStat
                Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                    WriteDataToDb = lngStat
                    Exit Function
                Case C_NORMAL
                Case Else
                    Exit Function
            End Select

            '出荷データ追加
            '----------------------------------------------------
            lngStat = InsertSyukkaDataFromList(sMntYmd, PO_ErrMsg)
            If lngStat <> 0 Then Exit Function

            '売上データ追加
            '----------------------------------------------------
            lngStat = InsertUriDataFromList(sMntYmd, PO_ErrMsg, PO_SaiWrnMsg)
            ' The sales insert can also return C_ERR_BUNFU or C_ERR_UPDAFTRDEL, which pass up
            ' unchanged.
            Select Case lngStat
                Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                    WriteDataToDb = lngStat
                    Exit Function
                Case C_NORMAL
                Case Else
                    Exit Function
            End Select

            '得意先マスタの締切状況を更新する「締切繰越フラグ」更新
            '----------------------------------------------------
            lngStat = g_clsTok.FncLockMyRec(g_Toksk.CD, PO_ErrMsg, g_Toksk.CNTER)
            ' The customer record is locked with the counter held in g_Toksk. Its
            ' closing-carryover flag is then updated for SEQSK_CD and the start date given to
            ' SyukkaProc.
            Select Case lngStat
                Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                    WriteDataToDb = lngStat
                    Exit Function
                Case C_NORMAL
                Case Else
                    Exit Function
            End Select

            lngStat = g_clsTok.Update_M32_TOKSK_SimeKeizokuFl(gstrKaiCd, g_Toksk.SEQSK_CD, m_sStartYmd, sMntYmd, PO_ErrMsg)
            If lngStat <> C_NORMAL Then Exit Function

            '出荷フラグを更新（受注データ：ボディ）
            '----------------------------------------------------
            lngStat = UpdateJyuBdSyukkaFlFromList(sMntYmd, PO_ErrMsg)
            If lngStat <> 0 Then Exit Function

            ' BeginTran is cleared only after Commit, so the Finally block rolls back on every
            ' earlier exit, exceptions included.
            If PI_CanCommit = True Then
                gcnnMain.Commit()
                BeginTran = False
            End If

            WriteDataToDb = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If PI_CanCommit = True Then
                If BeginTran = True Then
                    gcnnMain.RollBack()
                    BeginTran = False
                End If
            End If
        End Try

    End Function

    '================================================================================================
    '[機能]     原価を四捨五入したものを返す
    '           原価は自動計算項目。
    '[引数]     ByVal3.PI_Gentanka  　　　：原単価
    '           ByVal4.PI_Sur          :数量
    '[戻り値]    自動計算結果
    '================================================================================================
    Private Function AutoCalc_Genka(ByVal PI_DenkuCd As String,
                                    ByVal PI_HinSyuBnr As FKDef.genmHinSyuBnr,
                                    ByVal PI_Sur As Decimal,
                                    ByVal PI_Gentanka As Decimal,
                                    ByVal PI_Nissu As Decimal) As Decimal
        ' Computes cost for lump rental lines only. Classes 111 and above return 0 with a message
        ' box; codes other than 510/520 return 0 without one. The message box is shown from
        ' Finally, so it still appears after the early Exit Try.
        Dim strErr As String = ""
        Dim blnOverFlow As Boolean = False

        AutoCalc_Genka = 0

        Try
            'レンタルでないか、一括扱いでないレンタルの場合は計算しない
            '-----------------------------------------------------------
            If PI_HinSyuBnr >= 111 Then
                AutoCalc_Genka = 0
                strErr = "一括ではないレンタルの商品種別分類が指定されています"
                Exit Try
            End If

            Select Case PI_DenkuCd
                Case "510", "520"
                    'レンタル売上（伝区510 & 伝区520）の場合
                    '-----------------------------------------
                    Select Case PI_HinSyuBnr
                        ' Rent_HigimeIkkatu lines also multiply by days. Example: quantity 2, 10
                        ' days and unit cost 150 give 3,000. Other classes use quantity times unit
                        ' cost. Rounding here is always UpDown, never the customer setting.
                        Case FKDef.genmHinSyuBnr.Rent_HigimeIkkatu
                            AutoCalc_Genka = COM07_RoundDecimal(PI_Sur * PI_Nissu * PI_Gentanka, 0, Com07.Com07_RoundKbn.UpDown, True)
                        Case Else
                            AutoCalc_Genka = COM07_RoundDecimal(PI_Sur * PI_Gentanka, 0, Com07.Com07_RoundKbn.UpDown, True)
                    End Select
            End Select

            ' A result outside ±99,999,999,999 counts as overflow, as does an OverflowException;
            ' both return 0 and show a message. Example: quantity 1,000,000 at unit cost 200,000
            ' gives 200,000,000,000, so 0 is returned.
            If AutoCalc_Genka < -99999999999D OrElse 99999999999D < AutoCalc_Genka Then

                blnOverFlow = True
            End If

        Catch ex As System.OverflowException
            blnOverFlow = True
        Catch ex As Exception

            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)

            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If blnOverFlow = True Then
                AutoCalc_Genka = 0
                strErr = "原価の自動計算でオーバーフローしました。"
            End If

            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try

    End Function

    '================================================================================================
    '[機能]     金額を端数処理区分に応じて端数処理したものを返す
    '           金額は自動計算項目　
    '           日数を諸条件で加味する
    '[引数]     ByVal3.PI_Sur          :数量
    '           ByVal4.PI_Tanka        ：単価      
    '           ByVal5、PI_Nissu       :日数
    '　　       ByVal6.PI_KngHsuFl　　　：金額端数処理区分
    '[戻り値]   自動計算結果
    '================================================================================================
    Private Function AutoCalc_Kin(ByVal PI_DenkuCd As String,
                                  ByVal PI_HinSyuBnr As FKDef.genmHinSyuBnr,
                                  ByVal PI_Sur As Decimal,
                                  ByVal PI_Tanka As Decimal,
                                  ByVal PI_Nissu As Decimal,
                                  ByVal PI_KngHsuFl As FKDef.genmKngHsuFl) As Decimal


        ' Computes a line amount by sales code, using the customer's amount rounding. The class
        ' guard and overflow limit match AutoCalc_Genka. Codes without a branch, such as 590,
        ' return 0 without a message.
        Dim strErr As String = ""
        Dim blnOverFlow As Boolean = False
        AutoCalc_Kin = 0

        Try

            'レンタルでないか、一括扱いでないレンタルの場合は計算しない
            '-----------------------------------------------------------
            If PI_HinSyuBnr >= 111 Then
                AutoCalc_Kin = 0
                strErr = "一括ではないレンタルの商品種別分類が指定されています"
                Exit Try
            End If

            Select Case PI_DenkuCd
                Case "510", "520"
                    'レンタル売上（伝区510 & 伝区520）の場合
                    '-----------------------------------------
                    Select Case PI_HinSyuBnr
                        ' Example on a 510 line: class Rent_HigimeIkkatu, quantity 3, 7 days and
                        ' unit price 400 give 8,400; any other class gives quantity times price,
                        ' 1,200.
                        Case FKDef.genmHinSyuBnr.Rent_HigimeIkkatu
                            AutoCalc_Kin = COM07_RoundDecimal(PI_Sur * PI_Nissu * PI_Tanka, 0, PI_KngHsuFl, True)

                        Case Else
                            AutoCalc_Kin = COM07_RoundDecimal(PI_Sur * PI_Tanka, 0, PI_KngHsuFl, True)

                    End Select

                ' For 512/522, 0 days behaves as 1 day, because days are simply left out of the
                ' product.
                Case "512", "522"
                    '購入品売上（伝区512、522）の場合、日数が0の場合1として扱う
                    If PI_Nissu = 0 Then
                        AutoCalc_Kin = COM07_RoundDecimal(PI_Sur * PI_Tanka, 0, PI_KngHsuFl, True)
                    Else
                        AutoCalc_Kin = COM07_RoundDecimal(PI_Sur * PI_Nissu * PI_Tanka, 0, PI_KngHsuFl, True)
                    End If


                ' 513 and 523 ignore days altogether.
                Case "513", "523"
                    '伝区513、523の場合
                    AutoCalc_Kin = COM07_RoundDecimal(PI_Sur * PI_Tanka, 0, PI_KngHsuFl, True)

            End Select

            If AutoCalc_Kin < -99999999999D OrElse 99999999999D < AutoCalc_Kin Then

                blnOverFlow = True
            End If

        Catch ex As System.OverflowException
            blnOverFlow = True
        Catch ex As Exception

            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)

            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If blnOverFlow = True Then
                AutoCalc_Kin = 0
                strErr = "金額の自動計算でオーバーフローしました。"
            End If

            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try

    End Function
    '================================================================================================
    '[機能]     基本料の金額を端数処理区分に応じて端数処理したものを返す
    '           　日数を掛けない。
    '[引数]     ByVal3.PI_Sur               :数量
    '           ByVal4.PI_KihonTanka        ：単価      
    '　　       ByVal6.PI_KngHsuFl　　　    ：金額端数処理区分
    '[戻り値]   自動計算結果
    '================================================================================================
    Private Function AutoCalc_KihonKin(ByVal PI_DenkuCd As String,
                                      ByVal PI_HinSyuBnr As FKDef.genmHinSyuBnr,
                                      ByVal PI_Sur As Decimal,
                                      ByVal PI_KihonTanka As Decimal,
                                      ByVal PI_KngHsuFl As FKDef.genmKngHsuFl) As Decimal

        ' Base-fee amount: quantity times base unit price, only for codes 510/520 and classes 101
        ' and above, otherwise 0. There is no day factor and no 111 guard; overflow handling
        ' matches the other calculations.
        Dim strErr As String = ""
        Dim blnOverFlow As Boolean = False
        AutoCalc_KihonKin = 0

        Try

            Select Case PI_DenkuCd
                Case "510", "520"
                    'レンタル売上（伝区510 & 伝区520）の場合
                    '-----------------------------------------
                    If PI_HinSyuBnr >= 101 Then
                        'レンタルの場合
                        AutoCalc_KihonKin = COM07_RoundDecimal(PI_Sur * PI_KihonTanka, 0, PI_KngHsuFl, True)
                    End If
            End Select
            If AutoCalc_KihonKin < -99999999999D OrElse 99999999999D < AutoCalc_KihonKin Then

                blnOverFlow = True
            End If
        Catch ex As System.OverflowException
            blnOverFlow = True
        Catch ex As Exception

            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)

            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If blnOverFlow = True Then
                AutoCalc_KihonKin = 0
                strErr = "基本料の自動計算でオーバーフローしました。"
            End If
            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try
    End Function

    '================================================================================================
    '[機能]     行消費税を自動計算する
    '[引数]     ByVal3.PI_Kin          ：Kin    
    '           ByVal4.PI_Kin          ：TaxProcFl  
    '           ByVal5.PI_Kin          ：TaxHsuFl　　　
    '           ByVal6.PI_Kin          ：Zeirit
    '           ByVal7.PO_Zeioff       ：自動計算後の税抜額
    '           ByVal8.PO_Zei          ：自動計算後の行消費税
    '          ByValPO_LineIkkatuZei   ：行一括ヘッダ消費税
    '[戻り値]   なし
    '================================================================================================
    Private Sub AutoCalc_LineZei(ByVal PI_Kin As Decimal,
                                 ByVal PI_TaxProcFl As FKDef.genmTaxProcFl,
                                 ByVal PI_TaxHsuFl As FKDef.genmTaxHsuFl,
                                 ByVal PI_Zeirit As Integer,
                                 ByRef PO_Zeioff As Decimal,
                                 ByRef PO_Zei As Decimal,
                                 Optional ByRef PO_LineIkkatuZei As Decimal = 0)

        ' Splits an amount into pre-tax and tax. Tax modes 0, 1, 3 and 4 call COM07_CalcZeiOff
        ' with Com07_Zeikbn.Soto and the customer's tax rounding; other modes treat the whole
        ' amount as pre-tax with no tax. Both outputs start at 0, so a failure or overflow leaves
        ' 0 in each and shows a message.
        Dim strErr As String = ""
        Dim blnOverFlow As Boolean = False
        PO_Zeioff = 0
        PO_Zei = 0


        Try

            Select Case PI_TaxProcFl
                Case 0, 1, 3, 4
                    COM07_CalcZeiOff(PI_Kin, PI_Zeirit, Com07.Com07_Zeikbn.Soto, PI_TaxHsuFl, PO_Zeioff, PO_Zei)
                Case Else
                    PO_Zeioff = PI_Kin
                    PO_Zei = 0
            End Select
            ' The optional output receives the line tax only in GyoSoto mode and 0 otherwise;
            ' callers that omit it discard the value.
            If PI_TaxProcFl = FKDef.genmTaxProcFl.GyoSoto Then
                PO_LineIkkatuZei = PO_Zei
            Else
                PO_LineIkkatuZei = 0
            End If


            If PO_Zei < -99999999999D OrElse 99999999999D < PO_Zei OrElse PO_Zeioff < -99999999999D OrElse 99999999999D < PO_Zeioff Then

                blnOverFlow = True
            End If

        Catch ex As System.OverflowException
            blnOverFlow = True
        Catch ex As Exception

            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)

            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If blnOverFlow = True Then
                PO_Zei = 0
                PO_Zeioff = 0
                strErr = "行別消費税の自動計算でオーバーフローしました。"
            End If

            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try

    End Sub

    'D07_JYU_BDの一行を選択
    '================================================================================================
    '[機能]  渡されたJDATA_NOとJMEI_SEQの基本料行のD07_JYU_BDのレコードを選択してデータを構造体にセットする
    '       構造体を返し（戻り値=0の時のみ有効）、
    '[引数]     ByVal3.PI_JDataNo    　　　：受注データNo
    '           ByVal4.PI_JMeiSeq　　      :受注明細SEQ
    '           ByVal5.PI_GyoSyuFl         ：行種別フラグ
    '           ByVal6.PO_SubLine　　　    ：基本料行のレコード内容
    '           ByVal7.PO_ErrMsg        　 ：システムエラー時のエラー内容・行なしの時の行なしエラー内容
    '[戻り値]   0                          ：正常～データあり（基本料行が取得できた）
    '           15                         ：基本料行がない
    '           C_ERROR                    ：システムエラー
    '================================================================================================
    Private Function Select_D07_JYU_BD_SubLine(ByVal PI_JDataNo As Integer,
                                               ByVal PI_JMeiSeq As Integer,
                                               ByVal PI_GyoSyuFl As FKDef.genmGyoSyuFl,
                                               ByRef PO_SubLine As CLS_D11_Uri.gtypUriBd2,
                                               ByRef PO_ErrMsg As String) As Integer

        ' No database read happens here: the sub-row is looked up with DataTable.Select in
        ' m_ds.Tables(0). It therefore works only while ReadJyuData still holds the full read. It
        ' returns 15 when no row matches, with a message only for the base-fee kind.
        Select_D07_JYU_BD_SubLine = C_ERROR

        Dim sbw As New Text.StringBuilder
        Dim dsTmp As DataSet = Nothing

        Try
            'データ構造体を初期化
            '------------------------------------------------------------------------
            PO_SubLine.Initialize()
            PO_ErrMsg = ""

            'データを読み込む
            '------------------------------------------------------------------------
            '      明細行をキーとした基本料行を検索する
            Dim drTmp As DataRow()

            ' The filter matches data number, sequence and row kind; if more than one row matches,
            ' the first is used.
            drTmp = m_ds.Tables(0).Select("JDATA_NO = " & PI_JDataNo & " AND JMEI_SEQ = " & PI_JMeiSeq & " AND GYO_SYU_FL = " & PI_GyoSyuFl)

            If drTmp.Length = 0 Then
                If PI_GyoSyuFl = FKDef.genmGyoSyuFl.KihonLine Then
                    PO_ErrMsg = "受注データボディ（基本料）が存在しません。（受注データNo＝" & PI_JDataNo & "、受注明細SEQ＝" & PI_JMeiSeq & "）"
                End If
                Return 15
            End If

            Dim dr As DataRow = drTmp(0)

            With PO_SubLine
                ' ExistLine records that a sub-row was found. Its stored amounts are copied here,
                ' but the lump builder recomputes amount, cost and taxes afterwards.
                .ExistLine = True
                .KAZEI_CD = CType(dr("KAZEI_CD"), String).Trim()
                .ZEIRIT = CType(dr("ZEIRIT"), Integer)
                .TANKA = CType(dr("TANKA"), Decimal)
                .KIN = CType(dr("KIN"), Decimal)
                .ZEIOFF = CType(dr("ZEIOFF"), Decimal)
                .ZEI = CType(dr("ZEI"), Decimal)
                .IKKATUZEI = CType(dr("IKKATUZEI"), Decimal)
                .GENTANKA = CType(dr("GENTANKA"), Decimal)
                .GENKA = CType(dr("GENKA"), Decimal)
                .GEN_ZEIOFF = CType(dr("GEN_ZEIOFF"), Decimal)
                .GEN_ZEI = CType(dr("GEN_ZEI"), Decimal)
                .CNTER = CType(dr("CNTER"), Integer)

            End With

            Return C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            Try
                If dsTmp IsNot Nothing Then
                    dsTmp.Dispose()
                    dsTmp = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try
    End Function

    '================================================================================================
    '[機能]      指定されたaryTotalByZeiritに入力額で加算する
    '[引数]      PO_TotalByZeirit（ByRef）  ：税率別集計配列
    '            PI_Zeirit（ByVal）         ：対象税率
    '            PI_Kin（ByVal）            ：行金額
    '            PI_Zeioff（ByVal）         ：行税抜額
    '            PI_LineZei（ByVal）        ：行消費税
    '[戻り値]    なし
    '================================================================================================
    Private Sub AddToTotalByZeirit(ByRef PO_TotalByZeirit() As typTotalByZeirit,
                                   ByVal PI_Zeirit As Integer,
                                   ByVal PI_Kin As Decimal,
                                   ByVal PI_Zeioff As Decimal,
                                   ByVal PI_LineZei As Decimal)

        ' Adds one line's amounts to the per-rate totals, growing the array by one when the rate
        ' is new. Example: starting from the single zero-rate entry, a 10% line appends an entry
        ' for rate 10, and a later 10% line adds to that entry; lines with rate 0 accumulate in
        ' the first entry.
        Dim strErr As String = ""

        Dim aryIdx As Integer = -1

        Try

            For ii As Integer = 0 To PO_TotalByZeirit.Length - 1
                If PO_TotalByZeirit(ii).ZEIRIT = PI_Zeirit Then
                    aryIdx = ii
                    Exit For
                End If
            Next

            ' A new rate gets a slot at the end through ReDim Preserve, which keeps the earlier
            ' totals; the slot is initialized before its rate is set.
            If aryIdx = -1 Then
                aryIdx = PO_TotalByZeirit.Length
                ReDim Preserve PO_TotalByZeirit(aryIdx)
                With PO_TotalByZeirit(aryIdx)
                    .Initialize()
                    .ZEIRIT = PI_Zeirit
                End With
            End If

            With PO_TotalByZeirit(aryIdx)
                .KIN += PI_Kin
                .ZEIOFF += PI_Zeioff
                .ZEI += PI_LineZei
            End With

        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

        End Try

    End Sub

    '============================================================================================
    '[機能]      売上構造体（N11ヘッダ）で、ボディ行でしか決定しようがない項目をセットする
    '[引数]      PO_UriData   ：売上データ（ヘッダ）
    '            PO_ErrMsg    ：エラー内容
    '[戻り値]    0            : 正常
    '             0以外       : エラー
    '============================================================================================
    Private Function UpdateUriStruct(ByRef PO_UriData As CLS_D11_Uri.gtypUriHd,
                                     ByRef PO_ErrMsg As String) As Integer

        ' Recomputes everything on a slip that depends on its whole set of lines: line numbers,
        ' totals by rate, the slip tax line and the collection-schedule fields. It can run
        ' repeatedly on the same slip because it first removes the tax line an earlier run
        ' appended.
        UpdateUriStruct = C_ERROR
        Dim intStat As Integer
        Dim LineNo As Integer = 0
        Dim IkkatuMouseFl As Boolean = False

        Dim BdTotal As New typBdTotal
        ' The per-rate array starts with one zero-rate entry, which AddToTotalByZeirit reuses for
        ' rate-0 lines.
        Dim aryTotalByZeirit(0) As typTotalByZeirit
        Dim NowTaxLine As New typTaxLine

        Try
            PO_ErrMsg = ""

            BdTotal.Initialize()

            '前回この処理で追加した伝票消費税行は作り直す
            PO_UriData.Bd.RemoveAll(Function(b) b.JDATA_NO = 0 AndAlso (b.DENKU_CD = "961" OrElse b.DENKU_CD = "971"))

            aryTotalByZeirit(0).Initialize()

            NowTaxLine.Initialize()

            '１．まずボディで算出できる項目の集計を行う。
            For i As Integer = 0 To PO_UriData.Bd.Count - 1
                Dim UriBd As New CLS_D11_Uri.gtypUriBd
                UriBd = PO_UriData.Bd(i)

                ' Lines are renumbered 1, 2, 3 in list order, for both sequence and line number,
                ' on every run.
                LineNo += 1
                UriBd.MEI_SEQ = LineNo
                UriBd.LINE_NO = LineNo

                BdTotal.LineCnt += 1
                BdTotal.KIN += UriBd.KIN + UriBd.KihonLine.KIN
                BdTotal.ZEIOFF += UriBd.ZEIOFF + UriBd.KihonLine.ZEIOFF
                BdTotal.ZEI += UriBd.ZEI + UriBd.KihonLine.ZEI

                '税率別集計（明細行）
                '-------------------------------------
                AddToTotalByZeirit(aryTotalByZeirit, UriBd.ZEIRIT, UriBd.KIN, UriBd.ZEIOFF, UriBd.ZEI)

                '税率別集計（基本料行）
                '-------------------------------------
                With UriBd.KihonLine
                    ' Base-fee sub-lines are totalled under their own rate, alongside their main
                    ' line.
                    AddToTotalByZeirit(aryTotalByZeirit, .ZEIRIT, .KIN, .ZEIOFF, .ZEI)
                End With

                PO_UriData.Bd(i) = UriBd
            Next

            '２．伝票単位で見たときの消費税を税率別集計額上にセットする。
            Select Case PO_UriData.TAX_PROC_FL
                ' Only DenSoto and DenMeisaiSoto compute a slip tax. IkkatuZei receives the
                ' rounded slip tax. The fifth argument is a literal, so the summed line tax is
                ' discarded. LineZei receives the difference between the slip tax and the summed
                ' line taxes.
                Case FKDef.genmTaxProcFl.DenSoto, FKDef.genmTaxProcFl.DenMeisaiSoto

                    CalcDenpyoZei(aryTotalByZeirit, PO_UriData.TAX_PROC_FL, PO_UriData.M32_TAX_HSU_FL, NowTaxLine.IkkatuZei, 0, NowTaxLine.LineZei)

                    If NowTaxLine.LineZei <> 0 Then IkkatuMouseFl = True

            End Select

            ' A non-zero difference is added to the tax of the first line with a non-zero rate.
            ' Example: if the per-rate totals give a slip tax of 201 while the line taxes sum to
            ' 200, 1 is added to that line's tax, and the line taxes then sum to the slip tax.
            If IkkatuMouseFl = True Then

                For i As Integer = 0 To PO_UriData.Bd.Count - 1
                    Dim UriBd As New CLS_D11_Uri.gtypUriBd
                    UriBd = PO_UriData.Bd(i)
                    If IkkatuMouseFl Then
                        If UriBd.ZEIRIT <> 0 Then
                            UriBd.ZEI += NowTaxLine.LineZei
                            IkkatuMouseFl = False
                        End If
                    End If
                    PO_UriData.Bd(i) = UriBd

                    If IkkatuMouseFl = False Then
                        Exit For
                    End If

                Next

            End If

            ' In those two modes a tax line is appended, with sequence after the last line, line
            ' number gunyTAX_LAST_LINE_NO, code 971 for Cash and 961 otherwise, rate 0, and the
            ' slip tax in IKKATUZEI. Its order data number is never assigned, which is how the
            ' removal at the top recognises it on the next run.
            If PO_UriData.TAX_PROC_FL = FKDef.genmTaxProcFl.DenSoto _
            OrElse PO_UriData.TAX_PROC_FL = FKDef.genmTaxProcFl.DenMeisaiSoto Then
                Dim UriBd As New CLS_D11_Uri.gtypUriBd
                UriBd.Initialize()
                UriBd.Initialize()
                UriBd.MEI_SEQ = PO_UriData.Bd.Count + 1
                UriBd.LINE_NO = gunyTAX_LAST_LINE_NO
                Select Case PO_UriData.GENKAKE_FL
                    Case FKDef.genmGenKakeFl.Cash
                        UriBd.DENKU_CD = "971"
                    Case Else
                        UriBd.DENKU_CD = "961"
                End Select
                UriBd.HIN_CD = gunyZEI_CD
                UriBd.HIN_NM1 = C_DENPYOUZEI_HINMEI
                UriBd.HIN_SYU_CD = g_sHinSyuCd_Zei
                UriBd.KAZEI_CD = ""
                UriBd.ZEIRIT = 0
                UriBd.IKKATUZEI = NowTaxLine.IkkatuZei
                UriBd.INPMAN = gstrInpMan
                UriBd.KousinSiji = CLS_D11_Uri.enmKouSiji.Add

                PO_UriData.Bd.Add(UriBd)
            End If

            ' Kake slips of a Tudo customer with KEIJO_FL Sumi get collection-schedule data
            ' rebuilt from the slip total; every other slip is set to DeleteOnly with a total of
            ' 0.
            If PO_UriData.GENKAKE_FL = FKDef.genmGenKakeFl.Kake AndAlso
               PO_UriData.M32_SIME_TYPE = FKDef.genmSimeType.Tudo AndAlso
               PO_UriData.KEIJO_FL = FKDef.genmKeijoFl.Sumi Then

                Dim jytmpGoukeiKin As Decimal = 0

                ' The total is pre-tax plus tax of every line and every base-fee sub-line. Because
                ' the rounding difference was folded into one line's tax above, this total carries
                ' the full slip tax; the tax line's IKKATUZEI is not added.
                For i As Integer = 0 To PO_UriData.Bd.Count - 1
                    jytmpGoukeiKin += (PO_UriData.Bd(i).ZEIOFF + PO_UriData.Bd(i).ZEI)
                    jytmpGoukeiKin += (PO_UriData.Bd(i).KihonLine.ZEIOFF + PO_UriData.Bd(i).KihonLine.ZEI)
                Next
                PO_UriData.AutoMake_KaisyuYoteiData = CLS_D11_Uri.enmAutoMakeKaisyuYotei.ReMake
                PO_UriData.GokeiKin_for_KaisyuYoteiData = jytmpGoukeiKin
                PO_UriData.KaisyuMstRec.Initialize()
                ' The collection method is the first code in g_SimeYmdChkArgs.KAISYU_CD. Status 15
                ' is reported as absent master data for that code and amount, with directions for
                ' registering it.
                intStat = g_clsKaisyu.GetOneKaisyu(g_SimeYmdChkArgs.KAISYU_CD(0), PO_UriData.GokeiKin_for_KaisyuYoteiData, PO_UriData.KaisyuMstRec, PO_ErrMsg)
                Select Case intStat
                    Case C_NORMAL
                    Case 15
                        PO_ErrMsg = "回収・支払方法マスタのデータが不足しているため、" & vbCrLf &
                            "都度締切の回収予定データを作成できません。" & vbCrLf &
                            "（回収方法コード[" & g_SimeYmdChkArgs.KAISYU_CD(0) & "]　対象金額[" & PO_UriData.GokeiKin_for_KaisyuYoteiData & "]）" & vbCrLf &
                            vbCrLf &
                            "一旦、この画面を終了し、[メニュー]→[回収・支払方法登録]で" & vbCrLf &
                            "回収・支払方法登録画面を開き、この回収方法コードでこの対象金額が" & vbCrLf &
                            "範囲内になるデータが登録されているか確認して下さい。"
                        Exit Function
                    Case Else
                        Exit Function
                End Select
            Else
                PO_UriData.AutoMake_KaisyuYoteiData = CLS_D11_Uri.enmAutoMakeKaisyuYotei.DeleteOnly
                PO_UriData.GokeiKin_for_KaisyuYoteiData = 0
                PO_UriData.KaisyuMstRec.Initialize()
            End If

            UpdateUriStruct = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      伝票消費税を計算する
    '[引数]      PI_TotalByZeirit（ByVal）：税率別集計配列
    '            PI_TaxProcFl（ByVal）　　：消費税処理区分
    '            PI_TaxHsuFl（ByVal）　　 ：消費税端数処理区分
    '            PO_DenpyoZei（ByRef）　　：伝票消費税
    '            PO_LineZeiTotal（ByRef）　　　　　　：行消費税計
    '            PO_HasuuZei（ByRef）　　　          ：伝票端数消費税
    '[戻り値]    なし
    '============================================================================================
    Private Sub CalcDenpyoZei(ByVal PI_TotalByZeirit() As typTotalByZeirit,
                              ByVal PI_TaxProcFl As FKDef.genmTaxProcFl,
                              ByVal PI_TaxHsuFl As FKDef.genmTaxHsuFl,
                              ByRef PO_DenpyoZei As Decimal,
                              ByRef PO_LineZeiTotal As Decimal,
                              ByRef PO_HasuuZei As Decimal)

        ' Computes the slip tax from the per-rate totals. DenMeisaiSoto sums the line taxes; other
        ' modes apply each rate to that rate's total amount, so a total of 2,010 at rate 10 gives
        ' 201. The sum is rounded once with the customer's tax rounding, and PO_HasuuZei is the
        ' slip tax minus the summed line taxes.
        Dim strErr As String = ""

        Try

            PO_DenpyoZei = 0
            PO_LineZeiTotal = 0
            PO_HasuuZei = 0

            For i As Integer = 0 To PI_TotalByZeirit.Length - 1
                With PI_TotalByZeirit(i)
                    '税抜き価格をもとに計算する
                    Select Case PI_TaxProcFl


                        Case FKDef.genmTaxProcFl.DenMeisaiSoto
                            PO_DenpyoZei += .ZEI
                        Case Else

                            PO_DenpyoZei += (.KIN * .ZEIRIT) / 100

                    End Select

                    PO_LineZeiTotal += .ZEI
                End With
            Next

            PO_DenpyoZei = COM07_RoundDecimal(PO_DenpyoZei, 0, CType(PI_TaxHsuFl, Com07.Com07_RoundKbn), False)

            '行消費税から見て端数となる消費税
            PO_HasuuZei = PO_DenpyoZei - PO_LineZeiTotal
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            strErr = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        Finally
            If strErr <> "" Then

                MessageBox.Show(strErr, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try

    End Sub

    '============================================================================================
    '[機能]      受注ヘッダテーブルに配列内容の更新する
    '[引数]      PO_ErrMsg     ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]    0             ：正常）
    '             0以外         ：エラー
    '============================================================================================
    Public Function UpdateJyuHdCnterFromList(ByRef PO_ErrMsg As String) As Integer

        ' Locks each order header listed by ReadJyuData, using the counter read at that time, and
        ' updates the header right after. It reads module state, so its result only has meaning
        ' after ReadJyuData in the same run. C_ERR_BUNFU and C_ERR_UPDAFTRDEL pass up; any other
        ' failure leaves C_ERROR.
        UpdateJyuHdCnterFromList = C_ERROR

        Try
            Dim lngStat As Integer

            PO_ErrMsg = ""

            For i As Integer = 0 To m_JyuHd_UpdLst.Count - 1
                With m_JyuHd_UpdLst(i)
                    ' Each header is locked before its update; the lock call receives the company
                    ' code, the data number and the read-time counter.
                    lngStat = g_clsUri.Lock_D06_JYU_HD(gstrKaiCd, .JDATA_NO, PO_ErrMsg, .CNTER)
                    Select Case lngStat
                        Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                            UpdateJyuHdCnterFromList = lngStat
                            Exit Function
                        Case C_NORMAL
                        Case Else
                            Exit Function
                    End Select
                End With

                'データ更新
                '----------------------------------------------------
                lngStat = g_clsUri.Update_D06_JYU_HD(gstrKaiCd, m_JyuHd_UpdLst(i).JDATA_NO, PO_ErrMsg)
                If lngStat <> 0 Then Exit Function

            Next

            UpdateJyuHdCnterFromList = C_NORMAL
            Exit Function
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      画面情報を元に売上データを作成する
    '[引数]      PI_MntYmd       ：システム年月日
    '            PO_ErrMsg       ：エラー内容（システムエラーのメッセージが入る）
    '            PO_SaiWrnMsg    :再出荷する場合の警告メッセージ（請求済み警告）
    '[戻り値]     0              ：正常
    '             0以外          ：エラー
    '============================================================================================
    Private Function InsertUriDataFromList(ByVal PI_MntYmd As String,
                                           ByRef PO_ErrMsg As String,
                                           ByRef PO_SaiWrnMsg As String) As Integer

        ' Fills each sales line's shipment number from the shipments just inserted, then inserts
        ' the slip. A failing slip stops the loop; slips already inserted are undone only if the
        ' surrounding transaction is rolled back.
        InsertUriDataFromList = C_ERROR
        Dim lngStat As Integer
        Try
            PO_ErrMsg = ""
            PO_SaiWrnMsg = ""

            For i As Integer = 0 To m_UriData_AddLst.Count - 1
                Dim UriHd As New CLS_D11_Uri.gtypUriHd
                UriHd = m_UriData_AddLst(i)
                For j As Integer = 0 To UriHd.Bd.Count - 1
                    Dim UriBd As CLS_D11_Uri.gtypUriBd = UriHd.Bd(j)
                    Dim intSyukkaDataNo As Integer

                    intSyukkaDataNo = ReturnSyukkaDataNo(UriBd.JDATA_NO, UriBd.JMEI_SEQ)
                    ' Each sales line is tied to the shipment made from the same order line (same
                    ' JDATA_NO and JMEI_SEQ). 590 lines come from 490 order lines, which
                    ' MakeList_Syukka skips, and slip tax lines (961, 971) come from no order
                    ' line, so they never have a shipment and get 0. Any other line with no match
                    ' fails the whole write; a negative result counts as no match.
                    If UriBd.DENKU_CD = "590" OrElse UriBd.DENKU_CD = "961" OrElse UriBd.DENKU_CD = "971" Then
                        intSyukkaDataNo = 0
                    Else
                        If intSyukkaDataNo < 0 Then
                            PO_ErrMsg = "売上データへ出荷データNoをセットする処理に失敗しました。"
                            Exit Function

                        End If
                    End If
                    UriBd.SYUKKA_DATA_NO = intSyukkaDataNo
                    UriHd.Bd(j) = UriBd
                Next

                ' The third argument is passed as False. C_ERR_BUNFU and C_ERR_UPDAFTRDEL from the
                ' insert pass up unchanged, and PO_SaiWrnMsg carries the insert's warning back to
                ' the caller.
                lngStat = g_clsUri.InsertOneDenpyo_Syukka(UriHd, PI_MntYmd, False, PO_ErrMsg, PO_SaiWrnMsg)
                Select Case lngStat
                    Case C_ERR_BUNFU, C_ERR_UPDAFTRDEL
                        InsertUriDataFromList = lngStat
                        Exit Function
                    Case C_NORMAL
                    Case Else
                        Exit Function
                End Select

                ' The slip is written back so that SyukkaProc reads DATA_NO from whatever the
                ' insert left in UriHd.
                m_UriData_AddLst(i) = UriHd
            Next

            InsertUriDataFromList = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try
    End Function

    '================================================================================================
    '[機能]     データを処理した出荷データNoを返す
    '[引数]      PI_JdataNo  ：元となった受注データNo
    '           PI_JMeiSeq　 : 元となった受注明細SEQ
    '[戻り値]     C_ERROR   ：該当する出荷データ無し
    '             それ以外  ：出荷データNo
    '[備考]
    '================================================================================================
    Private Function ReturnSyukkaDataNo(ByVal PI_JdataNo As Integer,
                                       ByVal PI_JMeiSeq As Integer) As Integer

        ' Linear search of the shipment list for the first record with the same order data number
        ' and sequence; returns C_ERROR when none matches. The numbers exist only after
        ' InsertSyukkaDataFromList has written them back.
        ReturnSyukkaDataNo = C_ERROR

        For i As Integer = 0 To m_SyukkaData_AddLst.Count - 1
            If m_SyukkaData_AddLst(i).JDATA_NO = PI_JdataNo _
             AndAlso m_SyukkaData_AddLst(i).JMEI_SEQ = PI_JMeiSeq Then
                ReturnSyukkaDataNo = m_SyukkaData_AddLst(i).SYUKKA_DATA_NO
                Exit For
            End If
        Next

    End Function

    '============================================================================================
    '[機能]      画面情報を元に出荷データを作成する
    '[引数]      PI_MntYmd       ：システム年月日
    '            PO_ErrMsg       ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]     0              ：正常
    '             0以外          ：エラー
    '============================================================================================
    Private Function InsertSyukkaDataFromList(ByVal PI_MntYmd As String,
                                              ByRef PO_ErrMsg As String) As Integer

        ' Checks that the site, when one is set, and the customer are in use. Then, for each
        ' shipment, it takes a new number and inserts the shipment and its warehouse record; for a
        ' non-blank KIKAKU it also updates that unit's current warehouse. Only the first record is
        ' checked, because every record comes from one order header. An empty list inserts nothing
        ' and succeeds.
        InsertSyukkaDataFromList = C_ERROR

        Try
            PO_ErrMsg = ""

            Dim lngStat As Integer

            If m_SyukkaData_AddLst.Count > 0 Then
                If m_SyukkaData_AddLst(0).GENBA_CD.Trim() <> "" Then
                    lngStat = FK02.FK02_Search_Genba(m_SyukkaData_AddLst(0).TOKSK_CD, m_SyukkaData_AddLst(0).GENBA_CD, False, FK02.FK02Siyokbn.SiyoOn)

                    If lngStat <> C_NORMAL Then
                        PO_ErrMsg = "現場の使用区分が「使用する」ではないため、出荷できません"
                        Exit Function
                    End If

                End If
                lngStat = FK02.FK02_Search_Toksk(m_SyukkaData_AddLst(0).TOKSK_CD, False, FK02.FK02Siyokbn.SiyoOn, "")
                If lngStat <> C_NORMAL Then
                    PO_ErrMsg = "得意先の使用区分が「使用する」ではないため、出荷できません"
                    Exit Function
                End If

            End If

            For i As Integer = 0 To m_SyukkaData_AddLst.Count - 1
                Dim SyukkaHd As CLS_D08_Syukka.gtypSyukka = m_SyukkaData_AddLst(i)

                ' Takes the next number of kind B into SYUKKA_DATA_NO; the inserts below and the
                ' sales lines both use it.
                lngStat = FK01_GetSaiban_Oya(True, "B", 0, SyukkaHd.SYUKKA_DATA_NO, PO_ErrMsg, 0, 0)
                If lngStat <> C_NORMAL Then Exit Function

                lngStat = g_clsSyukka.Insert_D08_SYUKKA(SyukkaHd, PI_MntYmd, PO_ErrMsg)
                If lngStat <> C_NORMAL Then Exit Function


                lngStat = g_clsUri.Insert_R31_SOUKO_HIN_Syukka(SyukkaHd.KAISYA_CD, SyukkaHd.SYUKKA_DATA_NO, PI_MntYmd, PO_ErrMsg)
                If lngStat <> C_NORMAL Then Exit Function


                ' A blank KIKAKU skips the unit warehouse update.
                If SyukkaHd.KIKAKU <> "" Then
                    lngStat = FK01_Update_M57_TANPIN_SoukoNow(SyukkaHd.HIN_CD, SyukkaHd.KIKAKU, PO_ErrMsg, "", 0)
                    If lngStat <> C_NORMAL Then Exit Function
                End If

                ' Written back so that ReturnSyukkaDataNo sees the assigned number.
                m_SyukkaData_AddLst(i) = SyukkaHd
            Next

            InsertSyukkaDataFromList = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      画面情報を元に受注データ（ボディ）の出荷フラグを更新する
    '[引数]      PI_MntYmd       ：システム年月日
    '            PO_ErrMsg       ：エラー内容（システムエラーのメッセージが入る）
    '[戻り値]     0              ：正常
    '             0以外          ：エラー
    '============================================================================================
    Private Function UpdateJyuBdSyukkaFlFromList(ByVal PI_MntYmd As String,
                                                 ByRef PO_ErrMsg As String) As Integer

        ' Sets each listed body line's shipped flag, then updates the header's all-shipped flag
        ' once, using the first entry's data number because every entry shares it. With an empty
        ' list the header is left untouched.
        UpdateJyuBdSyukkaFlFromList = C_ERROR

        Try
            PO_ErrMsg = ""

            Dim lngStat As Integer

            For i As Integer = 0 To m_JyuBd_UpdLst.Count - 1
                With m_JyuBd_UpdLst(i)
                    lngStat = g_clsUri.Update_D07_JYU_BD(gstrKaiCd, .JDATA_NO, .JMEI_SEQ, .SYUKKA_FL, PI_MntYmd, PO_ErrMsg)
                    If lngStat <> 0 Then Exit Function
                End With
            Next

            If m_JyuBd_UpdLst.Count > 0 Then
                lngStat = g_clsJyu.Update_D06_JYU_HD_SyukkaAllFl(gstrKaiCd, m_JyuBd_UpdLst(0).JDATA_NO, PI_MntYmd, PO_ErrMsg)
                If lngStat <> 0 Then Exit Function
            End If

            UpdateJyuBdSyukkaFlFromList = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      出荷取消時の警告・エラーメッセージを作成する
    '[引数]      PI_DeleteUriDenLst：削除される売上伝票の伝票情報リスト
    '　　　　　　PO_SyukkaTorikesiWrnMsg    ：出荷取消可能で表示する警告メッセージ
    '            PO_SyukkaTorikesiErrMsg    ：出荷取消不可のエラー内容
    '            PO_KakuteiFl    :確定エラー（削除不可)フラグ
    '            PO_ErrMsg       ：システムエラー内容
    '[戻り値]     0              ：正常
    '             0以外          ：エラー
    '[備考]
    '============================================================================================
    Public Function MakeWrnErrMsg_for_SyukkaTorikesi(ByRef PI_DeleteUriDenLst As List(Of CLS_D11_Uri.gtypUriHd),
                                                     ByRef PO_SyukkaTorikesiWrnMsg As String,
                                                     ByRef PO_SyukkaTorikesiErrMsg As String,
                                                     ByRef PO_KakuteiFl As Boolean,
                                                     ByRef PO_ErrMsg As String) As Integer

        ' Builds texts for cancelling a shipment whose sales slips would be deleted. A slip whose
        ' closing date is on or before the billing-confirmed date blocks the cancel and sets
        ' PO_KakuteiFl, which skips the office, billing-closed and transferred checks.
        ' PO_KakuteiFl is never reset here, so a True passed in also skips them. Dates are
        ' compared as strings after Com06_99toDD, so both sides must share one fixed-width
        ' year-month-day form.
        MakeWrnErrMsg_for_SyukkaTorikesi = C_ERROR

        Try
            PO_ErrMsg = ""
            PO_SyukkaTorikesiWrnMsg = ""
            PO_SyukkaTorikesiErrMsg = ""

            '請求確定日以前の売上が含まれる場合は、出荷取消不可
            If g_Toksk.SEIQ_KAKUTEI_YMD.Trim <> "" Then
                Dim sMinSimeYmd As String = ""
                Dim SeiqKakuteiYmd As String = Com06_99toDD(g_Toksk.SEIQ_KAKUTEI_YMD)
                Dim SeiqKakuteiYmd_DispSlash As String = Com06.ToYMDFormat(SeiqKakuteiYmd, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                ' Keeps the earliest slip closing date on or before the confirmed date; only
                ' whether such a date exists decides the error text.
                For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1
                    Dim UriSimeYmd As String = Com06_99toDD(PI_DeleteUriDenLst(i).SIME_YMD)
                    If UriSimeYmd <= SeiqKakuteiYmd Then
                        If sMinSimeYmd = "" OrElse (sMinSimeYmd > UriSimeYmd) Then
                            sMinSimeYmd = UriSimeYmd
                        End If
                    End If
                Next

                If sMinSimeYmd <> "" Then
                    If PO_SyukkaTorikesiErrMsg <> "" Then
                        PO_SyukkaTorikesiErrMsg &= ControlChars.CrLf &
                            ControlChars.CrLf
                    End If
                    PO_SyukkaTorikesiErrMsg &= SeiqKakuteiYmd_DispSlash & "の請求確定済みのため、出荷取消はできません。"

                    PO_KakuteiFl = True
                End If
            End If


            If PO_KakuteiFl = False Then
                ' Unless gstrInpYaku is OtherJigyoOK, a slip whose office differs from the login
                ' office blocks the cancel; a blank office on either side never blocks. This
                ' assignment replaces the error text rather than appending to it.
                If gstrInpYaku <> FKDef.genmYaku.OtherJigyoOK Then
                    For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1

                        If gstrInpJigyou.Trim <> "" AndAlso PI_DeleteUriDenLst(i).JIGYOU_CD.Trim <> "" Then
                            If gstrInpJigyou.Trim <> PI_DeleteUriDenLst(i).JIGYOU_CD.Trim Then
                                PO_SyukkaTorikesiErrMsg = "この受注伝票に紐づく売上伝票の中に、ログイン担当者とは別の事業所の伝票があるため、出荷取消できません。"
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' Slips closed on or before the customer's last billing close give a warning, not
                ' an error. If the earliest affected closing date equals that last close, only
                ' that date is named; otherwise the range from the earliest to the last is named.
                ' Invoice printing is also mentioned when SEK_PRN_FL is not 0.
                If g_Toksk.SEIQ_SIM_YMD.Trim <> "" Then
                    Dim sMinSimeYmd As String = ""

                    Dim SeiqSimYmd As String = Com06_99toDD(g_Toksk.SEIQ_SIM_YMD)
                    Dim SeiqSimYmd_DispSlash As String = Com06.ToYMDFormat(SeiqSimYmd, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                    For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1
                        Dim UriSimeYmd As String = Com06_99toDD(PI_DeleteUriDenLst(i).SIME_YMD)
                        If UriSimeYmd <= SeiqSimYmd Then
                            If sMinSimeYmd = "" OrElse (sMinSimeYmd > UriSimeYmd) Then
                                sMinSimeYmd = UriSimeYmd
                            End If
                        End If
                    Next

                    If sMinSimeYmd <> "" Then
                        If PO_SyukkaTorikesiWrnMsg <> "" Then
                            PO_SyukkaTorikesiWrnMsg &= ControlChars.CrLf &
                                ControlChars.CrLf
                        End If
                        PO_SyukkaTorikesiWrnMsg = PO_SyukkaTorikesiWrnMsg & SeiqSimYmd_DispSlash & "の請求締切済みです。" & vbCrLf &
                            "（[はい]を押下した場合は、再度"
                        If sMinSimeYmd = SeiqSimYmd Then
                            PO_SyukkaTorikesiWrnMsg &= SeiqSimYmd_DispSlash

                        Else
                            PO_SyukkaTorikesiWrnMsg &= Com06.ToYMDFormat(sMinSimeYmd, Com06.FORMAT_DATE_TYPE.SLASH_YMD) & "～" & SeiqSimYmd_DispSlash & "の各締日"
                        End If
                        PO_SyukkaTorikesiWrnMsg &= "の請求締切処理"
                        If g_Toksk.SEK_PRN_FL <> 0 Then
                            PO_SyukkaTorikesiWrnMsg &= "および請求書発行"

                        End If
                        PO_SyukkaTorikesiWrnMsg &= "を行って下さい。）"
                    End If
                End If

                ' One warning is added if any slip is already transferred, worded according to
                ' gunyAKAKUROTENKI_KBN; the loop stops at the first such slip.
                For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1
                    If PI_DeleteUriDenLst(i).TENSO_FL = FKDef.genmTensoFl.Sumi Then
                        If PO_SyukkaTorikesiWrnMsg <> "" Then
                            PO_SyukkaTorikesiWrnMsg &= ControlChars.CrLf &
                                ControlChars.CrLf
                        End If
                        PO_SyukkaTorikesiWrnMsg &= "転記済みの売上データを削除しようとしています。" & vbCrLf

                        If gunyAKAKUROTENKI_KBN = FKDef.genmAkakuroTenkiKbn.Ari Then
                            PO_SyukkaTorikesiWrnMsg &= "（[はい]を押下した場合は削除前赤伝を発行します。）"
                        Else
                            PO_SyukkaTorikesiWrnMsg &= "（[はい]を押下した場合は会計データの削除もして下さい。）"
                        End If
                        Exit For
                    End If
                Next
            End If
            MakeWrnErrMsg_for_SyukkaTorikesi = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

    '============================================================================================
    '[機能]      再出荷・更新時の警告・エラーメッセージを作成する
    '[引数]      PI_DeleteUriDenLst：削除される売上伝票の伝票情報リスト
    '　　　　　　PO_AraiWrnMsg   ：再出荷・更新可能で表示する警告メッセージ
    '            PO_AraiErrMsg       ：再出荷・更新不可のエラー内容
    '            PO_KakuteiFl    :確定エラー（削除不可)フラグ
    '            PO_ErrMsg       ：システムエラー内容
    '[戻り値]     0              ：正常
    '             0以外          ：エラー
    '[備考]
    '============================================================================================
    Public Function MakeWrnErrMsg_for_Arai(ByRef PI_DeleteUriDenLst As List(Of CLS_D11_Uri.gtypUriHd),
                                           ByRef PO_AraiWrnMsg As String,
                                           ByRef PO_AraiErrMsg As String,
                                           ByRef PO_KakuteiFl As Boolean,
                                           ByRef PO_ErrMsg As String) As Integer

        ' Same checks as MakeWrnErrMsg_for_SyukkaTorikesi, for re-shipping or updating, but
        ' without the billing-confirmed test. PO_KakuteiFl is only read here, and a True passed in
        ' skips every check and leaves all texts empty.
        MakeWrnErrMsg_for_Arai = C_ERROR

        Try
            PO_ErrMsg = ""
            PO_AraiWrnMsg = ""
            PO_AraiErrMsg = ""

            If PO_KakuteiFl = False Then
                ' The office mismatch rule matches the cancel case; only the wording differs.
                If gstrInpYaku <> FKDef.genmYaku.OtherJigyoOK Then
                    For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1

                        If gstrInpJigyou.Trim <> "" AndAlso PI_DeleteUriDenLst(i).JIGYOU_CD.Trim <> "" Then
                            If gstrInpJigyou.Trim <> PI_DeleteUriDenLst(i).JIGYOU_CD.Trim Then
                                PO_AraiErrMsg = "この受注伝票に紐づく売上伝票の中に、ログイン担当者とは別の事業所の伝票があるため、受注伝票の再出荷・更新できません。"
                                Exit For
                            End If
                        End If
                    Next
                End If

                If g_Toksk.SEIQ_SIM_YMD.Trim <> "" Then
                    Dim sMinSimeYmd As String = ""

                    Dim SeiqSimYmd As String = Com06_99toDD(g_Toksk.SEIQ_SIM_YMD)
                    Dim SeiqSimYmd_DispSlash As String = Com06.ToYMDFormat(SeiqSimYmd, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                    For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1
                        Dim UriSimeYmd As String = Com06_99toDD(PI_DeleteUriDenLst(i).SIME_YMD)
                        If UriSimeYmd <= SeiqSimYmd Then
                            If sMinSimeYmd = "" OrElse (sMinSimeYmd > UriSimeYmd) Then
                                sMinSimeYmd = UriSimeYmd
                            End If
                        End If
                    Next

                    If sMinSimeYmd <> "" Then
                        If PO_AraiWrnMsg <> "" Then
                            PO_AraiWrnMsg &= ControlChars.CrLf &
                                ControlChars.CrLf
                        End If
                        PO_AraiWrnMsg = PO_AraiWrnMsg & SeiqSimYmd_DispSlash & "の請求締切済みです。" & vbCrLf &
                            "（[はい]を押下した場合は、再度"
                        If sMinSimeYmd = SeiqSimYmd Then
                            PO_AraiWrnMsg &= SeiqSimYmd_DispSlash

                        Else
                            PO_AraiWrnMsg &= Com06.ToYMDFormat(sMinSimeYmd, Com06.FORMAT_DATE_TYPE.SLASH_YMD) & "～" & SeiqSimYmd_DispSlash & "の各締日"
                        End If
                        PO_AraiWrnMsg &= "の請求締切処理"
                        If g_Toksk.SEK_PRN_FL <> 0 Then
                            PO_AraiWrnMsg &= "および請求書発行"

                        End If
                        PO_AraiWrnMsg &= "を行って下さい。）"
                    End If
                End If

                ' Transferred slips give one warning about changing them, worded according to
                ' gunyAKAKUROTENKI_KBN.
                For i As Integer = 0 To PI_DeleteUriDenLst.Count - 1
                    If PI_DeleteUriDenLst(i).TENSO_FL = FKDef.genmTensoFl.Sumi Then
                        If PO_AraiWrnMsg <> "" Then
                            PO_AraiWrnMsg &= ControlChars.CrLf &
                                ControlChars.CrLf
                        End If
                        PO_AraiWrnMsg &= "転記済みの売上データを変更しようとしています。" & vbCrLf

                        If gunyAKAKUROTENKI_KBN = FKDef.genmAkakuroTenkiKbn.Ari Then
                            PO_AraiWrnMsg &= "（[はい]を押下した場合は削除前赤伝を発行します。）"
                        Else
                            PO_AraiWrnMsg &= "（[はい]を押下した場合は会計データの変更して下さい。）"
                        End If
                        Exit For
                    End If
                Next
            End If
            MakeWrnErrMsg_for_Arai = C_NORMAL
        Catch ex As Exception
            Dim objFrm As New StackFrame
            objFrm = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf &
                        ControlChars.CrLf &
                        objFrm.GetMethod.ReflectedType.ToString() & ControlChars.CrLf &
                        objFrm.GetMethod.Name
        End Try

    End Function

End Module
