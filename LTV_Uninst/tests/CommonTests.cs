/*
 * Checks Common's argument parsers, quote trimming, file helpers and password encoding directly,
 * without starting the program; each test calls the static methods with fixed inputs and compares
 * the results.
 */
using System.IO;
using Xunit;

namespace LTV_Uninst.Tests
{
	public class CommonTests
	{
		[Fact]
		public void ChkParamTakesTheOptionAndQuotesTheLastParameter()
		{
			// The same ref variables are reused across calls, so each assertion checks only what
			// the call just before it wrote.
			string opt = null, param = null;
			Assert.False(Common.ChkParam(new[] { "exe" }, ref opt, ref param));
			Assert.True(Common.ChkParam(new[] { "exe", "/U" }, ref opt, ref param));
			Assert.Equal(("/U", ""), (opt, param));
			Assert.True(Common.ChkParam(new[] { "exe", "/U", "a b" }, ref opt, ref param));
			Assert.Equal("\"a b\"", param);
			// With four entries the first parameter stays bare and only the last one is quoted.
			Assert.True(Common.ChkParam(new[] { "exe", "/U", "a", "b c" }, ref opt, ref param));
			Assert.Equal("a \"b c\"", param);
			Assert.False(Common.ChkParam(new[] { "exe", "/U", "a", "b", "c" }, ref opt, ref param));
		}

		[Fact]
		public void ChkParam_MUARKeepsSlashAndQuotedParametersAndQuotesOthers()
		{
			bool show = false;
			string exe = null, param = null;
			// Two entries are too few: the launcher needs at least a show flag and an executable
			// name.
			Assert.False(Common.ChkParam_MUAR(new[] { "exe", "0" }, ref show, ref exe, ref param));
			Assert.True(Common.ChkParam_MUAR(new[] { "exe", "0", "app.exe" }, ref show, ref exe, ref param));
			Assert.Equal((false, "app.exe", ""), (show, exe, param));
			Assert.True(Common.ChkParam_MUAR(new[] { "exe", "1", "app.exe", "/ST" }, ref show, ref exe, ref param));
			Assert.Equal((true, "/ST"), (show, param));
			Assert.True(Common.ChkParam_MUAR(new[] { "exe", "1", "app.exe", "a b" }, ref show, ref exe, ref param));
			Assert.Equal("\"a b\"", param);
			Assert.True(Common.ChkParam_MUAR(new[] { "exe", "1", "app.exe", "/ST", "a b" }, ref show, ref exe, ref param));
			Assert.Equal("/ST \"a b\"", param);
			// A parameter that already starts with a quote is passed unchanged, not wrapped again.
			Assert.True(Common.ChkParam_MUAR(new[] { "exe", "1", "app.exe", "/ST", "\"a\"" }, ref show, ref exe, ref param));
			Assert.Equal("/ST \"a\"", param);
			Assert.False(Common.ChkParam_MUAR(new[] { "exe", "1", "app.exe", "a", "b", "c" }, ref show, ref exe, ref param));
		}

		[Fact]
		public void TrimDQRemovesTheOuterQuotes()
		{
			// Only the first and last quote are removed; the inner pair survives.
			Assert.Equal("a \"b\" c", Common.TrimDQ("\"a \"b\" c\""));
			Assert.Equal("abc", Common.TrimDQ("abc"));
		}

		[Fact]
		public void CopyAndDeleteReportSuccessAndAMissingFile()
		{
			string src = Path.GetTempFileName(), dst = src + ".copy";
			Assert.True(Common.LtvCopyFileEasy(src, dst, false));
			Assert.True(File.Exists(dst));
			Assert.True(Common.LtvDeleteFileEasy(dst));
			Assert.False(File.Exists(dst));
			// After the delete, copying the missing file fails even with overwrite set, and
			// deleting it again returns false.
			Assert.False(Common.LtvCopyFileEasy(dst, src, true));
			Assert.False(Common.LtvDeleteFileEasy(dst));
			File.Delete(src);
		}

		[Fact]
		public void EncPassWdEncodesThePasswordWithTheSerial()
		{
			// The same serial, password and expected string as the launcher's test of its EncPassWd.
			Assert.Equal("52d215cc5Vm7303ax", Common.EncPassWd("secret12", "3A89F16451CC8A343BAC"));
			// This serial has 19 characters, one short of 20, so encoding returns an empty string.
			Assert.Equal("", Common.EncPassWd("secret12", "A73DA4DDA69AD8F21B7"));
		}
	}
}
