''' <summary>
''' マスタインポート (F01) の共通: 取込む列の項目ID、ファイルの得意先コード、登録・更新件数、処理中画面。
''' </summary>
Public Module MDL_F01_Main

    Public m_arrID As New List(Of Integer)          'ファイルの列ごとの項目ID (0 は得意先コード)
    Public m_arrCd As New List(Of String)           'ファイルにある得意先コード
    Public m_insCnt As Integer                      '登録件数
    Public m_updCnt As Integer                      '更新件数
    Public m_frmSyori As FRM_COM09_001              '処理中画面

End Module
