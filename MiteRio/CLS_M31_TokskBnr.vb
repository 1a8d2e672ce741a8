''' <summary>
''' 得意先分類マスタ (M31_TOKSK_BNR)。
''' </summary>
Public Class CLS_M31_TokskBnr

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

End Class
