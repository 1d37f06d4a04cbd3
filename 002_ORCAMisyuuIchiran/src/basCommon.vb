Option Explicit On

''' <summary>
''' 共通関数（exeの名前と場所、ファイル、ログ、日付、iniファイル）
''' </summary>
Module basCommon

    ''' <summary>
    ''' Read once when the module is first used, then kept for the whole run.
    ''' </summary>
    Public strMyMachineName As String = System.Environment.MachineName  ' このPCの名前（作業用テーブルの行の持ち主）

    ''' <summary>
    ''' Both ini routines read and write with this encoding, so a file saved in another encoding has
    ''' its non-ASCII text misread and then rewritten.
    ''' </summary>
    Private encIniFile As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)   ' iniファイルはSJIS

    '
    ' exeのファイル名（.exeなし）
    '
    Public Function Get_AppExeName2() As String
        Return System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
    End Function

    '
    ' exeのフォルダ（末尾の区切りなし）
    '
    Public Function Get_AppPath2() As String
        ' Trailing separators are trimmed so callers such as Log_Write append "\" themselves.
        Return Application.StartupPath.TrimEnd("\"c, "/"c)
    End Function

    Public Function File_Found(ByVal strWPath As String) As Boolean
        Return System.IO.File.Exists(strWPath)
    End Function

    '
    ' ファイルを開くダイアログ：選んだフルパス、キャンセルは""
    '
    Public Function Get_FileName(ByVal strWDefName As String, ByVal strWInitPath As String, _
                                 ByVal strWFilter As String, ByVal strWTitle As String) As String
        Using dlgOpen As New OpenFileDialog
            dlgOpen.FileName = strWDefName
            ' Only the directory part of strWInitPath is used: "C:\data\in" opens C:\data, while
            ' "C:\data\in\" opens C:\data\in.
            dlgOpen.InitialDirectory = System.IO.Path.GetDirectoryName(strWInitPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            dlgOpen.Filter = strWFilter
            dlgOpen.Title = strWTitle
            If dlgOpen.ShowDialog() = DialogResult.OK Then
                Return dlgOpen.FileName
            End If
        End Using
        Return ""
    End Function

    '
    ' <exeのフォルダ>\<exe名>.log に日時つきで1行追記：0、書けなければ-1
    '
    Public Function Log_Write(ByVal strWTitle As String, ByVal strWMsg As String) As Integer
        Try
            ' Each call opens, appends and closes the file; with the exe at C:\App\Misyuu.exe the
            ' line goes to C:\App\Misyuu.log. The "/" in the format is the current culture's date
            ' separator.
            System.IO.File.AppendAllText(Get_AppPath2() & "\" & Get_AppExeName2() & ".log", _
                Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & strWTitle & " " & strWMsg & System.Environment.NewLine)
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    '
    ' 和暦変換：1は略式（R06/12/15）、その他は年月日（令和6年12月15日）
    '
    Public Function Convert_Date_Wareki(ByVal dtWDate As Date, ByVal intWFlag As Integer) As String
        Dim calJP As New System.Globalization.JapaneseCalendar
        Dim strEra() As String = {"", "明治", "大正", "昭和", "平成", "令和"}
        Dim strEraS() As String = {"", "M", "T", "S", "H", "R"}
        ' GetEra numbers eras from 1 (明治) to 5 (令和), so both arrays keep an empty slot 0. For
        ' 1989/01/08 it gives era 4 and year 1: flag 1 yields "H01/01/08", and any other flag
        ' yields "平成1年1月8日".
        Dim intEra As Integer = calJP.GetEra(dtWDate)
        Dim intYear As Integer = calJP.GetYear(dtWDate)

        If intWFlag = 1 Then
            Return strEraS(intEra) & intYear.ToString("00") & "/" & dtWDate.ToString("MM") & "/" & dtWDate.ToString("dd")
        End If
        Return strEra(intEra) & intYear.ToString() & "年" & dtWDate.Month.ToString() & "月" & dtWDate.Day.ToString() & "日"
    End Function

    '
    ' 日付文字列を指定の書式へ、日付でなければ""
    '
    Public Function CovertData_YYYYMMDD(ByVal strWDate As String, ByVal strWFormat As String) As String
        ' IsDate and CDate both parse with the current culture; for example "2024/5/1" with format
        ' "yyyyMMdd" gives "20240501".
        If Not IsDate(strWDate) Then Return ""
        Return CDate(strWDate).ToString(strWFormat)
    End Function

    '
    ' iniファイル読込（kernel32の代わり）：値、なければ既定値（nSize-1文字まで）を返し、その長さを返す
    '
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
                                            ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, _
                                            ByVal lpFileName As String) As Integer
        Dim strValue As String = lpDefault
        Dim strSection As String = ""
        Dim intPos As Integer

        If System.IO.File.Exists(lpFileName) Then
            For Each strLine As String In System.IO.File.ReadAllLines(lpFileName, encIniFile)
                strLine = strLine.Trim()
                intPos = strLine.IndexOf("="c)
                ' Section and key match case-insensitively, and the first matching key line wins.
                ' Lines before any header belong to section "", and a line such as "=x" with
                ' nothing before "=" is ignored.
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    strSection = strLine.Substring(1, strLine.Length - 2).Trim()
                ElseIf intPos > 0 AndAlso String.Compare(strSection, lpAppName, True) = 0 AndAlso _
                       String.Compare(strLine.Substring(0, intPos).Trim(), lpKeyName, True) = 0 Then
                    strValue = strLine.Substring(intPos + 1).Trim()
                    Exit For
                End If
            Next
        End If

        ' Truncates like the API buffer: nSize 5 turns "abcdef" into "abcd" and returns 4, and
        ' nSize 0 or less gives an empty string.
        If strValue.Length > nSize - 1 Then strValue = strValue.Substring(0, Math.Max(nSize - 1, 0))
        lpReturnedString.Length = 0
        lpReturnedString.Append(strValue)
        Return strValue.Length
    End Function

    '
    ' iniファイル書込（kernel32の代わり）：ファイル、セクション、キーがなければ作り、あれば値を置き換える。成功で1
    '
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, _
                                              ByVal lpFileName As String) As Integer
        Dim lstLines As New List(Of String)
        Dim strSection As String = ""
        Dim strLine As String
        Dim intPos As Integer
        ' -1 means the section was not found and -2 that the key was replaced. Any value of 0 or
        ' more is the index just after the header or after that section's last key line.
        Dim intInsert As Integer = -1   ' セクション内で追加する位置

        Try
            If System.IO.File.Exists(lpFileName) Then
                lstLines.AddRange(System.IO.File.ReadAllLines(lpFileName, encIniFile))
            End If

            For i As Integer = 0 To lstLines.Count - 1
                strLine = lstLines(i).Trim()
                intPos = strLine.IndexOf("="c)
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    strSection = strLine.Substring(1, strLine.Length - 2).Trim()
                    ' Example: for lines "[A]", "k1=1", "[B]" and a new key A/k2, the header sets
                    ' 1, k1 sets 2 and [B] leaves it, so k2 is inserted before "[B]". When the
                    ' section appears twice, the later header restarts the position, so a new key
                    ' goes into the last copy.
                    If String.Compare(strSection, lpAppName, True) = 0 Then intInsert = i + 1
                ElseIf intPos > 0 AndAlso String.Compare(strSection, lpAppName, True) = 0 Then
                    If String.Compare(strLine.Substring(0, intPos).Trim(), lpKeyName, True) = 0 Then
                        ' The rebuilt line keeps only the trimmed key, so spaces around "=" and
                        ' any indentation are dropped.
                        lstLines(i) = strLine.Substring(0, intPos).Trim() & "=" & lpString
                        intInsert = -2
                        Exit For
                    End If
                    intInsert = i + 1
                End If
            Next

            If intInsert = -1 Then
                lstLines.Add("[" & lpAppName & "]")
                lstLines.Add(lpKeyName & "=" & lpString)
            ElseIf intInsert >= 0 Then
                lstLines.Insert(intInsert, lpKeyName & "=" & lpString)
            End If

            ' The whole file is rewritten, including lines outside the section. Any exception
            ' returns 0 and gives no reason.
            System.IO.File.WriteAllLines(lpFileName, lstLines, encIniFile)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
