''' <summary>
''' Dialog for choosing the Access database file: loading shows the current strWorkAccessDBName,
''' browsing fills the text box from Get_FileName, and saving copies the text to
''' strWorkAccessDBName, calls Put_Sys_AccessDB, then closes.
''' </summary>
Public Class frmAccessDB
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSansyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSansyo.Click
        Dim strFileName As String
        Dim strDBName As String

        strDBName = Get_AppPath2() & "\" & "orca_misyuu.mdb"
        strFileName = Get_FileName("orca_misyuu.mdb", strDBName, "データ(*.mdb)|*.mdb|すべてのファイル(*.*)|*.*", "作業用のデータ")

        ' An empty result leaves the text box as it was.
        If strFileName.Length = 0 Then

        Else
            Me.txtFileName.Text = strFileName
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If Me.txtFileName.Text.Length = 0 Then
            MessageBox.Show("データベースを指定して下さい。", "設定保存エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The shared value must be set before Put_Sys_AccessDB, which takes no arguments.
        strWorkAccessDBName = Me.txtFileName.Text

        Dim ret As Integer

        ret = Put_Sys_AccessDB()

        Me.Close()

    End Sub

    Private Sub frmAccessDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtFileName.Text = strWorkAccessDBName

    End Sub

End Class
