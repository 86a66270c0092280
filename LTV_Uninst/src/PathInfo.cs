namespace LTV_Uninst
{
	/// <summary>
	/// The per-user folders of the viewer, the same as LTV_Start's PathInfo.
	/// </summary>
	static class PathInfo
	{
		// 個人用フォルダ（ローカル アプリケーション データ）\LTV
		public static string g_MF_Path;
		// ビューアーのコピー先
		public static string HOME_PATH;

		public static void InitPathName()
		{
			g_MF_Path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\\LTV";
			HOME_PATH = g_MF_Path + "\\LiveTrimViewer";
		}

		/// <summary>The folder that holds LiveTrimViewer.exe.</summary>
		public static string EXE_PATH()
		{
			return HOME_PATH;
		}

		public static string IMG_PATH()
		{
			return EXE_PATH() + "\\img";
		}
	}
}
