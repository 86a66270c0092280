' A launcher window that, unless WinInfo.ShowForeground reports a match for "LiveTrimViewer",
' starts a timer whose first tick runs InitialStart. On first run it copies the LiveTrimViewer
' folder beside this executable into HOME_PATH. It then extracts Ltv.mca there, starts
' LiveTrimViewer.exe with "/ST" and this process's arguments, and closes itself.
Option Explicit On

Imports System.IO

Public Class frmMain

    Private Function InitialStart()
        Dim strExe As String

        PathInfo.InitPathName()

        '初回起動時の環境設定を行う
        If Not FileIO.FileSystem.DirectoryExists(PathInfo.HOME_PATH) Then
            Me.WindowState = FormWindowState.Normal
            Me.Refresh()
            lblJob.Text = "Extracting Files ..."
            lblJob.Refresh()
            ' Mono's WinForms puts the new text on screen only once its events are handled.
            Application.DoEvents()

            If Not FileIO.FileSystem.DirectoryExists(PathInfo.g_MF_Path) Then
                FileIO.FileSystem.CreateDirectory(PathInfo.g_MF_Path)
            End If

            Dim folderSrc As String, fs As Object
            fs = CreateObject("Scripting.FileSystemObject")
            folderSrc = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

            fs.CopyFolder(folderSrc + "\LiveTrimViewer", PathInfo.HOME_PATH, False)
        End If

        My.Computer.FileSystem.CurrentDirectory = PathInfo.HOME_PATH  'Vista以降

        '開始する
        Mca.ExtractFile(PathInfo.HOME_PATH, "Ltv.mca", "", "", False)

        '開始する
        strExe = Command()
        Process.Start(PathInfo.HOME_PATH + "\LiveTrimViewer.exe", "/ST " + strExe)
        Me.Close()

        Return True
        
    End Function

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If WinInfo.ShowForeground("LiveTrimViewer", 1, Process.GetCurrentProcess().Id) > 0 Then
            ' Mono's WinForms fails on a form that closes within Load while it is minimized.
            Me.WindowState = FormWindowState.Normal
            Me.Close()
            Exit Sub
        End If

        ' Deferring to the timer lets Load return and the form appear before the file work starts.
        timStart.Enabled = True

    End Sub

    Private Sub timStart_Tick(sender As Object, e As System.EventArgs) Handles timStart.Tick
        ' Disabled first so InitialStart runs only once.
        timStart.Enabled = False
        InitialStart()
    End Sub

End Class
