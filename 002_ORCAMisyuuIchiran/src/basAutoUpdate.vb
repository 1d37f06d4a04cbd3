''' <summary>
''' Checks a web page for a published version and, when it differs from the running assembly's
''' version, replaces the executable and restarts. Auto_Update drives the flow: Check_Update
''' downloads the page at strUpdateURL and sets strUpdate_Version, then, once the user agrees,
''' Download_Update_File fetches the matching .exe. strUpdateURL must be set before either runs,
''' since both derive their targets from it.
''' </summary>
Module basAutoUpdate
    Public strUpdateURL As String
    Public strUpdate_Version As String

    Public Function Auto_Update() As Integer
        Dim intAns, intRet As Integer
        Dim blnUpdDetect As Boolean

        ' 自己更新
        intAns = 0
        blnUpdDetect = False
        Try

            ' Any exception from the check, including an unreachable page, goes to the Catch
            ' below, so the user sees the error rather than the up-to-date message.
            blnUpdDetect = Check_Update()

            If blnUpdDetect = True Then

                If DialogResult.Yes = MessageBox.Show("最新版 " & strUpdate_Version & _
                                    "に更新しますか？", "更新確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                    ' OK => 自己更新プロセス実行
                    intRet = Download_Update_File()
                    If intRet = 0 Then
                        ' The restart only follows a successful download; on failure intAns stays
                        ' 0, as it does when the user answers No.
                        Application.Restart()   ' アプリを再起動する
                    End If
                End If
            Else
                MessageBox.Show("最新のバージョンです。", "更新版なし", MessageBoxButtons.OK, MessageBoxIcon.Information)
                intAns = 0
            End If

        Catch ex As Exception
            intAns = 1
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return (intAns)
    End Function


    Public Function Check_Update() As Boolean

        Dim strVer1, strVer2 As String
        Dim objWC As System.Net.WebClient
        Dim strHTML As String
        Dim intPoint As Integer
        Dim intWk2 As Integer

        Check_Update = False

        strVer1 = ""

        strVer2 = String.Format("Ver-{0}", My.Application.Info.Version.ToString())

        intPoint = 0
        intWk2 = 0

        Try
            ' Webの更新HTMLからバージョン文字列を取り出す
            objWC = New System.Net.WebClient()
            ' Code page 932 is Shift_JIS; the " は" marker searched for below is found only if the
            ' page decodes correctly with it.
            objWC.Encoding = System.Text.Encoding.GetEncoding(932) 'SJIS
            strHTML = objWC.DownloadString(strUpdateURL)
            objWC.Dispose()

            '
            '<未収一覧表>Ver-x.y.z.a は2014/10/1以降 利用可能です。</未収一覧表>
            '
            intPoint = strHTML.IndexOf("Ver-", 0)
            If (intPoint >= 0) Then
                intWk2 = strHTML.IndexOf(" は", intPoint)
                strVer1 = strHTML.Substring(intPoint, intWk2 - intPoint) ' Ver1
            Else
                Throw New Exception("更新ページにバージョンがありません。")
            End If

            ' バージョンに相違がある場合も処理（一つ手前のバージョンにも対応のため）
            If strVer1 <> strVer2 Then
                Check_Update = True
                strUpdate_Version = strVer1
            Else
                Check_Update = False
            End If

        Catch ex As Exception
            Check_Update = False
            ' 確認できなかったことは呼び出し元へ（最新版とは言わない）
            If objWC IsNot Nothing Then objWC.Dispose()
            ' Rethrowing hands the failure to Auto_Update, which reports it instead of claiming
            ' the version is current.
            Throw
        End Try

    End Function

    Public Function Download_Update_File() As Integer

        Dim strErrMsg As String
        Dim strTargetFileName As String
        Dim strTargetFilePath As String
        Dim strTargetURL As String
        Dim intRet As Integer

        strTargetFileName = Get_AppExeName2() ' s.exeの '.exe'を取り除く
        strTargetFilePath = Get_AppPath2() & "\"
        ' The executable is expected beside the page: a URL ending in update.html becomes one
        ' ending in update.exe.
        strTargetURL = strUpdateURL.Replace(".html", ".exe")
        strErrMsg = ""
        intRet = 0

        ' The running executable is renamed to .old rather than deleted, so the download can take
        ' its name and the old copy can be restored; a leftover .old from an earlier update is
        ' deleted first so that rename can succeed.
        Try
            ' 旧ファイルがあれば
            If (File_Found(strTargetFilePath & strTargetFileName & ".old") = True) Then
                ' 旧ファイルをとりあえず削除
                System.IO.File.Delete(strTargetFilePath & strTargetFileName & ".old")
            End If

            ' 自分自身をリネームする
            System.IO.File.Move(strTargetFilePath & strTargetFileName & ".exe", strTargetFilePath & strTargetFileName & ".old")

            ' 新しいexeをダウンロード
            strErrMsg = DownLoadFile_VBOnly(strTargetURL, (strTargetFilePath & strTargetFileName & ".exe"))

            ' An empty message from DownLoadFile_VBOnly means the download succeeded.
            If strErrMsg.Length = 0 Then
                intRet = 0
            Else
                ' なんらかの理由で失敗したら.oldを.exeに戻す
                System.IO.File.Move(strTargetFilePath & strTargetFileName & ".old", strTargetFilePath & strTargetFileName & ".exe")
                MessageBox.Show(strErrMsg, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                intRet = 1
            End If

        Catch ex As Exception
            ' Errors thrown here, such as a failed rename, return 1 without a message, and
            ' Auto_Update then skips the restart.
            intRet = 1
        End Try

        Return (intRet)

    End Function

End Module
