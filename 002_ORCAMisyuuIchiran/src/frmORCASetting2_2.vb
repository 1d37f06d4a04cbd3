' Shows the ORCA settings held in basORCA's shared fields (two addresses, digit count, user,
' password) when the form loads, writes the edited values back on save and then calls
' Put_Sys_ORCA2. Cancel closes without touching those fields.
Option Explicit On

Public Class frmORCASetting2_2
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim intRtn As Integer
        Dim intKeta As Integer

        ' Saving needs a digit count, a whole number; the address, user and password fields may be
        ' left empty.
        If txtKeta.TextLength = 0 OrElse Not Integer.TryParse(txtKeta.Text, intKeta) Then
            MessageBox.Show("桁数を指定して下さい。", "指定エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Assignment happens only after the digit check passes, so a rejected entry leaves every
        ' shared value as it was.
        basORCA.strORCAIPAddress = txtIPAdd.Text
        basORCA.strORCAIPAddress2 = txtIPAdd2.Text
        basORCA.intORCAKanjyaKeta = intKeta
        basORCA.strORCA_DBID = txtUser.Text
        basORCA.strORCA_DBPass = txtPass.Text
        intRtn = basORCA.Put_Sys_ORCA2()


        Me.Close()
    End Sub

    Private Sub frmORCASetting2_2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An integer such as 7 becomes "7", which TryParse accepts again on save, so an unedited
        ' form saves cleanly.
        txtKeta.Text = basORCA.intORCAKanjyaKeta.ToString
        txtIPAdd.Text = basORCA.strORCAIPAddress
        txtIPAdd2.Text = basORCA.strORCAIPAddress2
        txtUser.Text = basORCA.strORCA_DBID
        txtPass.Text = basORCA.strORCA_DBPass
    End Sub
End Class
