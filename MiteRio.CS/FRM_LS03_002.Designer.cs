namespace MiteRio
{
	public partial class FRM_LS03_002 : System.Windows.Forms.Form
	{
		private void InitChildCtrlAllowDrop(params System.Windows.Forms.Control[] PI_Container)
		{
			var loopTo = unchecked(PI_Container.Length) - 1;
			for (int i = 0; i <= loopTo; i++)
			{
				foreach (System.Windows.Forms.Control ctrl in PI_Container[i].Controls)
				{
					var matchExpression = true;
					if (matchExpression == (object) ctrl is Ctl_GcColorText)
					{
						if (((Ctl_GcColorText) ctrl).SideButtons.Count > 0 && ((Ctl_GcColorText) ctrl).SideButtons[0].Visible != GrapeCity.Win.Editors.ButtonVisibility.NotShown)
						{
							((Ctl_GcColorText) ctrl).DropDown.AllowDrop = true;
						}
					}
					else if (matchExpression == (object) ctrl is System.Windows.Forms.Panel || matchExpression == (object) ctrl is System.Windows.Forms.GroupBox)
					{
						if (ctrl.HasChildren == true)
						{
							InitChildCtrlAllowDrop(ctrl);
						}
					}
				}
			}
		}

        private enum enmTab
		{
			General = 0,
			Koumoku = 1,
			Kihon = 2,
			Meisai = 3,
			Sonota = 4,
			Insatu = 5
		};

	}
	
}
