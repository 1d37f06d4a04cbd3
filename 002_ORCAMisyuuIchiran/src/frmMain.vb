Option Explicit On

''' <summary>
''' 発行画面：期間・基準日・区分で未収金を集計し、一覧表を表示・プレビュー・印刷する
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRet As Integer
        Dim Read_Buffer As New System.Text.StringBuilder(256)

        ' The return codes of these setting reads are not checked, so the form opens even when one
        ' of them fails.
        intRet = Get_Sys_ORCA2()
        intRet = Get_Sys_AccessDB()
        Call Get_Sys()
        intRet = Set_Calc_Kubun()

        ' 更新確認ページのアドレス
        intRet = GetPrivateProfileString("Option", "UpdateURL", "", Read_Buffer, Read_Buffer.Capacity, _
                                         Get_AppPath2() & "\" & Get_AppExeName2() & ".ini")
        ' When the key is missing, the empty default gives an empty URL; the value is cut to the
        ' 256-character buffer.
        strUpdateURL = Read_Buffer.ToString()

        ' The default period runs from the 1st of the current month to today, so on the 17th it
        ' covers days 1 to 17, and the reference date is today.
        dtpFrom.Value = New Date(Today.Year, Today.Month, 1)
        dtpTo.Value = Today
        dtpKijyun.Value = Today
        Call Set_Sort()

        ' Column layout is restored here and saved again by SaveColInfo when the form closes.
        intRet = SetColInfo(dgvList)
    End Sub

    '発行順の初期値（オプション）
    Private Sub Set_Sort()
        ' Any value other than 2 or 3, including 0, selects optSort1; this also runs after the
        ' option dialog closes.
        If intIchiranSort = 2 Then
            optSort2.Checked = True
        ElseIf intIchiranSort = 3 Then
            optSort3.Checked = True
        Else
            optSort1.Checked = True
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim intRet As Integer
        intRet = SaveColInfo(dgvList)
    End Sub

    Private Sub cmdSyukei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSyukei.Click
        Dim intRet As Integer
        Dim strGainyuu As String = "全て"
        Dim intWFlag As Integer = 0

        ' Neither option checked leaves "全て"; intWFlag becomes 1 when overpayments are to be
        ' excluded, matching the "過入金を除く" text that Print_List prints.
        If optGairai.Checked Then
            strGainyuu = "外来"
        ElseIf optNyuin.Checked Then
            strGainyuu = "入院"
        End If
        If chkKanyukin.Checked Then
            intWFlag = 1
        End If

        ' The grid is cleared before connecting, so a failed run leaves it empty and Print_List
        ' then refuses to print.
        dgvList.Rows.Clear()

        ' With OrElse, the second database is not opened when the first fails, but both are closed
        ' either way.
        If Open_ORCA_DB() = -1 OrElse Open_ORCA_DB2() = -1 Then
            intRet = Close_ORCA_DB()
            intRet = Close_ORCA_DB2()
            MessageBox.Show("ORCAのデータベースに接続できません。", "接続エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' All three dates go over as yyyyMMdd strings, for example the 5th of March as MMdd 0305.
        intRet = Get_MisyuuData(dtpFrom.Value.ToString("yyyyMMdd"), dtpTo.Value.ToString("yyyyMMdd"), strGainyuu, intWFlag, _
                                dtpKijyun.Value.ToString("yyyyMMdd"))

        Close_ORCA_DB()
        Close_ORCA_DB2()

        ' The list is filled only when the aggregation returned 0; otherwise the grid stays empty.
        If intRet = 0 Then
            intRet = Set_List()
        End If
    End Sub

    '作業用データからこのPCの未収金を一覧に表示
    Private Function Set_List() As Integer
        Dim intRet As Integer
        Dim strSql As String

        ' Rows are joined on both patient ID and machine name, and filtered by this PC's name, so
        ' rows other PCs wrote to the same work file are not shown; 未収金額 is billed minus paid, for
        ' example 5000 billed and 3000 paid gives 2000.
        strSql = "SELECT 作業用患者.患者番号, 作業用患者.氏名, 作業用未収金.外来入院, 作業用未収金.請求日, 作業用未収金.保険種類," & _
                 " 作業用未収金.集計区分, 作業用未収金.請求金額, 作業用未収金.入金額計, 作業用未収金.自費入金相当分," & _
                 " 作業用未収金.保険入金相当分, 作業用未収金.請求金額-作業用未収金.入金額計 AS 未収金額" & _
                 " FROM 作業用未収金 INNER JOIN 作業用患者 ON (作業用未収金.患者ID = 作業用患者.患者ID) AND (作業用未収金.マシン名 = 作業用患者.マシン名)" & _
                 " WHERE 作業用未収金.マシン名=?"
        If optSort2.Checked Then
            strSql = strSql & " ORDER BY 作業用患者.フリガナ, 作業用患者.患者番号, 作業用未収金.請求日"
        ElseIf optSort3.Checked Then
            ' Largest unpaid amount first, with ties ordered by patient number.
            strSql = strSql & " ORDER BY 作業用未収金.請求金額-作業用未収金.入金額計 DESC, 作業用患者.患者番号"
        Else
            strSql = strSql & " ORDER BY 作業用患者.患者番号, 作業用未収金.請求日"
        End If

        ' The open result is not checked; if it fails, the query returns -1 with no reader, the
        ' loop is skipped and Set_List returns -1.
        intRet = DB_Open_OLEDB()
        intRet = Execute_Query_OleDB(strSql, 1, strMyMachineName)
        If OledbDataRdr IsNot Nothing Then
            Do While OledbDataRdr.Read
                ' The argument order must match dgvList's column order, since Rows.Add fills cells
                ' by position; every cell holds text.
                dgvList.Rows.Add(OledbDataRdr("患者番号").ToString, OledbDataRdr("氏名").ToString, OledbDataRdr("外来入院").ToString, _
                                 OledbDataRdr("請求日").ToString, OledbDataRdr("保険種類").ToString, OledbDataRdr("集計区分").ToString, _
                                 OledbDataRdr("請求金額").ToString, OledbDataRdr("入金額計").ToString, OledbDataRdr("自費入金相当分").ToString, _
                                 OledbDataRdr("保険入金相当分").ToString, OledbDataRdr("未収金額").ToString)
            Loop
        End If
        DB_Close_OLEDB()
        Return intRet
    End Function

    '未収一覧表を出力：intWMode 0 はプレビュー、1 は印刷
    Private Function Print_List(ByVal intWMode As Integer) As Integer
        ' Element 0 stays Nothing and 3 entries are passed; each entry is a cell address, a comma
        ' and the text to put there.
        Dim strPrintData(3) As String
        Dim strGTPrintData(11) As String
        Dim decSum As Decimal

        If dgvList.Rows.Count = 0 Then
            MessageBox.Show("印刷するデータがありません。集計して下さい。", "データなし", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End If

        strPrintData(1) = "B2," & dtpFrom.Value.ToString("yyyy/MM/dd") & " ～ " & dtpTo.Value.ToString("yyyy/MM/dd")
        strPrintData(2) = "F2," & dtpKijyun.Value.ToString("yyyy/MM/dd")
        strPrintData(3) = "I2," & If(optGairai.Checked, "外来", If(optNyuin.Checked, "入院", "全て")) & If(chkKanyukin.Checked, " 過入金を除く", "")

        ' 合計行：金額の列（7列目～）の合計
        strGTPrintData(1) = "合計"
        ' Column numbers are 1-based, so cells 6 to 10 are 請求金額 through 未収金額; for example, two
        ' rows billed 1000 and 2500 give "3,500" at position 7.
        For i As Integer = 7 To 11
            decSum = 0
            For Each dgvRow As DataGridViewRow In dgvList.Rows
                decSum = decSum + CDec(dgvRow.Cells(i - 1).Value)
            Next
            strGTPrintData(i) = decSum.ToString("#,0")
        Next

        strViewCaption = "未収一覧表"
        strPrinterName2 = strPrinterName
        Return DGV2EXCEL2(XlsReportCtrl1, dgvList, Get_AppPath2() & "\未収一覧表.xls", "未収一覧", 4, 40, _
                          strPrintData, 3, "K1", strGTPrintData, 11, intWMode)
    End Function

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Print_List(0)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Print_List(1)
    End Sub

    Private Sub mnuOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOption.Click
        ' The sort option is reapplied because the dialog may have changed the initial order.
        frmOption.ShowDialog()
        Call Set_Sort()
    End Sub

    Private Sub mnuORCASetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuORCASetting.Click
        frmORCASetting2_2.ShowDialog()
    End Sub

    Private Sub mnuAccessDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccessDB.Click
        frmAccessDB.ShowDialog()
    End Sub

    Private Sub mnuHokenKubun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHokenKubun.Click
        ' Using disposes this dialog on each call, and the kubun settings are then recalculated so
        ' the next aggregation uses any changes.
        Using frm As New frmHokenKubun
            frm.ShowDialog()
        End Using
        Set_Calc_Kubun()
    End Sub

    Private Sub mnuUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdate.Click
        Auto_Update()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

End Class
