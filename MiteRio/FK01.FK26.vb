' 業務共通: 戻り値の定数と一覧の行の色
Partial Public Module FK01

    Public Const C_ERR_NONE As Integer = 0          '正常
    Public Const C_ERR_MINUS As Integer = -255      'エラー

    Public ReadOnly gcolorGokeiBack As Color = Color.FromArgb(255, 255, 204)   '合計行

End Module
