' 印刷プレビュー画面
' Shows the pages of a report document (CellReport.GetDocument) and prints them. A printer is a
' device: where the named printer is not installed, printing writes each page as a PNG file
' <document name>_<page>.png into the folder FK01.gstrPrintOutDirNm.
Imports System.Drawing.Printing
Imports AdvanceSoftware.Hobiken

Public Class FRM_COM01_Preview
    Inherits Form

    Private ReadOnly m_DocNm As String
    Private ReadOnly m_FilePath As String
    Private ReadOnly m_PrinterNm As String
    Private m_Doc As ReportDocument
    Private m_PageIdx As Integer
    ''' <summary>
    ''' Index of the next page to print. It is reset in PrintDirect and advanced by each PrintPage
    ''' event.
    ''' </summary>
    Private m_PrintIdx As Integer

    Private ReadOnly picPage As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .BackColor = Color.White}
    Private ReadOnly btnPrev As New Button With {.Text = "前頁"}
    Private ReadOnly btnNext As New Button With {.Text = "次頁"}
    Private ReadOnly lblPage As New Label With {.AutoSize = True, .Padding = New Padding(6)}
    Private ReadOnly btnPrint As New Button With {.Text = "印刷"}
    Private ReadOnly btnClose As New Button With {.Text = "閉じる"}

    ''' <param name="PI_DocNm">document name: window title and name of the page files</param>
    ''' <param name="PI_FilePath">where ExcelOutDirect writes the workbook</param>
    ''' <param name="PI_PrinterNm">printer to print on ("" = the default printer)</param>
    ''' <param name="PI_PrintOn">whether the preview offers printing</param>
    Public Sub New(PI_DocNm As String, PI_FilePath As String, PI_PrinterNm As String, PI_PrintOn As Boolean)
        m_DocNm = PI_DocNm
        m_FilePath = PI_FilePath
        m_PrinterNm = PI_PrinterNm
        Text = PI_DocNm
        Size = New Size(900, 700)
        StartPosition = FormStartPosition.Manual
        ' pnlTop is added to Controls after the Fill panel, so it is docked first and the page
        ' area gets only the space below it. Adding them in the other order would let the page
        ' area run under the buttons.
        Dim pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        pnlTop.Controls.AddRange(New Control() {btnPrev, btnNext, lblPage, btnPrint, btnClose})
        Dim pnlPage As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        ' picPage auto-sizes to the rendered page inside an AutoScroll panel, so a page larger
        ' than the window gets scroll bars.
        pnlPage.Controls.Add(picPage)
        Controls.Add(pnlPage)
        Controls.Add(pnlTop)
        btnPrint.Enabled = PI_PrintOn
        AddHandler btnPrev.Click, Sub() ShowPage(m_PageIdx - 1)
        AddHandler btnNext.Click, Sub() ShowPage(m_PageIdx + 1)
        AddHandler btnPrint.Click, Sub() PrintDirect()
        AddHandler btnClose.Click, Sub() Close()
    End Sub

    Private ReadOnly Property PageCount As Integer
        Get
            Return If(m_Doc Is Nothing, 0, m_Doc.Pages.Length)
        End Get
    End Property

    ''' <summary>プレビューする帳票を設定し、1頁目を表示する</summary>
    Public Sub SetDocument(PI_Doc As ReportDocument)
        m_Doc = PI_Doc
        ShowPage(0)
    End Sub

    ''' <summary>
    ''' Clamps the requested index into 0 … PageCount−1, so Prev/Next can never step past either
    ''' end. With no document, Min(idx, −1) gives −1 and Max(0, −1) gives 0. The label then reads "0
    ''' / 0" and both buttons are disabled.
    ''' </summary>
    Private Sub ShowPage(PI_Idx As Integer)
        m_PageIdx = Math.Max(0, Math.Min(PI_Idx, PageCount - 1))
        ' The form treats each rendered bitmap as its own. The shown page is disposed before it is
        ' replaced, and the last one is disposed in OnFormClosed.
        If picPage.Image IsNot Nothing Then picPage.Image.Dispose()
        picPage.Image = If(PageCount = 0, Nothing, m_Doc.RenderPage(m_PageIdx))
        lblPage.Text = If(PageCount = 0, 0, m_PageIdx + 1) & " / " & PageCount
        btnPrev.Enabled = m_PageIdx > 0
        btnNext.Enabled = m_PageIdx < PageCount - 1
    End Sub

    ''' <summary>全頁を印刷する（プリンタが無い場合は頁ごとの PNG ファイルを出力）</summary>
    Public Sub PrintDirect()
        If PageCount = 0 Then Exit Sub
        ' The named printer counts as installed when any installed printer has that name. An empty
        ' name counts only if at least one printer is installed: with no printers the loop never
        ' runs, installed stays False, and even the default-printer case writes PNG files.
        Dim installed As Boolean = False
        For Each nm As String In PrinterSettings.InstalledPrinters
            installed = installed OrElse m_PrinterNm = "" OrElse nm = m_PrinterNm
        Next
        If installed Then
            Using pd As New PrintDocument()
                If m_PrinterNm <> "" Then pd.PrinterSettings.PrinterName = m_PrinterNm
                pd.DocumentName = m_DocNm
                ' Must be reset before Print, because PrintPage reads and advances it across the
                ' events of one print job.
                m_PrintIdx = 0
                AddHandler pd.PrintPage, AddressOf PrintPage
                pd.Print()
            End Using
        Else
            Dim dir As String = LocalPath(FK01.gstrPrintOutDirNm)
            IO.Directory.CreateDirectory(dir)
            ' Page files are numbered from 1. For example, a three-page document named "A" gives
            ' A_1.png, A_2.png and A_3.png, and existing files with those names are replaced by
            ' Bitmap.Save.
            For i As Integer = 0 To PageCount - 1
                Using bmp As Bitmap = m_Doc.RenderPage(i)
                    bmp.Save(IO.Path.Combine(dir, m_DocNm & "_" & (i + 1) & ".png"), Imaging.ImageFormat.Png)
                End Using
            Next
        End If
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Using bmp As Bitmap = m_Doc.RenderPage(m_PrintIdx)
            Dim r As Rectangle = e.MarginBounds
            ' Takes the smaller of the two ratios, so the page fits inside the margins and keeps
            ' its aspect ratio. For a 1300×1800 bitmap in 650×900 margins, both ratios are 0.5 and
            ' the page is drawn at 650×900 from the top-left margin corner.
            Dim scale As Double = Math.Min(r.Width / bmp.Width, r.Height / bmp.Height)
            e.Graphics.DrawImage(bmp, r.Left, r.Top, CInt(bmp.Width * scale), CInt(bmp.Height * scale))
        End Using
        m_PrintIdx += 1
        ' Keeps the print job asking for pages until every page index up to PageCount−1 has been
        ' drawn once.
        e.HasMorePages = m_PrintIdx < PageCount
    End Sub

    ''' <summary>帳票をエクセルファイルとして PI_FilePath に出力する</summary>
    Public Sub ExcelOutDirect()
        ' Nothing is written when there is no document or the document has no file behind it.
        ' Otherwise the document's own file is copied, replacing any file already at the target
        ' path.
        If m_Doc Is Nothing OrElse m_Doc.FilePath Is Nothing Then Exit Sub
        Dim path As String = LocalPath(m_FilePath)
        Dim dir As String = IO.Path.GetDirectoryName(path)
        ' GetDirectoryName returns "" for a bare file name, so no directory is created in that
        ' case.
        If dir <> "" Then IO.Directory.CreateDirectory(dir)
        IO.File.Copy(m_Doc.FilePath, path, True)
    End Sub

    Private Shared Function LocalPath(PI_Path As String) As String
        ' Backslash-separated paths are converted to the running platform's separator; on Windows
        ' this leaves the path unchanged.
        Return PI_Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    ' 親画面 (無ければ画面) の中央に出し、画面からはみ出す分は画面の内へ寄せる (印刷・閉じるに手が届くように)
    Protected Overrides Sub OnLoad(e As EventArgs)
        Dim rcScr As Rectangle = Screen.FromControl(Me).WorkingArea
        Dim rcOwn As Rectangle = If(Owner Is Nothing, rcScr, Owner.Bounds)
        ' Min keeps the right and bottom edges on screen, and the outer Max keeps the left and top
        ' edges on screen, winning when the form is larger than the working area. Example: with a
        ' 1920-wide area and an owner at Left 1500, Width 800, the centred x is 1500 + (800−900)\2
        ' = 1450, which is clamped to 1920−900 = 1020.
        Location = New Point(Math.Max(rcScr.Left, Math.Min(rcOwn.Left + (rcOwn.Width - Width) \ 2, rcScr.Right - Width)),
                             Math.Max(rcScr.Top, Math.Min(rcOwn.Top + (rcOwn.Height - Height) \ 2, rcScr.Bottom - Height)))
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        If picPage.Image IsNot Nothing Then picPage.Image.Dispose()
        MyBase.OnFormClosed(e)
    End Sub
End Class
