namespace LTV_Uninst
{
	/// <summary>
	/// The uninstaller's main form: removes the per-user copy of the viewer that LTV_Start
	/// makes on first start, then closes.
	/// </summary>
	class frmUninst : System.Windows.Forms.Form
	{
		public frmUninst()
		{
			this.Name = "frmUninst";
			this.Text = "LiveTrimViewer for IE - Uninstall";
			this.Load += new System.EventHandler(this.frmUninst_Load);
		}

		private void frmUninst_Load(object sender, System.EventArgs e)
		{
			PathInfo.InitPathName();
			if (System.IO.Directory.Exists(PathInfo.HOME_PATH))
			{
				System.IO.Directory.Delete(PathInfo.HOME_PATH, true);
			}
			this.Close();
		}
	}
}
