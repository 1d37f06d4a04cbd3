' Turns the contents of a DataGridView into a report built with the XlsReportCtrl component from a
' template workbook, then previews, prints or saves it. Each function selects every cell, copies
' the grid as comma-separated text with header text included, splits that text into lines and
' fields, and writes the fields cell by cell onto pages begun from the sheet strWSName. A new page
' is begun once a per-page line count is reached. The two module fields hold the preview caption
' and printer name, which callers set before calling. Each function returns 0 on success and -1
' after showing the exception message, and the wait cursor is reset on both paths.
Option Explicit On
Imports VBReport.XlsReportCtrl

Module basExcelPrint_VBReport

    ''' <summary>
    ''' Caption of the preview window opened by DGV2EXCEL, DGV2EXCEL2, DGV2EXCEL3 and DGV2EXCEL4. It
    ''' is not a parameter, so callers assign it beforehand; DGV2EXCEL_Itibu never reads it.
    ''' </summary>
    Public strViewCaption As String = ""
    ''' <summary>
    ''' Printer handed to SetPrinter by DGV2EXCEL2, DGV2EXCEL3 and DGV2EXCEL4 when intWMode is not
    ''' 0. DGV2EXCEL always previews and does not read it.
    ''' </summary>
    Public strPrinterName2 As String = ""

    '--------------------------------------------------------------------------------
    '機能：データグリッドビューをエクセルに丸投げ出力
    '
    '--------------------------------------------------------------------------------
    '戻り値   0:正常終了
    '        -1以下エラー
    '--------------------------------------------------------------------------------
    Public Function DGV2EXCEL(objXlsRep As VBReport.XlsReportCtrl.XlsReportCtrl, objDGV As DataGridView, strWFile As String, strWSName As String, intWLineCount As Integer) As Integer
        ' Writes the grid's header line and then every copied line from column 0, one sheet row
        ' per line. The header row is repeated at the top of each page, and intWLineCount is the
        ' number of rows per page with that header included. The result is always shown as a
        ' preview.
        Dim intRet As Integer = 0  'サブルーチン戻り値 0:正常終了 -1:エラー
        Dim intLine As Integer = 0     'データ行カウンタ
        Dim intPageLineCnt As Integer = 0 '1ページの行数
        ' The copied text is cut into lines on this value, so each grid row becomes one element of
        ' l.
        Dim strCRLF As String = System.Environment.NewLine
        Dim c As String() = {","}  'カンマ区切り用文字列配列

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Each copied line must split into at least this many fields, or ss(i - 1) throws.
            ' Hidden columns are not copied, so only the visible ones count.
            intLine = objDGV.Columns.Cast(Of DataGridViewColumn).Count(Function(col) col.Visible)

            ' With this mode, the first copied line is always the column header text, and s_head
            ' is taken from it.
            objDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False   '印刷結果にRow-index 1列、邪魔なので一旦消す
            ' The whole grid is copied whatever the user had selected, and every cell stays
            ' selected after the call.
            objDGV.SelectAll()
            Dim ClipboardData As System.Windows.Forms.DataObject = objDGV.GetClipboardContent()
            Dim strClipData As String = ClipboardData.GetText(TextDataFormat.CommaSeparatedValue)
            ' The row header column only has to be hidden while GetClipboardContent runs, so it is
            ' shown again right after the copy.
            objDGV.RowHeadersVisible = True  'Row-index 1列を復活させる。
            '改行で分割
            Dim l As String() = strClipData.Split(New String() {strCRLF}, StringSplitOptions.None)
            'タイトル行（先頭）を取得
            Dim s_head As String() = l(0).Split(c, StringSplitOptions.None)
            '

            With objXlsRep 'Vbreportオブジェクト

                ' FileName must be set before Start.File, and a page must be begun before any Pos
                ' write, so these three steps stay in this order.
                .FileName = strWFile
                .Start.File()
                .Page.Begin(strWSName, "1") '１ページ目開始
                ' intPageLineCnt counts every line, the title included. With intWLineCount 40, a
                ' page spans sheet rows 0 to 39, and the 41st line starts page two under its own
                ' title row.
                For Each s As String In l
                    ' Fields are taken by position, so field i - 1 of a line goes to sheet column
                    ' i - 1.
                    Dim ss As String() = s.Split(c, StringSplitOptions.None)
                    intPageLineCnt = intPageLineCnt + 1
                    '頁責め状態
                    If (intPageLineCnt > intWLineCount) Then
                        ' The full page is closed before the next one begins from the same
                        ' template sheet.
                        .Page.End()                       '頁締め完了
                        .Page.Begin(strWSName, "1")       '次ページ開始
                        For i As Integer = 1 To intLine
                            ' Row 0 of the new page gets the header again from s_head, not from
                            ' the current line.
                            .Pos(i - 1, 0).Value = s_head(i - 1)
                        Next
                        ' Set to 2 so that the current line skips the title branch below and lands
                        ' on sheet row 1 as data.
                        intPageLineCnt = 2
                    End If
                    '毎頁責めの先頭行の場合（タイトル行）
                    If (intPageLineCnt = 1) Then

                        ' Only the first line of the loop reaches this branch, because each page
                        ' break sets the counter straight to 2.
                        For i As Integer = 1 To intLine
                            'タイトル行（2行目〜）の印刷
                            .Pos(i - 1, intPageLineCnt - 1).Value = s_head(i - 1)
                        Next

                    Else
                        '詳細行の場合
                        For i As Integer = 1 To intLine
                            'データ行の印刷
                            .Pos(i - 1, intPageLineCnt - 1).Value = ss(i - 1)
                        Next
                    End If

                Next
                '最後の頁責め
                .Page.Attr.Center = xlPageCenter.Horizontal
                ' Closes the last page, which may be partly filled. Horizontal centering is set
                ' only once, just before this close.
                .Page.End()
                .Option.ViewCaption = strViewCaption
                .Option.ViewWindowState = FormWindowState.Maximized
                ' The save name is the template sheet name with a fixed suffix and the .xls
                ' extension.
                .Option.SaveName = strWSName & "控え.xls"
                .Option.ViewZoom = xlViewZoom.FitPage '1ページ全体を見る  20180201 
                ' Output goes to the preview window only; nothing is printed or written to a file
                ' here.
                .Out.Preview()   '20150806 upd
            End With
            intRet = 0
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生::EXCEL 出力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Any exception raised while copying, splitting or writing ends up here. The message
            ' has already been shown, so callers only need to check for -1.
            intRet = -1
        End Try
        ' Runs after both the success path and the error path, so the cursor is reset even when
        ' the Catch block already did it.
        System.Windows.Forms.Cursor.Current = Cursors.Default


        Return intRet

    End Function

    '--------------------------------------------------------------------------------
    '機能：データグリッドビューをエクセルに丸投げ出力2:オプション項目追加
    '
    '--------------------------------------------------------------------------------
    '戻り値   0:正常終了
    '        -1以下エラー
    '--------------------------------------------------------------------------------
    Public Function DGV2EXCEL2(objXlsRep As VBReport.XlsReportCtrl.XlsReportCtrl, objDGV As DataGridView, strWFile As String, strWSName As String, intWLineStart As Integer, intWLineCount As Integer, _
                               strWWPrintData() As String, intWWPrintCount As Integer, strWWpageCell As String, strWWGTPrintData() As String, intWWGTPrintCount As Integer, intWMode As Integer) As Integer
        ' Variant that leaves the grid's header line off the sheet. On each page it fills template
        ' cells listed in strWWPrintData and a page-number cell, then writes data rows from sheet
        ' row intWLineStart, intWLineCount rows per page. It can add a grand-total row and then
        ' previews (intWMode 0) or prints.
        Dim intRet As Integer = 0  'サブルーチン戻り値 0:正常終了 -1:エラー
        Dim i As Integer              'カウンタ
        Dim intLine As Integer = 0     'データ行カウンタ
        Dim intPageLineCnt As Integer = 0 '1ページの行数
        Dim intPageCount As Integer = 0 '頁数
        ' Holds the 1-based position of the current data line on the current page. Data line k is
        ' written to sheet row intWLineStart + k - 1.
        Dim intLine_head As Integer = 0     'ヘッダー印刷用データ行カウンタ
        Dim strCRLF As String = System.Environment.NewLine
        Dim c As String() = {","}  'カンマ区切り用文字列配列
        ' Starts at 1 so that the first loop pass consumes l(0), the header line, without writing
        ' it.
        Dim modeprint As Integer = 1  'ヘッダー印刷判定
        Dim vtRet As Boolean

        Dim arrWWDataArr As String()

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intLine = objDGV.Columns.Cast(Of DataGridViewColumn).Count(Function(col) col.Visible)

            objDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False   '印刷結果にRow-index 1列、邪魔なので一旦消す
            objDGV.SelectAll()
            Dim ClipboardData As System.Windows.Forms.DataObject = objDGV.GetClipboardContent()
            Dim strClipData As String = ClipboardData.GetText(TextDataFormat.CommaSeparatedValue)

            objDGV.RowHeadersVisible = True  'Row-index 1列を復活させる。

            '改行で分割 note:先頭行がタイトル（ヘッダ）になる為、データレイアウト条件は以下とする。
            '1) データグリッドビュー作成時にリスト先頭にタイトル行追加
            '2) ブルーチェック時（先頭行のチェック外れるようなら飛ばすか、別の方法を思案）
            Dim l As String() = strClipData.Split(New String() {strCRLF}, StringSplitOptions.None)
            'タイトル行（先頭）を取得

            Dim s_head As String() = l(0).Split(c, StringSplitOptions.None)
            '

            With objXlsRep

                .FileName = strWFile
                .Start.File()
                .Page.Begin(strWSName, "1") '１ページ目開始

                intPageCount = intPageCount + 1
                ' A value of 1 means the header cells of the current page are not filled yet.
                intPageLineCnt = 1

                For Each s As String In l

                    ' l(0) is skipped here; the header text in s_head is never written by this
                    ' function.
                    If modeprint = 1 Then
                        modeprint = 0
                    Else

                        Dim ss As String() = s.Split(c, StringSplitOptions.None)
                        ' Pages are counted from the first data line, so the header line does not
                        ' use up a page row.
                        intLine_head = intLine_head + 1
                        '頁責め状態
                        If (intLine_head > intWLineCount) Then
                            .Page.End()                       '頁締め完了
                            .Page.Begin(strWSName, "1")       '次ページ開始
                            intLine_head = 1
                            intPageCount = intPageCount + 1
                            ' Setting this back to 1 makes the new page get its header cells
                            ' before its first data row.
                            intPageLineCnt = 1
                        End If

                        'ヘッダー部分印刷
                        If (intPageLineCnt = 1) Then
                            'ヘッダー印刷
                            For ix As Integer = 1 To intWWPrintCount
                                ' Each entry is "cell,value" and the loop starts at index 1, so
                                ' element 0 of strWWPrintData is never read. Example: "B2,Title"
                                ' puts Title in cell B2; text after a second comma is dropped.
                                arrWWDataArr = strWWPrintData(ix).Split(",")
                                .Cell(arrWWDataArr(0)).Value = arrWWDataArr(1)
                            Next

                            ' Set to 0 so the header cells are filled only once per page, until
                            ' the next page break sets it back to 1.
                            intPageLineCnt = 0 'データ行判定用
                            'ページカウンタセル
                            .Cell(strWWpageCell).Value = intPageCount
                        End If

                        For i = 1 To intLine
                            'データ行の印刷
                            '数字変換の必要が有るものは 
                            If (i <> 1) AndAlso (IsNumeric(ss(i - 1))) Then
                                ' Every column except the first that IsNumeric accepts is written
                                ' as a grouped text number. Example: "1234567" becomes
                                ' "1,234,567".
                                .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = Decimal.Parse(ss(i - 1)).ToString("#,0")
                            Else
                                ' The first column is always written as copied, even when it looks
                                ' numeric.
                                .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = ss(i - 1)
                            End If
                        Next
                    End If


                Next

                If intWWGTPrintCount > 0 Then '20160404
                    ' The total row goes one row below the last data row. No page-break check is
                    ' made here, so on a full page it lands on row intWLineStart + intWLineCount.
                    intLine_head = intLine_head + 1
                    For i = 1 To intWWGTPrintCount
                        ' Entries 1 to intWWGTPrintCount go to columns 0 onward, so element 0 of
                        ' strWWGTPrintData is not read.
                        .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = strWWGTPrintData(i)
                    Next
                End If


                '最後の頁責め
                .Page.Attr.Center = xlPageCenter.Horizontal
                .Page.End()
                .Option.ViewCaption = strViewCaption
                .Option.ViewWindowState = FormWindowState.Maximized
                .Option.SaveName = strWSName & "控え.xls"
                .Option.ViewZoom = xlViewZoom.FitPage '1ページ全体を見る  20180201 

                ' With 0 the report is previewed; with any other value it is sent to
                ' strPrinterName2 without a preview.
                If intWMode = 0 Then
                    .Out.Preview()   '20150806 upd
                Else
                    vtRet = .Option.SetPrinter(False, strPrinterName2)
                    .Out.DoPrint(strWSName)
                End If


            End With
            intRet = 0
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:EXCEL 出力2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intRet = -1
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return intRet
    End Function

    '--------------------------------------------------------------------------------
    '機能：データグリッドビューをエクセルに丸投げ出力2:オプション項目追加  ヘッダー判定 検索名
    '
    '--------------------------------------------------------------------------------
    '戻り値   0:正常終了
    '        -1以下エラー
    '--------------------------------------------------------------------------------
    Public Function DGV2EXCEL3(objXlsRep As VBReport.XlsReportCtrl.XlsReportCtrl, objDGV As DataGridView, strWFile As String, strWSName As String, intWLineStart As Integer, intWLineCount As Integer, _
                               strWWPrintData() As String, intWWPrintCount As Integer, strWWpageCell As String, strWWGTPrintData() As String, intWWGTPrintCount As Integer, intWMode As Integer) As Integer
        ' Same flow as DGV2EXCEL2, except that every data field is written exactly as copied, with
        ' no numeric formatting.
        Dim intRet As Integer = 0  'サブルーチン戻り値 0:正常終了 -1:エラー
        Dim i As Integer              'カウンタ
        Dim intLine As Integer = 0     'データ行カウンタ
        Dim intPageLineCnt As Integer = 0 '1ページの行数
        Dim intPageCount As Integer = 0 '頁数
        Dim intLine_head As Integer = 0     'ヘッダー印刷用データ行カウンタ
        Dim strCRLF As String = System.Environment.NewLine
        Dim c As String() = {","}  'カンマ区切り用文字列配列
        Dim modeprint As Integer = 1  'ヘッダー印刷判定
        Dim vtRet As Boolean

        Dim arrWWDataArr As String()

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intLine = objDGV.Columns.Cast(Of DataGridViewColumn).Count(Function(col) col.Visible)

            objDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False   '印刷結果にRow-index 1列、邪魔なので一旦消す
            objDGV.SelectAll()
            Dim ClipboardData As System.Windows.Forms.DataObject = objDGV.GetClipboardContent()
            Dim strClipData As String = ClipboardData.GetText(TextDataFormat.CommaSeparatedValue)

            objDGV.RowHeadersVisible = True  'Row-index 1列を復活させる。

            '改行で分割 note:先頭行がタイトル（ヘッダ）になる為、データレイアウト条件は以下とする。
            '1) データグリッドビュー作成時にリスト先頭にタイトル行追加
            '2) ブルーチェック時（先頭行のチェック外れるようなら飛ばすか、別の方法を思案）
            Dim l As String() = strClipData.Split(New String() {strCRLF}, StringSplitOptions.None)
            'タイトル行（先頭）を取得

            Dim s_head As String() = l(0).Split(c, StringSplitOptions.None)
            '

            With objXlsRep

                .FileName = strWFile
                .Start.File()
                .Page.Begin(strWSName, "1") '１ページ目開始

                intPageCount = intPageCount + 1
                intPageLineCnt = 1

                For Each s As String In l

                    ' This discards the header line l(0), so only data lines are written from row
                    ' intWLineStart.
                    If modeprint = 1 Then
                        modeprint = 0
                    Else

                        Dim ss As String() = s.Split(c, StringSplitOptions.None)
                        intLine_head = intLine_head + 1
                        '頁責め状態
                        If (intLine_head > intWLineCount) Then
                            .Page.End()                       '頁締め完了
                            .Page.Begin(strWSName, "1")       '次ページ開始
                            intLine_head = 1
                            intPageCount = intPageCount + 1
                            intPageLineCnt = 1
                        End If

                        'ヘッダー部分印刷
                        If (intPageLineCnt = 1) Then
                            'ヘッダー印刷
                            For ix As Integer = 1 To intWWPrintCount
                                arrWWDataArr = strWWPrintData(ix).Split(",")
                                ' Example: an entry of "A1,Name" writes Name into cell A1 of each
                                ' page; element 0 of the array is skipped.
                                .Cell(arrWWDataArr(0)).Value = arrWWDataArr(1)
                            Next

                            ' Zero stops the header cells from being filled again until the next
                            ' page break.
                            intPageLineCnt = 0 'データ行判定用
                            'ページカウンタセル
                            .Cell(strWWpageCell).Value = intPageCount
                        End If

                        For i = 1 To intLine
                            'データ行の印刷
                            .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = ss(i - 1)
                        Next
                    End If


                Next

                If intWWGTPrintCount > 0 Then '20160404
                    intLine_head = intLine_head + 1
                    For i = 1 To intWWGTPrintCount
                        ' The grand-total row sits just below the last data row of the last page.
                        .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = strWWGTPrintData(i)
                    Next
                End If


                '最後の頁責め
                .Page.Attr.Center = xlPageCenter.Horizontal
                .Page.End()
                .Option.ViewCaption = strViewCaption
                .Option.ViewWindowState = FormWindowState.Maximized
                .Option.SaveName = strWSName & "控え.xls"
                .Option.ViewZoom = xlViewZoom.FitPage '1ページ全体を見る  20180201 

                ' Any value other than 0 selects the printer from strPrinterName2 and prints
                ' without a preview.
                If intWMode = 0 Then
                    .Out.Preview()   '20150806 upd
                Else
                    vtRet = .Option.SetPrinter(False, strPrinterName2)
                    .Out.DoPrint(strWSName)
                End If


            End With
            intRet = 0
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:EXCEL 出力3", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intRet = -1
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return intRet
    End Function

    '--------------------------------------------------------------------------------
    '機能：データグリッドビューをエクセルに丸投げ出力2:オプション項目追加他  全て見る機能追加 4
    '
    '--------------------------------------------------------------------------------
    '戻り値   0:正常終了
    '        -1以下エラー
    '--------------------------------------------------------------------------------
    Public Function DGV2EXCEL4(objXlsRep As VBReport.XlsReportCtrl.XlsReportCtrl, objDGV As DataGridView, strWFile As String, strWSName As String, intWLineStart As Integer, intWLineCount As Integer, _
                               strWWPrintData() As String, intWWPrintCount As Integer, strWWpageCell As String, strWWGTPrintData() As String, intWWGTPrintCount As Integer, intWMode As Integer, strWNumericCell As String) As Integer
        ' Same flow as DGV2EXCEL2, but which columns are numeric is chosen by the caller.
        ' strWNumericCell lists 1-based column numbers wrapped in commas, and those columns are
        ' written as Decimal values rather than text.
        Dim intRet As Integer = 0  'サブルーチン戻り値 0:正常終了 -1:エラー
        Dim i As Integer              'カウンタ
        Dim j As Integer              'カウンタ
        Dim intLine As Integer = 0     'データ行カウンタ
        Dim intPageLineCnt As Integer = 0 '1ページの行数
        Dim intPageCount As Integer = 0 '頁数
        Dim intLine_head As Integer = 0     'ヘッダー印刷用データ行カウンタ
        Dim strCRLF As String = System.Environment.NewLine
        Dim c As String() = {","}  'カンマ区切り用文字列配列
        Dim modeprint As Integer = 1  'ヘッダー印刷判定
        Dim vtRet As Boolean
        Dim arrWWDataArr As String()
        ' Holds the ",n," search key for the current column number n.
        Dim strColumnFind As String = ""

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intLine = objDGV.Columns.Cast(Of DataGridViewColumn).Count(Function(col) col.Visible)

            objDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False   '印刷結果にRow-index 1列、邪魔なので一旦消す
            objDGV.SelectAll()
            Dim ClipboardData As System.Windows.Forms.DataObject = objDGV.GetClipboardContent()
            Dim strClipData As String = ClipboardData.GetText(TextDataFormat.CommaSeparatedValue)

            objDGV.RowHeadersVisible = True  'Row-index 1列を復活させる。


            '改行で分割 note:先頭行がタイトル（ヘッダ）になる為、データレイアウト条件は以下とする。
            '1) データグリッドビュー作成時にリスト先頭にタイトル行追加
            '2) ブルーチェック時（先頭行のチェック外れるようなら飛ばすか、別の方法を思案）
            Dim l As String() = strClipData.Split(New String() {strCRLF}, StringSplitOptions.None)
            'タイトル行（先頭）を取得

            Dim s_head As String() = l(0).Split(c, StringSplitOptions.None)
            '

            With objXlsRep

                .FileName = strWFile
                .Start.File()
                .Page.Begin(strWSName, "1") '１ページ目開始

                intPageCount = intPageCount + 1
                intPageLineCnt = 1

                For Each s As String In l

                    If modeprint = 1 Then
                        modeprint = 0
                    Else

                        Dim ss As String() = s.Split(c, StringSplitOptions.None)
                        intLine_head = intLine_head + 1
                        '頁責め状態
                        If (intLine_head > intWLineCount) Then
                            .Page.End()                       '頁締め完了
                            .Page.Begin(strWSName, "1")       '次ページ開始
                            intLine_head = 1
                            intPageCount = intPageCount + 1
                            intPageLineCnt = 1
                        End If

                        'ヘッダー部分印刷
                        If (intPageLineCnt = 1) Then
                            'ヘッダー印刷
                            For ix As Integer = 1 To intWWPrintCount
                                arrWWDataArr = strWWPrintData(ix).Split(",")
                                .Cell(arrWWDataArr(0)).Value = arrWWDataArr(1)
                            Next

                            intPageLineCnt = 0 'データ行判定用
                            'ページカウンタセル
                            .Cell(strWWpageCell).Value = intPageCount
                        End If

                        For i = 1 To intLine
                            'データ行の印刷
                            '数字変換の必要が有るものは 
                            If (strWNumericCell.Length = 0) Then
                                .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = ss(i - 1)
                            Else
                                'strWNumericCell   ,2,3,7, 値にてとらえる()
                                strColumnFind = "," & i.ToString & ","
                                ' IndexOf returns the position of the key, or -1 when the column
                                ' is not listed.
                                j = strWNumericCell.IndexOf(strColumnFind) '存在しなければ-1:

                                If j <> -1 Then  '数値処理

                                    ' The value is stored as a Decimal, not formatted text. A
                                    ' listed column holding non-numeric text makes Decimal.Parse
                                    ' throw, so the function returns -1.
                                    .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = Decimal.Parse(ss(i - 1))
                                Else
                                    .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = ss(i - 1)
                                End If
                            End If
                        Next
                    End If


                Next

                ' The total row is placed one row below the last data line, on the last page.
                If intWWGTPrintCount > 0 Then '20160404
                    intLine_head = intLine_head + 1
                    For i = 1 To intWWGTPrintCount
                        .Pos(i - 1, intLine_head - 1 + intWLineStart).Value = strWWGTPrintData(i)
                    Next
                End If


                '最後の頁責め
                .Page.Attr.Center = xlPageCenter.Horizontal
                .Page.End()
                .Option.ViewCaption = strViewCaption
                .Option.ViewWindowState = FormWindowState.Maximized
                .Option.SaveName = strWSName & "控え.xls"
                .Option.ViewZoom = xlViewZoom.FitPage '1ページ全体を見る  20180201 

                ' Same output switch as in DGV2EXCEL2: 0 previews and anything else prints to
                ' strPrinterName2.
                If intWMode = 0 Then
                    .Out.Preview()   '20150806 upd
                Else
                    vtRet = .Option.SetPrinter(False, strPrinterName2)
                    .Out.DoPrint(strWSName)
                End If


            End With
            intRet = 0
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生:EXCEL 出力3", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intRet = -1
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return intRet
    End Function


    '--------------------------------------------------------------------------------
    '機能：データグリッドビューをエクセルに丸投げ出力3:部分出力用
    '
    '--------------------------------------------------------------------------------
    '戻り値   0:正常終了
    '        -1以下エラー
    '--------------------------------------------------------------------------------
    Public Function DGV2EXCEL_Itibu(objXlsRep As VBReport.XlsReportCtrl.XlsReportCtrl, objDGV As DataGridView, strWFile As String, strWSName As String, intWLineCount As Integer,
                                    intWCol1 As Integer, intwCol2 As Integer, intWCol3 As Integer, intwCol4 As Integer, intWCol5 As Integer, strWSave As String) As Integer
        ' Writes at most five chosen fields of each copied line into columns 0 to 4 of the sheet.
        ' It leaves the first row of every page empty, and it saves the result to strWSave instead
        ' of previewing it.
        Dim intRet As Integer = 0  'サブルーチン戻り値 0:正常終了 -1:エラー
        Dim intLine As Integer = 0     'データ行カウンタ
        Dim intPageLineCnt As Integer = 0 '1ページの行数
        Dim strCRLF As String = System.Environment.NewLine
        Dim c As String() = {","}  'カンマ区切り用文字列配列
        Dim intPageCount As Integer = 0 '頁数

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Not used to pick fields; the fields are picked by intWCol1 to intWCol5 instead.
            intLine = objDGV.ColumnCount

            objDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            objDGV.RowHeadersVisible = False   '印刷結果にRow-index 1列、邪魔なので一旦消す
            objDGV.SelectAll()
            Dim ClipboardData As System.Windows.Forms.DataObject = objDGV.GetClipboardContent()
            Dim strClipData As String = ClipboardData.GetText(TextDataFormat.CommaSeparatedValue)

            objDGV.RowHeadersVisible = True  'Row-index 1列を復活させる。

            '改行で分割 note:先頭行がタイトル（ヘッダ）になる為、データレイアウト条件は以下とする。
            '1) データグリッドビュー作成時にリスト先頭にタイトル行追加
            '2) ブルーチェック時（先頭行のチェック外れるようなら飛ばすか、別の方法を思案）
            Dim l As String() = strClipData.Split(New String() {strCRLF}, StringSplitOptions.None)
            'タイトル行（先頭）を取得

            Dim s_head As String() = l(0).Split(c, StringSplitOptions.None)
            '

            With objXlsRep
                .FileName = strWFile
                .Start.File()
                .Page.Begin(strWSName, "1") '１ページ目開始
                For Each s As String In l
                    Dim ss As String() = s.Split(c, StringSplitOptions.None)
                    ' l(0), the header line, counts as row 1 of page one, and the branch below
                    ' writes nothing for it.
                    intPageLineCnt = intPageLineCnt + 1
                    '頁責め状態
                    If (intWLineCount <> -1) Then
                        If (intPageLineCnt > intWLineCount) Then
                            .Page.End()                       '頁締め完了
                            .Page.Begin(strWSName, "1")       '次ページ開始
                            ' 先頭行（タイトル行の位置）は空けて、この行はその下へ
                            intPageLineCnt = 2
                        End If
                    End If

                    '毎頁責めの先頭行の場合（タイトル行）
                    If (intPageLineCnt = 1) Then

                    Else
                        '呼び出し元で 項目数設定:列番号
                        '-1の場合は未設定:OFF
                        If intWCol1 >= 0 Then
                            ' Each intWColn is a 0-based field index, unlike the 1-based numbers
                            ' of DGV2EXCEL4. Example: intWCol1 3 copies the fourth field into
                            ' column 0.
                            .Pos(0, intPageLineCnt - 1).Value = ss(intWCol1)
                        End If

                        If intwCol2 >= 0 Then
                            ' A negative value leaves that output column empty. The output columns
                            ' are fixed, so column 1 always takes intwCol2 whatever the other
                            ' settings are.
                            .Pos(1, intPageLineCnt - 1).Value = ss(intwCol2)
                        End If

                        If intWCol3 >= 0 Then
                            '詳細行の場合
                            .Pos(2, intPageLineCnt - 1).Value = ss(intWCol3)
                        End If

                        If intwCol4 >= 0 Then
                            .Pos(3, intPageLineCnt - 1).Value = ss(intwCol4)
                        End If

                        If intWCol5 >= 0 Then
                            .Pos(4, intPageLineCnt - 1).Value = ss(intWCol5)
                        End If

                    End If

                Next
                '最後の頁責め
                .Page.Attr.Center = xlPageCenter.Horizontal
                .Page.End()
                ' Writes the report to the file strWSave without a preview; strViewCaption is not
                ' used here.
                .Out.File(strWSave)
            End With
            intRet = 0
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' After an error the open page is still closed and the file is still written, so
            ' strWSave holds the lines finished before the failure.
            objXlsRep.Page.End()
            objXlsRep.Out.File(strWSave)
            ' The message is shown only after the partial file has been written.
            MessageBox.Show(ex.Message, "エラー発生:EXCEL出力(部分)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            intRet = -1
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default


        Return intRet

    End Function

End Module
