''' <summary>
''' 消費税率 (課税区分マスタ M01_KAZEI_HD と税率 M01_KAZEI_BD)。
''' </summary>
Public Module FK14

    ' 課税区分ごとの税率の表 (KAZEI, TEKIYO_YMD, ZEIRIT) を読む
    Public Function FK14_ReadKazei(ByRef PO_Kazei As DataTable, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim ds As New DataSet
        ' All rates of every tax class are loaded, joined through ZEIRIT_KBN.
        If gcnnMain.ExecuteAdapter("SELECT H.KAZEI, B.TEKIYO_YMD, B.ZEIRIT FROM M01_KAZEI_HD AS H " &
                                   "INNER JOIN M01_KAZEI_BD AS B ON B.ZEIRIT_KBN = H.ZEIRIT_KBN", ds, "KAZEI") < 0 Then
            PO_ErrMsg = "課税区分マスタの読み込みに失敗しました。"
            Return -255
        End If
        PO_Kazei = ds.Tables(0)
        Return 0
    End Function

    ' 課税区分 PI_KazeiCd の PI_Ymd 時点の税率 (適用開始日が PI_Ymd 以前で最新のもの。無ければ 0)
    Public Function FK14_GetZeirit(ByVal PI_Kazei As DataTable, ByVal PI_KazeiCd As String, ByVal PI_Ymd As String) As Integer
        Dim intZeirit As Integer = 0
        Dim strTekiyo As String = ""
        ' Slashes are removed so PI_Ymd compares as text in the same form as TEKIYO_YMD.
        Dim strYmd As String = PI_Ymd.Replace("/", "")
        For Each dr As DataRow In PI_Kazei.Rows
            Dim s As String = CStr(dr("TEKIYO_YMD"))
            ' The latest start not after PI_Ymd wins: with starts A < B both not after the date,
            ' B's rate is kept; later starts are skipped. No row gives 0.
            If CStr(dr("KAZEI")).Trim() = PI_KazeiCd.Trim() AndAlso s <= strYmd AndAlso s > strTekiyo Then
                strTekiyo = s
                intZeirit = CInt(dr("ZEIRIT"))
            End If
        Next
        Return intZeirit
    End Function

End Module
