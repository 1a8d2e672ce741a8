''' <summary>
''' コード変更 (program F70): 変更するコードの種類とファイル (タブ区切りの 旧コード・新コード…) を指定し、
''' F5 でファイルのコードの組をすべてのテーブルで書き換える (1 トランザクション、エラーなら取り消す)。下に変更履歴。
''' </summary>
Public Class FRM_F70_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Screen name, used both as the form title and as the caption of every message box on this
    ''' screen.
    ''' </summary>
    Private Const C_GAMEN_NAME As String = "コード変更"
    ' 変更対象 (enmTaisyo の順)
    Private ReadOnly m_TaisyoNm As String() = {"得意先", "現場", "仕入先", "商品", "倉庫", "事業所", "部課", "担当者", "口座",
                                               "得意先分類", "仕入先分類", "商品分類1", "商品分類2", "商品分類3", "整備分類"}

    ''' <summary>
    ''' The list index is cast straight to MDL_F70_001.enmTaisyo in FncCodeChange and SubReadRireki,
    ''' so the items must be added in the same order as m_TaisyoNm and the enum. Each item shows the
    ''' name plus "コード" and carries the bare name as its value.
    ''' </summary>
    Private WithEvents cboTaisyo As New Ctl_GcColorCombo With {.Name = "cboTaisyo", .Location = New Point(110, 10), .Size = New Size(180, 22),
                                                                  .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' Path of the tab-separated file of old/new code pairs; it is trimmed before it is handed to
    ''' the file readers.
    ''' </summary>
    Private txtFilePath As New Ctl_GcColorText With {.Name = "txtFilePath", .Location = New Point(110, 40), .Size = New Size(560, 22)}
    Private WithEvents btnSansyo As New Button With {.Name = "btnSansyo", .Text = "参照", .Location = New Point(676, 39), .Size = New Size(60, 24)}
    ''' <summary>
    ''' Checked means the first line of the file is a heading and the readers skip it.
    ''' </summary>
    Private chkSkip1Line As New Ctl_ColorCheck With {.Name = "chkSkip1Line", .Text = "1行目は見出し (読み飛ばす)", .Location = New Point(110, 68), .Size = New Size(240, 22)}
    ''' <summary>
    ''' History list with three columns (time and person, change, name before the change), filled by
    ''' SubReadRireki.
    ''' </summary>
    Private lstRireki As New ListView With {.Name = "lstRireki", .Location = New Point(10, 124), .Size = New Size(790, 370), .View = View.Details, .FullRowSelect = True}

    ''' <summary>
    ''' The controls are built in code on the base form's panel. The history columns are added
    ''' before the first kind is selected, because changing the kind's text reloads the history
    ''' through cboTaisyo_TextChanged.
    ''' </summary>
    Public Sub New()
        lblFrmTitle.Text = C_GAMEN_NAME
        pnl1.Controls.Add(New Label With {.Text = "変更するコード", .Location = New Point(10, 13), .AutoSize = True})
        pnl1.Controls.Add(New Label With {.Text = "ファイル", .Location = New Point(10, 43), .AutoSize = True})
        pnl1.Controls.Add(New Label With {.Text = "変更履歴", .Location = New Point(10, 104), .AutoSize = True})
        pnl1.Controls.AddRange({cboTaisyo, txtFilePath, btnSansyo, chkSkip1Line, lstRireki})
        lstRireki.Columns.Add("変更日時・担当者", 220)
        lstRireki.Columns.Add("変更内容", 380)
        lstRireki.Columns.Add("変更前の名称", 170)
        For Each s As String In m_TaisyoNm
            cboTaisyo.AddList(s & "コード", s)
        Next
        btnF5.Text = "実行"
        cboTaisyo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each change of kind replaces the history list with that kind's history.
    ''' </summary>
    Private Sub cboTaisyo_TextChanged(sender As Object, e As EventArgs) Handles cboTaisyo.TextChanged
        SubReadRireki()
    End Sub

    Private Sub btnSansyo_Click(sender As Object, e As EventArgs) Handles btnSansyo.Click
        Using dlg As New OpenFileDialog With {.Filter = "テキストファイル|*.txt;*.tsv|すべてのファイル|*.*"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFilePath.Text = dlg.FileName
        End Using
    End Sub

    ''' <summary>
    ''' FncCodeChange returns 0 with a count message on success, and -255 with an error text
    ''' otherwise. The icon is chosen from that return value. The history is reloaded in both cases
    ''' so a finished change shows up at once.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
        Try
            Dim strErr As String = ""
            Dim intRtn As Integer = FncCodeChange(strErr)
            If strErr <> "" Then MessageBox.Show(strErr, C_GAMEN_NAME, MessageBoxButtons.OK, If(intRtn = 0, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
            SubReadRireki()
        Catch ex As Exception
            ' This also shows exceptions that escape FncCodeChange after its Finally has already
            ' rolled the transaction back.
            MessageBox.Show(ex.Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '============================================================================================
    '[機能]      ファイルのコードの組を読み、チェックして、1 トランザクションでコードを変更する
    '[戻り値]    0:正常 (PO_ErrMsg に件数)  -255:エラー (変更は取り消す)
    '============================================================================================
    Friend Function FncCodeChange(ByRef PO_ErrMsg As String) As Integer
        ' The steps run in order: read the file into the pair list, check the pairs, then change
        ' every table inside one transaction. Any failure before BeginTrans returns -255 without
        ' touching the database.
        Dim taisyo As MDL_F70_001.enmTaisyo = CType(cboTaisyo.SelectedIndex, MDL_F70_001.enmTaisyo)
        Dim strPath As String = txtFilePath.Text.Trim
        Dim blnSkip As Boolean = chkSkip1Line.Checked
        ' The three item classification levels collect their pairs in m_ChgList_HinBnr. Every
        ' other kind uses m_ChgList, so this flag decides which list is counted.
        Dim blnHinBnr As Boolean = taisyo >= MDL_F70_001.enmTaisyo.HinBnrCd1 AndAlso taisyo <= MDL_F70_001.enmTaisyo.HinBnrCd3
        Dim intRtn As Integer
        ' Both lists are emptied first so pairs from an earlier run are not applied again.
        m_ChgList.Clear()
        m_ChgList_HinBnr.Clear()
        Select Case taisyo
            ' The site code and each item classification level have their own file reader. All
            ' other kinds share ReadFile.
            Case MDL_F70_001.enmTaisyo.GenbaCd : intRtn = ReadFile_Genba(strPath, blnSkip, PO_ErrMsg)
            Case MDL_F70_001.enmTaisyo.HinBnrCd1 : intRtn = ReadFile_HinBnr(strPath, blnSkip, PO_ErrMsg)
            Case MDL_F70_001.enmTaisyo.HinBnrCd2 : intRtn = ReadFile_HinBnr2(strPath, blnSkip, PO_ErrMsg)
            Case MDL_F70_001.enmTaisyo.HinBnrCd3 : intRtn = ReadFile_HinBnr3(strPath, blnSkip, PO_ErrMsg)
            Case Else : intRtn = ReadFile(strPath, blnSkip, PO_ErrMsg)
        End Select
        ' Because of OrElse, ChangeErrCheck runs only when reading succeeded. Either failure
        ' leaves its message in PO_ErrMsg.
        If intRtn <> 0 OrElse ChangeErrCheck(taisyo, PO_ErrMsg) <> 0 Then Return -255
        Dim intCnt As Integer = If(blnHinBnr, m_ChgList_HinBnr.Count, m_ChgList.Count)
        ' A file with no pairs (for example only a heading line with the skip box checked) is
        ' treated as an error, not as zero changes.
        If intCnt = 0 Then
            PO_ErrMsg = "ファイルに変更するコードがありません。"
            Return -255
        End If

        ' The server time and the operator's display name are taken once, before the transaction,
        ' for use while the change runs. When the staff lookup does not return 0, the raw operator
        ' code is used as the name.
        m_chgTime = gcnnMain.GetSvrTime(False)
        m_inpmanNm = If(FK02_Search_Tanto(gstrInpMan, False, FK02Siyokbn.SiyoAll, "", "") = 0, gusrFK02_Tanto.TAN_NM.Trim, gstrInpMan)
        If gcnnMain.BeginTrans() <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "トランザクションの開始に失敗しました。"
            Return -255
        End If
        ' intRtn starts at -255 so that an exception thrown by a Change routine leaves it nonzero,
        ' and the Finally rolls back instead of committing.
        intRtn = -255
        ' The progress window is kept in the module so the Change routines can advance it. Its
        ' maximum is the number of pairs.
        MDL_F70_001.m_frmSyori = New FRM_COM09_001(Me, True, {m_TaisyoNm(taisyo) & "コードを変更しています"})
        Try
            MDL_F70_001.m_frmSyori.SetBarValue(intCnt, 0, 0)
            Select Case taisyo
                Case MDL_F70_001.enmTaisyo.TokskCd : intRtn = ChangeTokskCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.GenbaCd : intRtn = ChangeGenbaCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.SirskCd : intRtn = ChangeSirskCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.HinCd : intRtn = ChangeHinCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.SoukoCd : intRtn = ChangeSoukoCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.JigyouCd : intRtn = ChangeJigyouCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.BukaCd : intRtn = ChangeBukaCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.TanCd : intRtn = ChangeTanCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.KozaCd : intRtn = ChangeKozaCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.TokskBnrCd : intRtn = ChangeTokskBnrCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.SirskBnrCd : intRtn = ChangeSirskBnrCd(PO_ErrMsg)
                Case MDL_F70_001.enmTaisyo.SeibiBnrCd : intRtn = ChangeSeibiBnrCd(PO_ErrMsg)
                ' Only the item classification levels reach here. The level is passed as text,
                ' e.g. HinBnrCd2 gives HinBnrCd2 - HinBnrCd1 + 1 = 2, so "2".
                Case Else : intRtn = ChangeHinBnrCd(CStr(taisyo - MDL_F70_001.enmTaisyo.HinBnrCd1 + 1), PO_ErrMsg)
            End Select
        Finally
            ' Commit happens only on a 0 result. Any other result or an exception rolls everything
            ' back, so the tables are never left half changed. The progress window is closed on
            ' every path.
            If intRtn = 0 Then gcnnMain.Commit() Else gcnnMain.RollBack()
            MDL_F70_001.m_frmSyori.Close()
            MDL_F70_001.m_frmSyori = Nothing
        End Try
        ' The success text overwrites PO_ErrMsg, e.g. 12 customer pairs give "12件の得意先コードを変更しました。".
        If intRtn = 0 Then PO_ErrMsg = intCnt & "件の" & m_TaisyoNm(taisyo) & "コードを変更しました。"
        Return intRtn
    End Function

    ' 選んだ種類の変更履歴を一覧にする
    Private Sub SubReadRireki()
        ' ReadRireki fills three parallel lists, one entry per history row; index j of each
        ' belongs to the same row.
        Dim lstDate As New List(Of String), lstInfo As New List(Of String), lstNm As New List(Of String)
        Dim strErr As String = ""
        Dim i As Integer = cboTaisyo.SelectedIndex
        lstRireki.Items.Clear()
        ' The history key for item classifications puts the level after the word, e.g. index 11
        ' gives "商品分類コード1" rather than "商品分類1コード". Every other kind uses its name plus "コード", e.g.
        ' "倉庫コード".
        If ReadRireki(If(i >= MDL_F70_001.enmTaisyo.HinBnrCd1 AndAlso i <= MDL_F70_001.enmTaisyo.HinBnrCd3, "商品分類コード" & (i - 10), m_TaisyoNm(i) & "コード"),
                      lstDate, lstInfo, lstNm, strErr) <> 0 Then
            ' On a read error the message is shown and the list is left empty.
            MessageBox.Show(strErr, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        For j As Integer = 0 To lstDate.Count - 1
            lstRireki.Items.Add(New ListViewItem({lstDate(j), lstInfo(j), lstNm(j)}))
        Next
    End Sub

End Class
