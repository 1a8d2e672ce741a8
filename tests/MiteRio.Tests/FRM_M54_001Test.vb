Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

' 得意先別商品単価の画面 (M54、009 CLS_M54_TokskTnk を使う)
Public Class FRM_M54_001Test
    Implements IDisposable

    ''' <summary>
    ''' Created and shown in the constructor for each fact, with its code fields preset, and
    ''' disposed in Dispose.
    ''' </summary>
    Private ReadOnly frm As FRM_M54_001
    Private ReadOnly msgs As New List(Of String)
    Private WithEvents tmr As New Timer With {.Interval = 50}

    Public Sub New()
        Db.Start()
        Db.Exec("DELETE FROM M54_TOKSK_HIN_TNK WHERE TOKSK_CD = 'T54M'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'T54M%'")
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'T54M'")
        ' The rate fields are 85 for sales and 90 for rental. The listing test expects sales price
        ' 1 (1200) × 85% = 1020 and rental standard (500) × 90% = 450.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM, TKA_SYURUI, TKA_KAKE_RATE, TKA_SYURUI_RENT, TKA_KAKE_RATE_RENT, KNG_HSU_FL) " &
                "VALUES (@p0, 'T54M', '丸山', 1, 85, 0, 90, 0)", gstrKaiCd)
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_RM, HURI_TNK_NUKI, URI_TNK1_NUKI, HURI_TNK_NUKI_RENT) VALUES " &
                "(@p0, 'T54M1', '単管', 1000, 1200, 500), (@p0, 'T54M2', 'クランプ', 300, 333, 100), (@p0, 'T54M3', '足場板', 2000, 2100, 700)", gstrKaiCd)
        ' CNTER is the row counter. The tests expect a save to raise it by one (950/2 becomes
        ' 900/3, then 880/4) and a new row to start at 0.
        Db.Exec("INSERT INTO M54_TOKSK_HIN_TNK (KAISYA_CD, TOKSK_CD, HIN_CD, URI_TNK_NUKI, TRK_YMD, MNT_YMD, CNTER) VALUES " &
                "(@p0, 'T54M', 'T54M1', 950, '2026/12/01 09:00:00', '2026/12/01 09:00:00', 2), (@p0, 'T54M', 'T54M2', 280, '2026/12/01 09:00:00', '2026/12/01 09:00:00', 0)", gstrKaiCd)
        ' Unit-price display precision is set before the form is created.
        gKetaTANKA_SYOSU_DISP = 2
        frm = New FRM_M54_001
        frm.Show()
        frm.txtTokskCd.Text = "T54M"
        ' The product range T54M..T54M9 covers T54M1 to T54M3.
        frm.txtHinCd1.Text = "T54M"
        frm.txtHinCd2.Text = "T54M9"
        tmr.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped before the form is disposed so no tick runs against a closing form.
        tmr.Stop()
        frm.Dispose()
    End Sub

    ' メッセージボックスは本文を記録して OK で閉じる
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' The message-box type is resolved from the Windows Forms assembly. Setting DialogResult
        ' on a modal form closes it and ends its modal loop.
        Dim t As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType() Is t Then
                msgs.Add(CStr(t.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Private ReadOnly Property Sht As SheetView
        Get
            Return frm.spdTnk.ActiveSheet
        End Get
    End Property

    ' 一覧の単価セルをクリックして単価を入れ、Enter で確定する
    Private Sub Input(ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Val As Decimal)
        ' Clicks 2 pixels inside the top-left corner of the cell in viewport (0, 0). The protected
        ' mouse handlers are called by reflection to simulate the click.
        Dim rc As Drawing.Rectangle = frm.spdTnk.GetCellRectangle(0, 0, PI_Row, PI_Col)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, rc.X + 2, rc.Y + 2, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.spdTnk, {e})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.spdTnk, {e})
        ' The click is expected to open the txtTanka editor; Enter in that editor commits the
        ' value.
        Assert.True(frm.txtTanka.Visible)
        frm.txtTanka.Value = PI_Val
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.txtTanka, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>
    ''' Reads the saved rows back as "code=price/counter" in code order, for example "T54M1=950/2".
    ''' </summary>
    Private Function Prices() As String
        Dim ds As New DataSet
        gcnnMain.ExecuteAdapter("SELECT HIN_CD, URI_TNK_NUKI, CNTER FROM M54_TOKSK_HIN_TNK WHERE TOKSK_CD = 'T54M' ORDER BY HIN_CD", ds, "")
        Return String.Join(" ", ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "=" & CDec(r(1)).ToString("0") & "/" & r(2).ToString))
    End Function

    <Fact>
    Public Sub ListsCustomerPricesWithListPricesByItsTypeAndRate()
        frm.btnF10.PerformClick()
        Assert.Equal(2, Sht.RowCount)
        Assert.Equal("T54M1", Sht.Cells(0, 1).Text)
        Assert.Equal(950D, CDec(Sht.Cells(0, 4).Value))
        Assert.Equal(1020D, CDec(Sht.Cells(0, 5).Value))          ' 売上単価1 1200 x 85%
        Assert.Equal(450D, CDec(Sht.Cells(0, 7).Value))           ' ﾚﾝﾀﾙ 標準 500 x 90%
        Assert.Equal("丸山", frm.lblTokskRm.Text)
        frm.chkUseKakeRate.Checked = False
        frm.btnF10.PerformClick()
        Assert.Equal(1200D, CDec(Sht.Cells(0, 5).Value))          ' 掛率を使わない
        Assert.Empty(msgs)
    End Sub

    <Fact>
    Public Sub AddsAPriceForAProduct()
        frm.chkAllHin.Checked = True
        frm.btnF10.PerformClick()
        Assert.Equal("T54M3", Sht.Cells(2, 1).Text)
        Assert.Equal("", Sht.Cells(2, 14).Text)             ' まだ単価が無い
        ' Column 4 of row 2 is the customer price of T54M3, which has no price row yet.
        Input(2, 4, 1700D)
        frm.btnF5.PerformClick()
        Assert.Empty(msgs)
        Assert.Equal("T54M1=950/2 T54M2=280/0 T54M3=1700/0", Prices())
        Assert.Equal("0", Sht.Cells(2, 14).Text)            ' 読み直した
    End Sub

    <Fact>
    Public Sub ChangesAPrice()
        frm.btnF10.PerformClick()
        Input(0, 4, 900D)
        frm.btnF5.PerformClick()
        Assert.Equal("T54M1=900/3 T54M2=280/0", Prices())
        Input(0, 4, 880D)           ' 読み直しても現在セルのまま: クリックで入力欄が開く
        frm.btnF5.PerformClick()
        Assert.Equal("T54M1=880/4 T54M2=280/0", Prices())
    End Sub

    <Fact>
    Public Sub DeletesAPrice()
        frm.btnF10.PerformClick()
        ' Checking column 0 of row 1 marks T54M2 for deletion on save.
        Sht.Cells(1, 0).Value = True
        frm.btnF5.PerformClick()
        Assert.Equal("T54M1=950/2", Prices())
    End Sub

    <Fact>
    Public Sub RowChangedMeanwhileAnswersWithCounterAndSavesNothing()
        frm.btnF10.PerformClick()
        Input(0, 4, 900D)
        Input(1, 4, 250D)
        ' Raises T54M2's counter behind the form. The save is then refused with a message, and the
        ' T54M1 edit is not kept either: it stays 950/2.
        Db.Exec("UPDATE M54_TOKSK_HIN_TNK SET CNTER = CNTER + 1 WHERE TOKSK_CD = 'T54M' AND HIN_CD = 'T54M2'")
        frm.btnF5.PerformClick()
        Assert.Equal({"他の端末または他の処理から更新処理が行われています。(得意先商品単価マスタ　得意先コード[T54M]、商品コード[T54M2])"}, msgs)
        Assert.Equal("T54M1=950/2 T54M2=280/1", Prices())
    End Sub

End Class
