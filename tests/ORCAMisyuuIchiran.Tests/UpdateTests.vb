''' <summary>
''' 最新版に更新：127.0.0.1 で出す更新ページのバージョンと比べる
''' </summary>
Public Class UpdateTests

    ' 更新ページ（SJIS）を1回だけ返す
    Private Function Serve_Page(ByVal strVersion As String) As Net.HttpListener
        ' The listener answers exactly one request and then the task ends; it is returned so the
        ' caller's Using stops it.
        Dim objListener As New Net.HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:18765/")
        objListener.Start()
        strUpdateURL = "http://127.0.0.1:18765/ORCAMisyuuIchiran.html"
        Threading.Tasks.Task.Run(Sub()
                                     Dim objContext As Net.HttpListenerContext = objListener.GetContext()
                                     ' The page is encoded with code page 932 (Shift-JIS), and the
                                     ' version is placed between the tags where it is read.
                                     Dim bytPage() As Byte = Text.Encoding.GetEncoding(932).GetBytes("<未収一覧表>" & strVersion & " は2026/12/15以降 利用可能です。</未収一覧表>")
                                     objContext.Response.OutputStream.Write(bytPage, 0, bytPage.Length)
                                     objContext.Response.Close()
                                 End Sub)
        Return objListener
    End Function

    <Fact>
    Public Sub Auto_Update_asks_for_a_newer_version_and_says_when_current()
        Using objPage As IDisposable = Serve_Page("Ver-9.9.9.9")
            ' いいえ：何もダウンロードしない
            Assert.Equal({"更新確認"}, Answer_MessageBox(Sub() Assert.Equal(0, Auto_Update()), DialogResult.No))
            Assert.Equal("Ver-9.9.9.9", strUpdate_Version)
        End Using
        ' The page shows the running assembly's own version, so only the no-update message box
        ' appears.
        Using objPage As IDisposable = Serve_Page("Ver-" & My.Application.Info.Version.ToString())
            Assert.Equal({"更新版なし"}, Answer_MessageBox(Sub() Assert.Equal(0, Auto_Update())))
        End Using
    End Sub

End Class
