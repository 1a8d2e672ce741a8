Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 納品書発行 (DL10)。検索条件 (発行区分・配達日・得意先・現場名・変更日、ほかは詳細設定 FRM_DL10_002) で
''' 出荷済の受注を一覧にし (F1)、チェックした受注の納品書・控・出荷指示書・受領書を発行する (F10、MDL_DL10_001)。
''' </summary>
Public Class FRM_DL10_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' SubSearch maps these three buttons to HakkoKbn Yet, Already or All, with All used when
    ''' neither of the first two is checked.
    ''' </summary>
    Friend radHakkoYet As New Ctl_ColorRadio With {.Text = "未発行", .Checked = True}
    Friend radHakkoAlready As New Ctl_ColorRadio With {.Text = "発行済"}
    Friend radHakkoAll As New Ctl_ColorRadio With {.Text = "全て"}
    Friend txtHaitYmdFr As New Ctl_GcColorDate
    Friend txtHaitYmdTo As New Ctl_GcColorDate
    Friend txtTokskCd As New Ctl_GcColorText With {.MaxLength = 14}
    Friend txtGenbaNm As New Ctl_GcColorText With {.MaxLength = 60}
    Friend txtChgYmdFr As New Ctl_GcColorDate
    Friend txtChgYmdTo As New Ctl_GcColorDate
    ''' <summary>
    ''' The order 0–3 matters, because MDL_DL10_001.m_chkInsatuOn is filled from this array by
    ''' index.
    ''' </summary>
    Friend chkInsatuOn As Ctl_ColorCheck() = {New Ctl_ColorCheck With {.Text = "納品書(正)"}, New Ctl_ColorCheck With {.Text = "納品書(控)"},
                                              New Ctl_ColorCheck With {.Text = "出荷指示書"}, New Ctl_ColorCheck With {.Text = "受領書"}}
    Friend chkPreview As New Ctl_ColorCheck With {.Text = "印刷プレビューあり", .Checked = True}
    Friend WithEvents btnSyosai As New Button With {.Text = "詳細設定(&S)"}
    Friend lblDataCnt As New Label With {.AutoSize = True}
    Friend spdList As New FpSpread
    Friend spdList_Sheet1 As New SheetView
    ''' <summary>
    ''' Item r is the order shown in sheet row r. SubF10Syori relies on this to map checked rows
    ''' back to JDATA_NO.
    ''' </summary>
    Friend m_lstJDataNo As New List(Of Integer)        '一覧の行の受注 (JDATA_NO)

    Public Sub New()
        MyBase.New()
        Dim strMsg As String = ""
        Try
            Me.Name = "FRM_DL10_001"
            lblFrmTitle.Text = "納品書発行"
            Me.Text = lblFrmTitle.Text
            Dim y As Integer = 8
            ' Lays out one labelled row. The title sits at x = 8, and controls start at x = 84
            ' with a 6 px gap. Labels are at least 20 px wide (preferred width + 4), buttons at
            ' least 100 px (preferred + 24), dates 100 px and text boxes 160 px. Each row moves y
            ' down 26 px, so after seven rows y is 190.
            Dim AddRow = Sub(PI_Title As String, PI_Ctls As Control())
                             pnl1.Controls.Add(New Label With {.Text = PI_Title, .Location = New Point(8, y + 3), .Size = New Size(72, 18)})
                             Dim x As Integer = 84
                             For Each c As Control In PI_Ctls
                                 c.Location = New Point(x, y)
                                 If TypeOf c Is Label OrElse TypeOf c Is ButtonBase Then c.Width = Math.Max(If(TypeOf c Is Label, 20, 100), c.GetPreferredSize(Size.Empty).Width + If(TypeOf c Is Label, 4, 24))
                                 If TypeOf c Is Ctl_GcColorDate Then c.Width = 100
                                 If TypeOf c Is Ctl_GcColorText Then c.Width = 160
                                 x += c.Width + 6
                                 pnl1.Controls.Add(c)
                             Next
                             y += 26
                         End Sub
            AddRow("発行区分", {radHakkoYet, radHakkoAlready, radHakkoAll})
            AddRow("配達日", {txtHaitYmdFr, New Label With {.Text = "～"}, txtHaitYmdTo})
            AddRow("得意先", {txtTokskCd})
            AddRow("現場名", {txtGenbaNm, New Label With {.Text = "を含む"}})
            AddRow("変更日", {txtChgYmdFr, New Label With {.Text = "～"}, txtChgYmdTo})
            AddRow("出力", chkInsatuOn)
            AddRow("", {chkPreview, btnSyosai, lblDataCnt})
            ' With y = 190, the sheet starts at 194 and is 110 px high, and the client height
            ' becomes 630. The anchors then let the sheet grow with the window.
            spdList.Location = New Point(8, y + 4)
            spdList.Size = New Size(790, 300 - y)
            spdList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            spdList.Sheets.AddRange({spdList_Sheet1})
            spdList_Sheet1.ColumnCount = 7
            spdList_Sheet1.RowCount = 0
            Dim cols() As String = {"選択", "配達日", "受注No", "得意先", "現場", "担当者", "入力者"}
            Dim widths() As Integer = {40, 80, 80, 200, 200, 80, 80}
            For i As Integer = 0 To cols.Length - 1
                spdList_Sheet1.Columns(i).Label = cols(i)
                spdList_Sheet1.Columns(i).Width = widths(i)
                ' Only the check-box column is unlocked. Locked takes effect because the sheet is
                ' protected.
                spdList_Sheet1.Columns(i).Locked = (i > 0)
            Next
            spdList_Sheet1.Columns(0).CellType = New CheckBoxCellType
            spdList_Sheet1.Protect = True
            pnl1.Controls.Add(spdList)
            Me.ClientSize = New Size(810, 440 + y)

            btnF1.Text = "検索"
            btnF10.Text = "発行"
            ' Only search (F1) and issue (F10) are used on this screen, so the other function keys
            ' are marked out of use.
            For Each i As SyoriBtnIdxCom In {SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8, SyoriBtnIdxCom.F9, SyoriBtnIdxCom.F11}
                SyoriBtnChg(i, SyoriBtnState.OutOfUse)
            Next

            '出力のチェックは MDL_DL10_001 が読み書きする
            For i As Integer = 0 To 3
                ' The module holds references to these same check boxes, so its settings read and
                ' write change what is shown here.
                MDL_DL10_001.m_chkInsatuOn(i) = chkInsatuOn(i)
            Next
            MDL_DL10_001.m_Joken.Initialize()
            ' The settings are read after Initialize, so saved conditions overwrite the defaults.
            MDL_DL10_001.ReadIni_DL10()
            Dim strVal As String = ""
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strVal)
            ' Preview stays on unless "0" was saved; a missing key leaves strVal empty and keeps
            ' it checked.
            chkPreview.Checked = (strVal <> "0")
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            ' Frame 0 is the method that built the message, so its class and method name are added
            ' below the error text.
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "納品書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort tells the caller that the form could not be built correctly.
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_DL10_001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the preview choice and the module's settings every time the form closes.
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", If(chkPreview.Checked, "1", "0"))
        MDL_DL10_001.WriteIni_DL10()
    End Sub

    ' 詳細設定
    Private Sub btnSyosai_Click(sender As Object, e As EventArgs) Handles btnSyosai.Click
        Using frm As New FRM_DL10_002
            frm.ShowDialog(Me)
        End Using
    End Sub

    ' 即時発行で起動されたとき (… 即時発行 <JDATA_NO>): その受注を発行して閉じる
    Private Sub FRM_DL10_001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If gstrKidoMode <> "即時発行" OrElse Not IsNumeric(gstrKidoDataNo) Then Exit Sub
        Dim strMsg As String = ""
        ' Passes the order number directly. The list and checks are not used in this mode.
        MDL_DL10_001.PrintJikko_DL10(Me, CInt(gstrKidoDataNo), chkPreview.Checked, strMsg)
        If strMsg <> "" Then MessageBox.Show(strMsg, "納品書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))       '表示時の他の処理 (Shown) の後で閉じる
    End Sub

    Protected Overrides Sub SubF1Syori()
        SubSearch(True)
    End Sub

    ' 検索: 画面の条件を m_Joken に入れて出荷済の明細を読み、受注ごとに一覧にする (PI_NoDataMsg: 0 件を知らせる)
    Private Sub SubSearch(ByVal PI_NoDataMsg As Boolean)
        Dim strMsg As String = ""
        Try
            With MDL_DL10_001.m_Joken
                .HakkoKbn = If(radHakkoYet.Checked, MDL_DL10_001.enmHakkoKbn.Yet, If(radHakkoAlready.Checked, MDL_DL10_001.enmHakkoKbn.Already, MDL_DL10_001.enmHakkoKbn.All))
                .HaitYmdFr = txtHaitYmdFr.Text
                .HaitYmdTo = txtHaitYmdTo.Text
                .TokskCd = txtTokskCd.Text.Trim
                .GenbaNm_Like = txtGenbaNm.Text.Trim
                .ChgYmdFr = txtChgYmdFr.Text
                .ChgYmdTo = txtChgYmdTo.Text
            End With
            Me.Cursor = Cursors.WaitCursor
            ' GetData fills m_dtDenpyo. On a negative return, its message is shown in Finally and
            ' the current list is left unchanged.
            If MDL_DL10_001.GetData(strMsg) < 0 Then Exit Try

            m_lstJDataNo.Clear()
            spdList_Sheet1.RowCount = 0
            For Each dr As DataRow In MDL_DL10_001.m_dtDenpyo.Rows
                ' m_dtDenpyo can hold several rows per order, so only the first row met for each
                ' JDATA_NO is listed and supplies the shown values. For example, three rows for
                ' order 120 give one line.
                If m_lstJDataNo.Contains(CInt(dr("JDATA_NO"))) Then Continue For
                m_lstJDataNo.Add(CInt(dr("JDATA_NO")))
                Dim r As Integer = spdList_Sheet1.RowCount
                spdList_Sheet1.RowCount = r + 1
                spdList_Sheet1.Cells(r, 0).Value = False
                spdList_Sheet1.Cells(r, 1).Value = Com06.Com06_DayFmt(dr("HAIT_YMD"))
                spdList_Sheet1.Cells(r, 2).Value = CStr(dr("JYU_NO")).Trim
                spdList_Sheet1.Cells(r, 3).Value = (CStr(dr("TOKSK_NM1")).Trim & " " & CStr(dr("TOKSK_NM2")).Trim).Trim
                spdList_Sheet1.Cells(r, 4).Value = (CStr(dr("GENBA_NM1")).Trim & " " & CStr(dr("GENBA_NM2")).Trim).Trim
                spdList_Sheet1.Cells(r, 5).Value = CStr(dr("TAN_RM")).Trim
                spdList_Sheet1.Cells(r, 6).Value = CStr(dr("INPMAN_RM")).Trim
            Next
            lblDataCnt.Text = m_lstJDataNo.Count & " 件"
            ' The no-data message appears only for a user search, not for the refresh after
            ' issuing.
            If m_lstJDataNo.Count = 0 AndAlso PI_NoDataMsg Then strMsg = "該当するデータがありません"
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Cursor = Cursors.Default
            If strMsg <> "" Then MessageBox.Show(strMsg, "納品書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' 発行: チェックした受注の明細を m_dtPrintOn に入れて印刷し、一覧を読み直す
    Protected Overrides Sub SubF10Syori()
        Dim strMsg As String = ""
        Dim blnPrinted As Boolean = False
        Try
            ' At least one output type must be checked.
            If Array.TrueForAll(chkInsatuOn, Function(c) Not c.Checked) Then
                strMsg = "出力チェックのいずれかをONにしてください"
                Exit Try
            End If
            ' Clone copies only the columns. If no search has been run, an empty table is cloned,
            ' the sheet has no rows, and the "select an order" message follows.
            MDL_DL10_001.m_dtPrintOn = If(MDL_DL10_001.m_dtDenpyo, New DataTable).Clone
            For r As Integer = 0 To spdList_Sheet1.RowCount - 1
                If Not CBool(spdList_Sheet1.Cells(r, 0).Value) Then Continue For
                ' Copies every row of the checked order into m_dtPrintOn, using the row-to-order
                ' mapping kept in m_lstJDataNo.
                For Each dr As DataRow In MDL_DL10_001.m_dtDenpyo.Select("JDATA_NO = " & m_lstJDataNo(r))
                    MDL_DL10_001.m_dtPrintOn.ImportRow(dr)
                Next
            Next
            If MDL_DL10_001.m_dtPrintOn.Rows.Count = 0 Then
                strMsg = "発行する受注を選択してください"
                Exit Try
            End If
            ' The form is disabled while printing, and Finally re-enables it on every path.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' 0 is passed instead of an order number, which the startup path supplies. The rows to
            ' issue are those just copied into m_dtPrintOn.
            If MDL_DL10_001.PrintJikko_DL10(Me, 0, chkPreview.Checked, strMsg) < 0 Then Exit Try
            blnPrinted = True
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If strMsg <> "" Then MessageBox.Show(strMsg, "納品書発行", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Runs after Finally has restored the form, and refreshes the list so issued orders
        ' reflect their new state under the chosen issue filter.
        If blnPrinted Then SubSearch(False)
    End Sub

End Class
