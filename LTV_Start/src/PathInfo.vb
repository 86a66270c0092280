''' <summary>
''' Builds the two shared folder paths, with HOME_PATH inside g_MF_Path under the user's local
''' application data; InitPathName must run before either is read.
''' </summary>
Module PathInfo
    ' 個人用フォルダ（ローカル アプリケーション データ）\LTV
    Public g_MF_Path As String
    ' ビューアーのコピー先
    Public HOME_PATH As String

    '*******************************
    '概要：フォルダ名の設定
    '*******************************
    Public Sub InitPathName()
        g_MF_Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\LTV"
        HOME_PATH = g_MF_Path & "\LiveTrimViewer"
    End Sub
End Module
