namespace MiteRio
{
    /// <summary>運用設定 (program C15): the screen that the designer builds.</summary>
    public partial class FRM_C15_001 : FRM_COM01_001
    {
        public FRM_C15_001()
        {
            InitializeComponent();
        }
    }
}
