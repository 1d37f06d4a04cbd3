Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Helpers for WinForms DataGridView: finding a column by header text, joining one row's cell
''' values into a comma-separated line, and saving and restoring column widths and display order.
''' SaveColInfo and SetColInfo share an XML file named from the application folder, assembly name,
''' the grid's parent name and the grid's name, holding a serialized ColWidths, so each grid on each
''' form keeps its own layout.
''' </summary>
Public Module basDataGridView

    Public Function Get_Columns_Number(ByVal objDgv As System.Windows.Forms.DataGridView, ByVal strWData As String) As Integer

        ' Stays -1 when no header matches; when headers repeat, the first matching column wins.
        Dim intColNo As Integer = -1
        Dim intMCnt, CIntCnt As Integer

        With objDgv
            CIntCnt = .Columns.Count    ' 一度計算

            For intMCnt = 0 To CIntCnt - 1
                If .Columns.Item(intMCnt).HeaderText = strWData Then
                    intColNo = intMCnt
                    Exit For
                End If
            Next
        End With

        Return (intColNo)

    End Function


    '
    ' 指定されたDGVの指定された行のデータの列のデータをCsvDataStr変数にセットする
    '
    Public Function Set_Line_Data(ByVal objDgv As System.Windows.Forms.DataGridView, _
                                  ByVal intwY As Integer) As String

        Dim CsvDataStr As String = ""
        Dim intMCnt, CIntCnt As Integer

        With objDgv
            CIntCnt = .Columns.Count    ' 一度計算

            For intMCnt = 0 To CIntCnt - 1

                If intMCnt = 0 Then
                    ' Values are concatenated without quoting or escaping: cells "A" and "B" in
                    ' row intwY give "A,B".
                    CsvDataStr = .Rows.Item(intwY).Cells(intMCnt).Value()
                Else
                    CsvDataStr = CsvDataStr & "," & .Rows.Item(intwY).Cells(intMCnt).Value()
                End If
            Next

        End With
        Return CsvDataStr

    End Function

    Public Function SetColInfo(ByVal objDgv As System.Windows.Forms.DataGridView) As Integer
        Dim intRtn As Integer = 0
        Dim sr As StreamReader
        Dim x As XmlSerializer
        Dim cw As ColWidths
        Dim fname As String

        Try
            fname = Get_AppPath2() & "\" & My.Application.Info.AssemblyName & "_" & objDgv.Parent.Name & "_" & objDgv.Name & ".xml"
            ' With no saved layout the function returns 0 at once and the grid keeps its current
            ' layout.
            If File.Exists(fname) = False Then Exit Function
            sr = New StreamReader(fname, System.Text.Encoding.Default)
            x = New XmlSerializer(GetType(ColWidths))
            cw = New ColWidths
            cw = x.Deserialize(sr)

            ' Entries are taken by the grid's current column index; if the file holds fewer
            ' entries than the grid has columns, the index fails, -1 is returned and the widths
            ' already set stay applied.
            For i As Integer = 0 To objDgv.Columns.Count - 1
                objDgv.Columns(i).Width = cw.Widths(i)
                objDgv.Columns(i).DisplayIndex = cw.DisplayIndex(i)
            Next
            If sr Is Nothing = False Then sr.Close()
        Catch ex As Exception
            intRtn = -1
            If sr Is Nothing = False Then sr.Close()
        End Try
        Return intRtn
    End Function

    Public Function SaveColInfo(ByVal objDgv As System.Windows.Forms.DataGridView) As Integer
        Dim intRtn As Integer = 0
        Dim sr2 As FileStream
        Dim x2 As XmlSerializer
        Dim cw2 As ColWidths
        Dim fnameSave As String
        Try
            fnameSave = Get_AppPath2() & "\" & My.Application.Info.AssemblyName & "_" & objDgv.Parent.Name & "_" & objDgv.Name & ".xml"
            cw2 = New ColWidths
            ' Count - 1 gives one slot per column; a grid with no columns gets an empty array.
            ReDim cw2.Widths(objDgv.Columns.Count - 1)
            ReDim cw2.DisplayIndex(objDgv.Columns.Count - 1)
            For i As Integer = 0 To objDgv.Columns.Count - 1
                cw2.Widths(i) = objDgv.Columns(i).Width
                ' DisplayIndex is stored per column index so SetColInfo can put each column back
                ' at its on-screen position.
                cw2.DisplayIndex(i) = objDgv.Columns(i).DisplayIndex
            Next
            x2 = New XmlSerializer(GetType(ColWidths))
            ' FileMode.Create replaces any earlier layout file for this grid.
            sr2 = New FileStream(fnameSave, FileMode.Create)
            x2.Serialize(sr2, cw2)
            sr2.Close()
        Catch ex As Exception
            ' Failures, such as a grid with no parent, are reported only through the -1 result.
            intRtn = -1
        End Try
        Return intRtn
    End Function

    ''' <summary>
    ''' Serialized shape of the layout file: element i of each array belongs to column i of the
    ''' grid.
    ''' </summary>
    Public Class ColWidths
        Public Widths() As Integer
        Public DisplayIndex() As Integer
    End Class
End Module
