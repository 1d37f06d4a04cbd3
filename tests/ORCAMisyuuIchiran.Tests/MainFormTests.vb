''' <summary>
''' 発行画面（frmMain）の集計・一覧・プレビュー、一覧の列幅と並び
''' </summary>
<Collection("ORCA")>
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts with no test patients and its own new work file, so rows from other tests
    ''' in the same collection cannot change the counts.
    ''' </summary>
    Public Sub New()
        Use_ORCA()
        ORCA_Clear()
        New_WorkFile()
    End Sub

    ''' <summary>
    ''' Only the test patients are cleared again; the temp work file is left where it is.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ORCA_Clear()
    End Sub

    <Fact>
    Public Sub Syukei_and_preview_list_in_order_with_pages_and_totals()
        ' 41件の未入金（100円～4100円）、1頁40行
        ORCA_Patient(9101, "テスト 患者", "テスト カンジャ", "060", "", "国保")
        ' For k from 1 to 41, bill 91000+k is dated k-1 days after the first of the month and owes
        ' 100*k yen with nothing paid; 41 rows on 40-row pages gives two pages.
        For k As Integer = 1 To 41
            ORCA_Bill(9101, "2", 91000 + k, New Date(2032, 3, 1).AddDays(k - 1).ToString("yyyyMMdd"), 100 * k, 0, 0, "20320301", "1", 0)
        Next
        ' The preview is expected to write its page copy to this temp path; deleting it first
        ' ensures the file read later comes from this run.
        Dim strReport As String = IO.Path.Combine(IO.Path.GetTempPath(), "未収一覧控え.xls.txt")
        IO.File.Delete(strReport)

        Using frm As New frmMain
            frm.Show()
            ' Before any aggregation the preview has no rows and must raise exactly one message
            ' box, the no-data one.
            Assert.Equal({"データなし"}, Answer_MessageBox(Sub() frm.cmdPreview.PerformClick()))

            frm.dtpFrom.Value = New Date(2032, 3, 1)
            frm.dtpTo.Value = New Date(2032, 4, 30)
            frm.dtpKijyun.Value = New Date(2032, 4, 30)
            ' With the third sort option, row 0 must be bill 41 (4100 yen, dated 40 days after the
            ' start) and row 40 bill 1 (100 yen).
            frm.optSort3.Checked = True
            frm.cmdSyukei.PerformClick()

            Assert.Equal(41, frm.dgvList.Rows.Count)
            ' The patient number comes back padded to five digits, and the last cell equals the
            ' billed amount because nothing was paid.
            Assert.Equal({"09101", "テスト 患者", "外来", "2032/04/10", "国保", "4", "4100", "0", "0", "0", "4100"},
                         frm.dgvList.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value.ToString()))
            Assert.Equal("100", frm.dgvList.Rows(40).Cells(10).Value)

            frm.cmdPreview.PerformClick()
            frm.Close()
        End Using

        ' 頁ごとに分ける。Monoのクリップボードは先頭に空の行ヘッダ欄を置くので（NOTES.md）、データは1列右へずれ、
        ' 最後の列（未収金額）は落ち、2列目の患者番号が数値として桁区切りされる。ヘッダセルと合計行はずれない。
        Dim lstPages As New List(Of List(Of String))
        For Each strLine As String In IO.File.ReadAllLines(strReport)
            ' A page-header line opens a new list and every following line joins it, so
            ' lstPages(n) holds page n+1 without its header.
            If strLine.StartsWith("=== 未収一覧 ") Then lstPages.Add(New List(Of String)) Else lstPages.Last().Add(strLine)
        Next
        Assert.Equal(2, lstPages.Count)
        ' Page 1 has 42 lines: a page-number row, a heading row with the date range and reference
        ' day, then 40 data rows.
        Assert.Equal(42, lstPages(0).Count)
        Assert.Equal({"", "", "", "", "", "", "", "", "", "", "1"}, lstPages(0)(0).Split(vbTab))
        Assert.Equal({"", "2032/03/01 ～ 2032/04/30", "", "", "", "2032/04/30", "", "", "全て"}, lstPages(0)(1).Split(vbTab))
        Assert.Equal({"", "9,101", "テスト 患者", "外来", "2032/04/10", "国保", "4", "4,100", "0", "0", "0"}, lstPages(0)(2).Split(vbTab))
        ' On page 2 the page number sits in the same cell, its single data row is bill 1, and the
        ' totals row follows it.
        Assert.Equal("2", lstPages(1)(0).Split(vbTab)(10))
        Assert.Equal({"", "9,101", "テスト 患者", "外来", "2032/03/01", "国保", "4", "100", "0", "0", "0"}, lstPages(1)(2).Split(vbTab))
        ' The total is 100 × (1+…+41) = 100 × 861 = 86,100 yen, both billed and unpaid, because no
        ' bill has a payment.
        Assert.Equal({"合計", "", "", "", "", "", "86,100", "0", "0", "0", "86,100"}, lstPages(1)(3).Split(vbTab))
    End Sub

    <Fact>
    Public Sub SaveColInfo_then_SetColInfo_restores_widths_and_order()
        Dim dgvSave As DataGridView = Layout_Grid()
        dgvSave.Columns(0).Width = 50 : dgvSave.Columns(1).Width = 120 : dgvSave.Columns(2).Width = 70
        ' Moving column B to display position 0 makes the order differ from the default, so the
        ' saved DisplayIndex array shows the order was stored.
        dgvSave.Columns(1).DisplayIndex = 0
        Dim intOrder() As Integer = dgvSave.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.DisplayIndex).ToArray()
        Assert.Equal(0, SaveColInfo(dgvSave))
        ' The first form is disposed before restoring, so the widths checked below can only come
        ' from the saved file.
        dgvSave.Parent.Dispose()

        ' Monoの DataGridView は DisplayIndex の代入を順に当てると並びを保たないので、並びは保存されたファイルで見る
        Using srXml As New IO.StreamReader(Get_AppPath2() & "\" & My.Application.Info.AssemblyName & "_frmLayoutTest_dgvLayout.xml")
            Assert.Equal(intOrder, CType(New Xml.Serialization.XmlSerializer(GetType(ColWidths)).Deserialize(srXml), ColWidths).DisplayIndex)
        End Using
        Dim dgvNew As DataGridView = Layout_Grid()
        ' A new grid with default widths must get 50, 120 and 70 back from the file.
        Assert.Equal(0, SetColInfo(dgvNew))
        Assert.Equal({50, 120, 70}, dgvNew.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Width))
        dgvNew.Parent.Dispose()
    End Sub

    ''' <summary>
    ''' The form and grid names are fixed because the saved layout file name is built from them; the
    ''' caller disposes the form through the grid's Parent.
    ''' </summary>
    Private Function Layout_Grid() As DataGridView
        Dim frm As New Form With {.Name = "frmLayoutTest"}
        Dim dgv As New DataGridView With {.Name = "dgvLayout"}
        For Each strName As String In {"A", "B", "C"}
            dgv.Columns.Add(strName, strName)
        Next
        frm.Controls.Add(dgv)
        frm.Show()
        Return dgv
    End Function

End Class
