Option Explicit On
Module basHTTP
    '==============================================================================
    '機能     : HTTP経由でダウンロード
    '
    '--------------------------------------------------------------------------------
    '返り値   : なし -- Nothing
    '           異常 -- エラーメッセージ
    '--------------------------------------------------------------------------------
    Public Function DownLoadFile(ByVal strWURL As String, ByVal strWFile As String) As String
        ' Returns an empty string on success, or the exception message on failure.
        Dim objWC As New System.Net.WebClient
        Dim strRetMsg As String = ""
        Try
            objWC.DownloadFile(strWURL, strWFile)
            strRetMsg = ""
        Catch ex As Exception
            'ダウンロード失敗時
            strRetMsg = ex.Message
        End Try
        objWC.Dispose()
        Return strRetMsg
    End Function

    '==============================================================================
    '機能     : HTTP経由でダウンロード VB-ONLY
    '
    '--------------------------------------------------------------------------------
    '返り値   : なし -- Nothing
    '           異常 -- エラーメッセージ
    '--------------------------------------------------------------------------------
    Public Function DownLoadFile_VBOnly(ByVal strWURL As String, ByVal strWFile As String) As String
        Dim strRetMsg As String = ""
        Try
            ' Waits up to 600000 ms (10 minutes) to connect, shows a progress dialog and
            ' overwrites strWFile. A user cancel throws, so it comes back as an error message.
            My.Computer.Network.DownloadFile(strWURL, strWFile, "username", "password", True, 600000, True, FileIO.UICancelOption.ThrowException)
        Catch ex As Exception
            'ダウンロード失敗時
            strRetMsg = ex.Message
        End Try
        Return strRetMsg
    End Function

End Module
