/*
 * Sets the dialog caption, centres it over its parent window and runs InitChildCtrlAllowDrop on
 * the form and its children when the form is constructed.
 */
namespace MiteRio
{
    /// <summary>LS03 の詳細設定ダイアログ (part 003 は部品のみ): 開くときにサイドボタン付きテキストのドロップダウンを許可する。</summary>
    public partial class FRM_LS03_002
    {
        public FRM_LS03_002()
        {
            Text = "詳細設定";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            InitChildCtrlAllowDrop(this);
        }
    }
}
