/*
 * Runs the built uninstaller as a separate process to check which folders it removes, and calls
 * the shortcut builder in-process with its data folder redirected to a temporary directory.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace LTV_Uninst.Tests
{
	public class UninstTests
	{
		/// <summary>Runs LTVUninst.exe under mono with HOME at home, as a user starts it.</summary>
		private static int RunUninstaller(string home)
		{
			var psi = new ProcessStartInfo("mono", "LTVUninst.exe") { WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, UseShellExecute = false };
			// With XDG_DATA_HOME removed, Mono resolves local application data under HOME's
			// .local/share, so the uninstaller's LTV folder lands inside the temporary home.
			psi.EnvironmentVariables["HOME"] = home;
			psi.EnvironmentVariables.Remove("XDG_DATA_HOME");
			using (var process = Process.Start(psi))
			{
				Assert.True(process.WaitForExit(60000));
				return process.ExitCode;
			}
		}

		[Fact]
		public void UninstallRemovesThePerUserCopyAndLeavesTheRest()
		{
			string home = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			string mfPath = Path.Combine(home, ".local", "share", "LTV");
			Directory.CreateDirectory(Path.Combine(mfPath, "LiveTrimViewer", "img"));
			File.WriteAllText(Path.Combine(mfPath, "LiveTrimViewer", "LiveTrimViewer.exe"), "");
			// This sibling file in the LTV folder must survive, since only the LiveTrimViewer
			// subfolder is deleted.
			File.WriteAllText(Path.Combine(mfPath, "other.txt"), "");

			Assert.Equal(0, RunUninstaller(home));
			Assert.False(Directory.Exists(Path.Combine(mfPath, "LiveTrimViewer")));
			Assert.Equal(new[] { Path.Combine(mfPath, "other.txt") }, Directory.GetFileSystemEntries(mfPath));

			// A second run finds no viewer folder, skips the delete and still exits with 0.
			Assert.Equal(0, RunUninstaller(home));
			Assert.Equal(new[] { Path.Combine(mfPath, "other.txt") }, Directory.GetFileSystemEntries(mfPath));
			Directory.Delete(home, true);
		}

		[Fact]
		public void MakeLinkFileLeavesTwoShortcutsToTheViewer()
		{
			string dataHome = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			string savedDataHome = Environment.GetEnvironmentVariable("XDG_DATA_HOME");
			// The variable is set before InitPathName so the computed paths point into the
			// temporary folder; the finally block restores the old value.
			Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome);
			try
			{
				PathInfo.InitPathName();
				// The folder must exist before Save, since writing the lines does not create
				// directories.
				Directory.CreateDirectory(PathInfo.EXE_PATH());

				Common.MakeLinkFile_and_SetTaskBar();

				string viewer = "TargetPath=" + PathInfo.EXE_PATH() + "\\LiveTrimViewer.exe";
				string[] link = File.ReadAllLines(PathInfo.EXE_PATH() + "\\LiveTrimViewer for IE.lnk");
				string[] autoTrim = File.ReadAllLines(PathInfo.EXE_PATH() + "\\LTV_AutoTrim.lnk");
				// Save writes TargetPath and then Arguments first, so the first two lines tell the
				// two shortcuts apart.
				Assert.Equal(new[] { viewer, "Arguments=" }, link.Take(2));
				Assert.Equal(new[] { viewer, "Arguments=/AutoTrim" }, autoTrim.Take(2));
			}
			finally
			{
				Environment.SetEnvironmentVariable("XDG_DATA_HOME", savedDataHome);
				Directory.Delete(dataHome, true);
			}
		}
	}
}
