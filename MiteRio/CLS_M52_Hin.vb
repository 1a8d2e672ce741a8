''' <summary>
''' 商品マスタ (M52_HIN)。会社コード gstrKaiCd の範囲。戻り値は 0:正常、負:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M52_Hin

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then Throw New Exception("CLS_M52_Hin初期化エラー  PI_Com01がNothingです")
        m_Com01 = PI_Com01
    End Sub

    ' 大文字・小文字だけが違う同じコードの商品があれば -100
    Public Function CheckCd_Lower(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim ds As New DataSet
        Select Case m_Com01.ExecuteAdapter("SELECT HIN_CD FROM M52_HIN WHERE lower(HIN_CD) = lower(@p1) AND HIN_CD <> @p1 AND KAISYA_CD = @p0", ds, "", gstrKaiCd, PI_Cd)
            Case Com01Def.Com01Err.Inv
                Return 0
            Case Com01Def.Com01Err.Ok
                PO_ErrMsg = "大文字・小文字違いの同じコード[" & PI_Cd & "]が登録済みです。"
                Return -100
            Case Else
                PO_ErrMsg = "商品マスタのチェックに失敗しました。(商品コード[" & PI_Cd & "])"
                Return -255
        End Select
    End Function

End Class
