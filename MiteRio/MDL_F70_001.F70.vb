''' <summary>
''' コード変更 (F70) の画面と共有する値: 変更するコードの組、変更日時、処理中画面。
''' </summary>
Partial Module MDL_F70_001

    Public m_ChgList As New List(Of ChgInfo)                    '変更するコード (旧・新・親)
    Public m_ChgList_HinBnr As New List(Of ChgInfo_HinBnr)      '変更する商品分類コード
    Public m_chgTime As String = ""                             '変更日時 (履歴の備考１、"yyyy/MM/dd HH:mm:ss")
    Public m_frmSyori As FRM_COM09_001                          '処理中画面

End Module
