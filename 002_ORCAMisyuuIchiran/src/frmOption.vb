' Lets the user choose an installed printer and two sort orders for the lists, held in shared
' variables. Load fills the printer list and checks the radio buttons matching intIchiranSort and
' intIchiranDetailSort. Save checks that a printer is chosen, maps the checked buttons back to
' numbers, calls Put_Sys and closes. Cancel closes without changing anything.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports LanmeRen

Public Class frmOption

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        ' An empty printer name stops the save, so the shared values stay unchanged and the form
        ' stays open.
        If cmbPrinter.Text.Length = 0 Then
            MessageBox.Show("出力するプリンタを選択して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        strPrinterName = cmbPrinter.Text

        ' Stays 1 unless optSort2 or optSort3 is checked; on load, any value other than 1 or 2
        ' checks optSort3.
        intIchiranSort = 1
        If (optSort2.Checked = True) Then
            intIchiranSort = 2
        ElseIf (optSort3.Checked = True) Then
            intIchiranSort = 3
        End If

        ' 5 matches optSort25, which load checks for any value outside 1 to 4.
        intIchiranDetailSort = 5
        If (optSort21.Checked = True) Then
            intIchiranDetailSort = 1
        ElseIf (optSort22.Checked = True) Then
            intIchiranDetailSort = 2
        ElseIf (optSort23.Checked = True) Then
            intIchiranDetailSort = 3
        ElseIf (optSort24.Checked = True) Then
            intIchiranDetailSort = 4
        End If

        ' Called only after both sort numbers are set.
        Call Put_Sys()
        Me.Close()

    End Sub

    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'アイコン
        Me.Icon = frmMain.Icon

        Dim strPrinterItem As String

        '利用できるプリンタ名の表示
        cmbPrinter.Items.Clear()
        For Each strPrinterItem In PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strPrinterItem)
        Next strPrinterItem
        'デフォルトプリンタ
        cmbPrinter.Text = strPrinterName

        '未収一覧の発行順
        If (intIchiranSort = 1) Then
            optSort1.Checked = True
        ElseIf (intIchiranSort = 2) Then
            optSort2.Checked = True
        Else
            optSort3.Checked = True
        End If
        '未収一覧(個人内訳)の発行順
        If (intIchiranDetailSort = 1) Then
            optSort21.Checked = True
        ElseIf (intIchiranDetailSort = 2) Then
            optSort22.Checked = True
        ElseIf (intIchiranDetailSort = 3) Then
            optSort23.Checked = True
        ElseIf (intIchiranDetailSort = 4) Then
            optSort24.Checked = True
        Else
            optSort25.Checked = True
        End If

    End Sub
End Class
