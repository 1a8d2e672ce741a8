''' <summary>
''' データ出力の列と並び (出力する画面が設定し、出力データの SQL を作る側が読む)。
''' </summary>
Public Module FK12

    Public Structure gtypFK12_ColSelect
        Public SqlColNm As String       'SELECT に書く列 ("H.MIT_NO" など)
    End Structure

    Public gusrFK12_ColSelect() As gtypFK12_ColSelect = {}
    Public gintFK12_SortCol() As String = {"", "", ""}        '並びの列 (0～2、"" は指定なし)
    Public gstrFK12_SortType() As String = {"", "", ""}       '"ASC" / "DESC"

End Module
