/*
 * Holds static helpers that encode a password against a serial number, build two fixed strings,
 * parse command-line arguments, strip double quotes, copy and delete files, and write two Windows
 * shortcut files. EncPassWd reads hex digits from fixed positions of the serial and uses them as
 * positions and shift amounts for repeated ShiftChar calls, whose one-character pieces it joins
 * into the result. The file helpers turn any exception into a false result. The methods take their
 * input only from parameters, locals and PathInfo, and none of them read or write the public
 * static fields.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace LTV_Uninst
{
	static class Common
	{
		public static string g_varCrSerialNum;
		public static string gPW;
		
		//  DEFINE
		public const string g_OPEN_USER_NAME = "OpenUser";
		public const string g_OPEN_USER_PW = "YOUR_PASSWORD_HERE";

		public const string g_FK_USER_NAME = "Valnotia";
		public const string g_FK_USER_PW = "YOUR_PASSWORD_HERE";
		
		
		/// <summary>
		/// Builds the returned string by joining literal fragments, characters picked by 1-based
		/// position from xx and zz, and characters computed from character codes, so changing any
		/// literal, position or offset here changes the result.
		/// </summary>
		public static System.Object Getmpw()
		{
			int LL;
			string zz;
			string xx;
			System.Object mpw = "PLACEHOLDER_SECRET";
			xx = ":okjk3i90fdsall?.,ck][@ww@s]dl!#UH$LS)()";
			zz = "yY0K";
			LL = Strings.Asc("A") + 10;
			mpw = "q" + ("12Dl" + "A") + (Strings.Chr(LL + 10) + "P" + "X") + Strings.Mid(xx, 12, 1) + Strings.Chr(Strings.Asc(Strings.Mid(zz, 3, 1)) + 7) + Strings.Mid(zz, 3, 1) + "N";
			return mpw;
		}
		
		/// <summary>
		/// Uses the same assembly technique as Getmpw with different fragments; after xx is set to
		/// zz, each later Mid(xx, …) call reads from zz, and Mid past its four characters gives an
		/// empty string.
		/// </summary>
		public static System.Object Getmpw2()
		{
			int LL;
			string zz = "yY0K";
			string xx;
			System.Object mpw = "PLACEHOLDER_SECRET";
			xx = ":okjk3i90fdsall?.,ck][@ww@s]dl!#UH$LS)()";
			mpw = Strings.Mid(xx, 3, 1);
			xx = zz;
			mpw = Strings.Mid(xx, 3, 1);
			LL = Strings.Asc("Q") + 10;
			mpw = "q" + "Q" + ("Z" + mpw + '5' + 'D' + "b") + "Q" + (Strings.Chr(LL + 8) + "x") + Strings.Mid(xx, 12, 1) + Strings.Chr(Strings.Asc(Strings.Mid(zz, 3, 1)) + 4) + ("T" + Strings.Mid(zz, 3, 1) + "N" + Strings.Mid(xx, 1, 1) + 'N' + "t");
			return mpw;
		}
		
		//*******************************
		//
		//概要：パスワード変換
		//　　　暗号化したパスワードを返す
		//
		//引数： strPassWd      パスワード
		//        strSer         シリアル番号
		//
		//戻り値： String            変換後のパスワード
		//
		//更新日：　新規　2004/08/31
		//         
		//*******************************
		//        
		public static string EncPassWd(string strPassWd, string strSer)
		{
									   
			// Each array holds four values taken from one run of four hex digits of the serial, so
			// every entry lies between 1 and 16 except Lock1.
			int[] Index1 = new int [4];
			int[] Lock1 = new int [4];
			int[] Lock2 = new int [4];
			int[] Key1 = new int [4];
			string sRet;
			
			// A serial of fewer than 20 characters, including an empty string, gives an empty
			// result before any digit is parsed.
			if(! (Strings.Len(strSer) >= 20))
			{
				return "";
			}
			
			int i;
			
			for(i = 0; i <= 3; i++)
			{
				// Each hex digit becomes 1 to 16, e.g. serial digit '7' at position 17 gives
				// Index1[0] = 8; a non-hex character throws here.
				Index1[i] = Conversions.ToInteger("&H" + Strings.Mid(strSer, 17 + i, 1)) + 1;
				// Lock1 is always 1, 2 or 3: the sum of two parities plus one.
				Lock1[i] = Conversions.ToInteger("&H" + Strings.Mid(strSer, 1 + i, 1)) % 2 + Index1[i] % 2 + 1;
				// Lock2 reads positions 3 to 6, which overlap Lock1's positions 3 and 4, and Key1
				// reads positions 9 to 12, so serial positions 7, 8 and 13 to 16 never affect the
				// result.
				Lock2[i] = Conversions.ToInteger("&H" + Strings.Mid(strSer, 3 + i, 1)) + 1;
				Key1[i] = Conversions.ToInteger("&H" + Strings.Mid(strSer, 9 + i, 1)) + 1;
			}
			
		   // Index1[1] ranges 1 to 16, so the remainder is always 0, 1 or 2 and the default branch
		   // never runs.
		   switch(Index1[1] % 3)
		   {
			   // For example, a serial with 'A' at position 18 gives Index1[1] = 11 and 11 % 3 =
			   // 2, which selects case 2.
			   case 0 : 
				   // Pieces are concatenated in a fixed order, so reordering calls or swapping
				   // their arguments changes the output for every serial; a password shorter than
				   // a requested position yields "l" for that piece.
				   sRet = ShiftChar(strSer, Index1[1], Lock2[0]) + ShiftChar(strPassWd, Lock1[0], Lock1[2]) + ShiftChar(strPassWd, Lock1[3], Lock1[3]) + ShiftChar(strSer, Index1[3], Index1[2]);
				   sRet = ShiftChar(strSer, Key1[0], Index1[0]) + sRet + ShiftChar(strPassWd, Lock2[3], Key1[0]) + ShiftChar(strSer, Lock1[2], Lock1[3]) + ShiftChar(strSer, Index1[1], Lock1[1]) + ShiftChar(strPassWd, Lock1[3], Lock2[2]) + ShiftChar(strPassWd, Lock1[2], Index1[0]) + ShiftChar(strPassWd, Index1[2], Lock2[3]) + ShiftChar(strSer, Index1[3], Lock2[3]) + ShiftChar(strSer, Lock2[2], Index1[1]) + ShiftChar(strSer, Key1[1], Key1[3]);
				   break;
			   case 1 : 
				   sRet = ShiftChar(strSer, Index1[2], Lock2[0]) + ShiftChar(strPassWd, Index1[0], Lock1[2]) + ShiftChar(strPassWd, Lock1[3], Lock1[3]) + ShiftChar(strSer, Index1[3], Index1[2]);
				   sRet = ShiftChar(strSer, Key1[0], Index1[0]) + ShiftChar(strPassWd, Lock1[3], Key1[0]) + ShiftChar(strSer, Lock1[2], Lock1[1]) + sRet + ShiftChar(strSer, Index1[1], Lock1[1]) + ShiftChar(strPassWd, Lock1[2], Lock2[3]) + ShiftChar(strSer, Index1[3], Lock2[3]) + ShiftChar(strSer, Lock2[2], Index1[1]) + ShiftChar(strPassWd, Lock1[3], Lock2[2]) + ShiftChar(strPassWd, Lock1[1], Index1[0]);
				   break;
			   case 2 : 
				   sRet = ShiftChar(strSer, Index1[1], Lock2[0]) + ShiftChar(strPassWd, Index1[0], Lock1[2]) + ShiftChar(strPassWd, Lock2[3], Lock1[3]) + ShiftChar(strSer, Index1[3], Index1[2]);
				   sRet = ShiftChar(strPassWd, Index1[3], Key1[0]) + ShiftChar(strSer, Key1[3], Index1[3]) + ShiftChar(strSer, Key1[2], Lock1[3]) + ShiftChar(strSer, Index1[1], Lock1[1]) + ShiftChar(strPassWd, Lock1[3], Index1[3]) + ShiftChar(strPassWd, Index1[1], Index1[2]) + sRet + ShiftChar(strPassWd, Lock1[2], Lock2[3]) + ShiftChar(strSer, Index1[3], Lock2[0]);
				   break;
			   default: 
				   sRet = "";
			break;
		   }
		   
			return sRet;
		}
		
		//*******************************
		//
		//概要：変換用関数
		//　　　暗号化したパスワードを返す
		//
		//引数： strCode        パスワード
		//        nPos         作成場所
		//        nShift       コード
		//
		//戻り値： String            変換後のデータ
		//
		//*******************************
		//        
		public static string ShiftChar(string strCode, int nPos, int nShift)
		{
			
			// ShiftChar never throws to the caller: any failure, such as a position past the end of
			// strCode, yields "l".
			Information.Err().Clear();
			int c1, c2;
			string sRet;
			
			try
			{
				// nPos is 1-based like Mid; nShift comes from the arrays above, so it lies between
				// 1 and 16.
				c1 = Strings.Asc(Strings.Mid(strCode, nPos, 1));
				c2 = c1 + nShift;
				
				// Shifts the character up by nShift, e.g. 'a' (0x61) with nShift = 3 gives 'd'; if that
				// leaves 0-9 or A-z it tries shifting down instead.
				if(((0x30 <= c2) && (c2 <= 0x39)) || ((0x41 <= c2) && (c2 <= 0x7a)))
				{
					//異なる文字だ
					sRet = Strings.Chr(c2).ToString();
				}
				else
				{
					c2 = c1 - nShift;
					if(((0x30 <= c2) && (c2 <= 0x39)) || ((0x41 <= c2) && (c2 <= 0x7a)))
					{
						sRet = Strings.Chr(c2).ToString();
					}
					else
					{
						// When both shifts miss the allowed ranges, the code itself becomes
						// digits: a space (0x20) with nShift = 1 gives 0x21 up and 0x1F down, both
						// outside, so the result is "35".
						sRet = (c1 + 3).ToString();
					}
				}
				
				// Comparisons are ordinal, so a digit string such as "35" passes as lying between
				// "0" and "9"; characters from the A-z range that fall between Z and a, e.g. '['
				// (0x5B), fail and become "l".
				if(!(Operators.CompareString(sRet, "0", false) >= 0  &  Operators.CompareString(sRet, "9", false) <= 0  |  Operators.CompareString(sRet, "A", false) >= 0  &  Operators.CompareString(sRet, "Z", false) <= 0  |  Operators.CompareString(sRet, "a", false) >= 0  &  Operators.CompareString(sRet, "z", false) <= 0))
				{
					sRet = "l";
				}
			}
			catch (System.Exception)
			{
				sRet = "l";
				Information.Err().Clear();
			}
			
			return sRet;
		}
		
		//*******************************
		//
		//概要：指定文字の削除
		//引数： strSrc      文字列
		//戻り値： String      変換後の文字列
		//更新日：　2004/08/31
		//*******************************
		public static string TrimDQ(string strSrc)
		{
			string sRet = strSrc;
			// An empty string throws here, since index 0 does not exist; a null string also
			// throws.
			if(Strings.Asc(sRet[0]) == 34)
			{
				sRet = Strings.Mid(sRet, 2);
			}
			// A string that was only one double quote is empty by now, and Asc of the empty Right
			// result throws; for "\"abc\"" both checks apply and give abc.
			if(Strings.Asc(Strings.Right(sRet, 1)) == 34)
			{
				sRet = Strings.Mid(sRet, 1, Strings.Len(sRet) - 1);
			}
			return sRet;
		}
		
		//*******************************
		//
		//概要：ファイルコピー
		//引数： srcFName      コピー元ファイル名
		//        dstFName      コピー先ファイル名
		//        bOverwrite    上書きフラグ
		//戻り値： True/False
		//
		//*******************************
		//
		public static bool LtvCopyFileEasy(string srcFName, string dstFName, bool bOverwrite)
		{
			try
			{
				
				// With bOverwrite false an existing destination raises an exception, which the
				// catch turns into false.
				Microsoft.VisualBasic.FileIO.FileSystem.CopyFile(srcFName, dstFName, bOverwrite);
			}
			catch (System.Exception)
			{
				return false;
			}
			
			return true;
		}
		
		
		//*******************************
		//
		//
		//  概要：    ファイルの削除
		//
		//  引数：    deleteFName     削除するファイル名
		//
		//  戻り値：  True / False
		//        
		//*******************************
		//
		public static bool LtvDeleteFileEasy(string deleteFName)
		{
			try
			{
				
				// Any exception, such as for a file that does not exist, is reported only as
				// false.
				Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(deleteFName);
			}
			catch (System.Exception)
			{
				return false;
			}
			
			return true;
		}
		
		
		//********************************
		//
		//  概要：コマンドラインパラメータのチェック
		//
		//  引数：  cmdParams       コマンドライン
		//　        strOpt          オプション名
		//          strParam        パラメータ
		//
		//　戻り値：　True / False
		//
		//********************************
		//
		public static bool ChkParam(string[] cmdParams, ref string strOpt, ref string strParam)
		{
			//  引数の数をチェック
			if(cmdParams.Length < 2)
			{
				return false;
			}
			
			// strOpt is set before the length checks below, so it is filled even when the method
			// then returns false for more than four elements.
			strOpt = cmdParams[1];
			//  Optionのみのときには処理を戻す
			if(cmdParams.Length == 2)
			{
				strParam = "";
				return true;
			}
			else if(cmdParams.Length == 3)
			{
				// For {x, "/o", "a b"} strParam becomes "\"a b\"" with the quotes kept.
				strParam = "\"" + cmdParams[2] + "\"";
			}
			else if(cmdParams.Length == 4)
			{
				strParam = cmdParams[2];
				// For {x, "/o", "a", "b c"} the third element stays bare and the fourth is quoted,
				// giving a "b c".
				strParam = strParam + " " + "\"" + cmdParams[3] + "\"";
			}
			else
			{
				return false;
			}
			
			return true;
		}
		
		//********************************
		//
		//  概要：ランチャー用コマンドラインパラメータのチェック
		//
		//  引数：  cmdParams       コマンドライン
		//　        bShow           メッセージ表示フラグ
		//          strExeName      アプリケーション名
		//          strParam        パラメータ
		//
		//　戻り値：　True / False
		//
		//********************************
		//
		public static bool ChkParam_MUAR(string[] cmdParams, ref bool bShow, ref string strExeName, ref string strParam)
		{
			//  引数の数をチェック
			if(cmdParams.Length < 3)
			{
				return false;
			}
			
            // Only an exact "0" hides messages; any other value, including an empty string, sets
            // bShow to true.
            if (System.String.CompareOrdinal(cmdParams[1], "0") == 0)
            {
                bShow = false;
            }
            else
            {
                bShow = true;
            }
			
			strExeName = cmdParams[2];
			//パラメータの作成
			if(cmdParams.Length == 3)
			{
				strParam = "";
				return true;
			}
			else if(cmdParams.Length == 4)
			{
				// An argument that is already an option or already quoted passes through as is,
				// while others are wrapped in quotes; an empty argument throws on the [0] index.
				if(cmdParams[3][0] == '/' || cmdParams[3][0] == '\"')
				{
					strParam = cmdParams[3];
				}
				else
				{
					strParam = "\"" + cmdParams[3] + "\"";
				}
			}
			else if(cmdParams.Length == 5)
			{
				// The first parameter is always taken unquoted, and only the second goes through
				// the quote check.
				strParam = cmdParams[3];
				
                if (cmdParams[4][0] == '/' || cmdParams[4][0] == '\"')
				{
					strParam = strParam + " " + cmdParams[4];
				}
				else
				{
					strParam = strParam + " " + "\"" + cmdParams[4] + "\"";
				}
			}
			else
			{
				return false;
			}
			
			return true;
		}
		
		//--------------------------------------------------
		//
		//  概要　LiveTrimViewer.exe のショートカットを作るプロシージャ
		//
		//  引数　なし
		//
		//  戻り値　true
		//
		//  変更日　新規　2004/10/05
		//
		//--------------------------------------------------
		public static object MakeLinkFile_and_SetTaskBar()
		{
			
			// Late binding through the WScript.Shell COM object; there is no try block, so a
			// failure to create the object or save a shortcut propagates to the caller.
			System.Object wsh = Interaction.CreateObject("WScript.Shell", "");
			System.Object shortcut;
			
			shortcut = NewLateBinding.LateGet(wsh, null, "CreateShortcut", new object[]{PathInfo.EXE_PATH() + "\\LiveTrimViewer for IE.lnk"}, null, null, null); //Shortcut ファイル名
			NewLateBinding.LateSet(shortcut, null, "TargetPath", new object[]{PathInfo.EXE_PATH() + "\\LiveTrimViewer.exe"}, null, null); //実行ファイルのパス
			NewLateBinding.LateSet(shortcut, null, "Arguments", new object[]{""}, null, null); //コマンドラインの引数
			NewLateBinding.LateSet(shortcut, null, "IconLocation", new object[]{PathInfo.IMG_PATH() + "\\dogTV.ico"}, null, null); //ｱｲｺﾝのﾊﾟｽ
			NewLateBinding.LateSet(shortcut, null, "WorkingDirectory", new object[]{PathInfo.EXE_PATH()}, null, null); //作業フォルダ
			NewLateBinding.LateSet(shortcut, null, "WindowStyle", new object[]{1}, null, null); //実行時の大きさ（1=普通）
			NewLateBinding.LateSet(shortcut, null, "Description", new object[]{"LiveTrimViewer for IE"}, null, null); //コメント文
			// Save writes the .lnk file, so every property has to be set before this call to end
			// up in the file.
			NewLateBinding.LateCall(shortcut, null, "save", new object[]{}, null, null, null, true); //ﾎﾟｲﾝﾀからﾌｧｲﾙにﾘﾝｸ
			shortcut = null;
			
			
			
			
			
			
			
			
			// The second shortcut points at the same executable but passes /AutoTrim and uses a
			// different icon and description.
			shortcut = NewLateBinding.LateGet(wsh, null, "CreateShortcut", new object[]{PathInfo.EXE_PATH() + "\\LTV_AutoTrim.lnk"}, null, null, null); //Shortcut ファイル名
			NewLateBinding.LateSet(shortcut, null, "TargetPath", new object[]{PathInfo.EXE_PATH() + "\\LiveTrimViewer.exe"}, null, null); //実行ファイルのパス
			NewLateBinding.LateSet(shortcut, null, "Arguments", new object[]{"/AutoTrim"}, null, null); //コマンドラインの引数
			NewLateBinding.LateSet(shortcut, null, "IconLocation", new object[]{PathInfo.IMG_PATH() + "\\AutoTrimmerRed.ico"}, null, null); //ｱｲｺﾝのﾊﾟｽ
			NewLateBinding.LateSet(shortcut, null, "WorkingDirectory", new object[]{PathInfo.EXE_PATH()}, null, null); //作業フォルダ
			NewLateBinding.LateSet(shortcut, null, "WindowStyle", new object[]{1}, null, null); //実行時の大きさ（1=普通）
			NewLateBinding.LateSet(shortcut, null, "Description", new object[]{"LiveTrimViewer for IE - AutoTrim"}, null, null); //コメント文
			NewLateBinding.LateCall(shortcut, null, "save", new object[]{}, null, null, null, true); //ﾎﾟｲﾝﾀからﾌｧｲﾙにﾘﾝｸ
			shortcut = null;
			wsh = null;
			
			// The result is a boxed true, since the method's return type is object.
			return true;
		}
	}
}
