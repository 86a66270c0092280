// Stand-in for the Windows Script Host's WScript.Shell, a COM class that is not here: only
// CreateShortcut, which Common.MakeLinkFile_and_SetTaskBar calls. A shortcut is saved as
// "Name=value" lines of its properties in place of a Windows .lnk file.
namespace LTV_Uninst
{
	[System.Runtime.InteropServices.ProgId("WScript.Shell")]
	public class WshShell
	{
		public WshShortcut CreateShortcut(string path)
		{
			return new WshShortcut { FullName = path };
		}
	}

	public class WshShortcut
	{
		public string FullName;
		public string TargetPath;
		public string Arguments;
		public string IconLocation;
		public string WorkingDirectory;
		public int WindowStyle;
		public string Description;

		public void Save()
		{
			System.IO.File.WriteAllLines(FullName, new[] {
				"TargetPath=" + TargetPath, "Arguments=" + Arguments, "IconLocation=" + IconLocation,
				"WorkingDirectory=" + WorkingDirectory, "WindowStyle=" + WindowStyle, "Description=" + Description });
		}
	}
}
