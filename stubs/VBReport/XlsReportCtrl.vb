' Stand-in for the VB-Report Excel report component (a commercial renderer that no registry serves).
' It holds only the members that basExcelPrint_VBReport.vb calls. It does not render Excel: every page
' written through Pos / Cell is kept as text, and Out.File / Out.Preview / Out.DoPrint write those
' pages to a text file (a heading line per page, then each used row's cells from column 0, tab-separated).
Namespace VBReport.XlsReportCtrl

    Public Enum xlPageCenter
        Horizontal = 1
    End Enum

    Public Enum xlViewZoom
        FitPage = 1
    End Enum

    Public Class XlsReportCtrl
        Inherits System.ComponentModel.Component

        Public Property FileName As String = ""
        Public ReadOnly Property Start As New ReportStart(Me)
        Public ReadOnly Property Page As New ReportPage(Me)
        Public ReadOnly Property [Option] As New ReportOption
        Public ReadOnly Property Out As New ReportOut(Me)

        ' 各ページ：シート名と (行, 列) → 値
        Friend lstPages As New List(Of KeyValuePair(Of String, SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))))

        Public Function Pos(ByVal intCol As Integer, ByVal intRow As Integer) As ReportCell
            Return New ReportCell(lstPages(lstPages.Count - 1).Value, intCol, intRow)
        End Function

        ' "B2" → 列1, 行1
        Public Function Cell(ByVal strAddress As String) As ReportCell
            Dim intCol As Integer = 0
            Dim intPos As Integer = 0
            Do While Char.IsLetter(strAddress(intPos))
                intCol = intCol * 26 + (AscW(Char.ToUpper(strAddress(intPos))) - AscW("A"c) + 1)
                intPos += 1
            Loop
            Return Pos(intCol - 1, Integer.Parse(strAddress.Substring(intPos)) - 1)
        End Function

        Friend Sub Write_Pages(ByVal strPath As String, ByVal strHead As String)
            Dim sbText As New System.Text.StringBuilder(strHead)
            For intPage As Integer = 0 To lstPages.Count - 1
                sbText.AppendLine("=== " & lstPages(intPage).Key & " " & (intPage + 1).ToString() & " ===")
                For Each kvRow In lstPages(intPage).Value
                    Dim strCells(kvRow.Value.Keys.Max()) As String
                    For Each kvCell In kvRow.Value
                        strCells(kvCell.Key) = Convert.ToString(kvCell.Value)
                    Next
                    sbText.AppendLine(String.Join(vbTab, strCells))
                Next
            Next
            System.IO.File.WriteAllText(strPath, sbText.ToString())
        End Sub
    End Class

    Public Class ReportCell
        Private dicRows As SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))
        Private intCol, intRow As Integer

        Friend Sub New(ByVal dicWRows As SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object)), ByVal intWCol As Integer, ByVal intWRow As Integer)
            dicRows = dicWRows : intCol = intWCol : intRow = intWRow
        End Sub

        Public WriteOnly Property Value As Object
            Set(ByVal objValue As Object)
                If Not dicRows.ContainsKey(intRow) Then dicRows(intRow) = New SortedDictionary(Of Integer, Object)
                dicRows(intRow)(intCol) = objValue
            End Set
        End Property
    End Class

    Public Class ReportStart
        Private objRep As XlsReportCtrl
        Friend Sub New(ByVal objWRep As XlsReportCtrl)
            objRep = objWRep
        End Sub

        ' テンプレートが開けなければ例外、開けば空のブックで始める
        Public Sub File()
            If Not System.IO.File.Exists(objRep.FileName) Then
                Throw New System.IO.FileNotFoundException("テンプレートが見つかりません。", objRep.FileName)
            End If
            objRep.lstPages.Clear()
        End Sub
    End Class

    Public Class ReportPage
        Private objRep As XlsReportCtrl
        Public ReadOnly Property Attr As New ReportPageAttr
        Friend Sub New(ByVal objWRep As XlsReportCtrl)
            objRep = objWRep
        End Sub

        Public Sub Begin(ByVal strSheet As String, ByVal strName As String)
            objRep.lstPages.Add(New KeyValuePair(Of String, SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object)))(strSheet, New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))))
        End Sub

        Public Sub [End]()
        End Sub
    End Class

    Public Class ReportPageAttr
        Public Property Center As xlPageCenter
    End Class

    Public Class ReportOption
        ''' <summary>
        ''' ViewCaption, ViewWindowState and ViewZoom are only stored here and never read, because
        ''' Preview opens no window; in VB-Report they set the caption, window state and zoom of the
        ''' preview window.
        ''' </summary>
        Public Property ViewCaption As String
        Public Property ViewWindowState As System.Windows.Forms.FormWindowState
        Public Property SaveName As String = "Book1"
        Public Property ViewZoom As xlViewZoom
        Friend strPrinter As String = ""

        ''' <summary>
        ''' blnDialog is ignored, so no printer dialog ever appears, and True is returned for any
        ''' name; the name only ends up in the heading line that DoPrint writes.
        ''' </summary>
        Public Function SetPrinter(ByVal blnDialog As Boolean, ByVal strPrinterName As String) As Boolean
            strPrinter = strPrinterName
            Return True
        End Function
    End Class

    Public Class ReportOut
        Private objRep As XlsReportCtrl
        Friend Sub New(ByVal objWRep As XlsReportCtrl)
            objRep = objWRep
        End Sub

        Public Sub File(ByVal strPath As String)
            objRep.Write_Pages(strPath, "")
        End Sub

        Public Sub Preview()
            objRep.Write_Pages(System.IO.Path.Combine(System.IO.Path.GetTempPath(), objRep.Option.SaveName & ".txt"), "")
        End Sub

        Public Sub DoPrint(ByVal strSheet As String)
            objRep.Write_Pages(System.IO.Path.Combine(System.IO.Path.GetTempPath(), strSheet & ".print.txt"), _
                               "プリンタ: " & objRep.Option.strPrinter & System.Environment.NewLine)
        End Sub
    End Class

End Namespace
