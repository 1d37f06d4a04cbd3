' Helpers for the ORCA receipt computer: module-level fields hold its connection settings and
' patient-number width, which Get_Sys_ORCA and Get_Sys_ORCA2 load from an .ini file named after
' the executable and Put_Sys_ORCA and Put_Sys_ORCA2 write back. The connection-string builders
' read those fields, so the settings must be loaded before a string is built. The other functions
' turn ORCA's packed digit strings (hhmm or hhmmss times, yyyymmdd dates, status codes, patient
' numbers) into display text, SQL literals or Japanese-era dates. "99999999" is treated as an
' open-ended date. Most of them cut input at fixed Substring positions, so input shorter than the
' expected width throws.
Imports Npgsql
Imports System.Data.OleDb  '//2013.1.10 Access形式用のライブラリー取込み

Module basORCA
    Public strConnectionORCA As String '//ORCA用 コネクション文字列
    ''' <summary>
    ''' The default of 6 stays in effect until an .ini is read; the patient-number formatters below
    ''' only handle widths 1 to 10.
    ''' </summary>
    Public intORCAKanjyaKeta As Integer = 6 '//ORCA用 患者番号桁数
    Public intORCA_DBTimeOut As Integer = 600 '//ORCADB用 タイムアウト
    Public strORCA_DSN As String = "PostgreSQL"   '//ORCADB用 DSN
    Public strORCAIPAddress As String '//ORCA IPアドレス
    Public strORCAIPAddress2 As String '//ORCA IPアドレスサブ
    Public strORCA_DBID As String
    Public strORCA_DBPass As String
    Public strNowORCAkanjyaCode As String '//編集を要する患者

    '//レセコン特有の時間表示→DateTimePickerなどで利用するTime型(hh:nn)へ変換
    Public Function Convert_Time_Kaikei(ByVal strWTime As String) As String
        Dim strRetTime As String

        strRetTime = ""
        ' "0" is the receipt computer's no-time value and gives "". Four digits split 2+2, so
        ' "0930" becomes "09:30". Any other length is read as a one-digit hour, so "930" becomes
        ' "9:30". A one- or two-character input other than "0" makes Substring throw.
        If strWTime <> "0" Then
            If strWTime.Length = 4 Then
                strRetTime = strWTime.Substring(0, 2) & ":" & strWTime.Substring(2, 2)
            Else
                strRetTime = strWTime.Substring(0, 1) & ":" & strWTime.Substring(1, 2)
            End If
        End If
        Return strRetTime
    End Function

    ''//レセコン用印字時間表示を変換→Time型(hh:nn)へ
    Public Function Convert_Time_Uketuke(ByVal strWTime As String) As String
        Dim strRetTime As String

        strRetTime = ""
        ' Blank or whitespace-only input gives "". Otherwise the first six characters are read as
        ' hhmmss, so "093015" becomes "09:30:15", and anything shorter than six characters throws.
        If strWTime.Trim.Length > 0 Then
            strRetTime = strWTime.Substring(0, 2) & ":" & strWTime.Substring(2, 2) & _
                    ":" & strWTime.Substring(4, 2)
        End If
        Return strRetTime
    End Function

    '//天気区分 ⇒ 表示文字
    Public Function Convert_Tenki(ByVal strWtenki As String) As String
        Dim strRetstr As String = ""

        ' Only codes 1, 2, 3 and 8 get a label; any other code, and the empty string, give "".
        If strWtenki.Length > 0 Then
            If strWtenki = "1" Then      '//治癒
                strRetstr = "治癒"
            ElseIf strWtenki = "2" Then  '//死亡
                strRetstr = "死亡"
            ElseIf strWtenki = "3" Then  '//中止
                strRetstr = "中止"
            ElseIf strWtenki = "8" Then  '//転医
                strRetstr = "移行"
            End If
        End If

        Return strRetstr
    End Function

    '//文字データを日付データ形式へ変換
    Public Function Convert2Date(ByVal strWdata As String) As String
        Dim strRetDate As String = ""

        If strWdata.Length > 0 Then
            ' The open-ended marker is not a real date, so it is replaced before formatting and
            ' comes out as "9999-12-31".
            If strWdata = "99999999" Then
                strWdata = "99991231"   '//9999年12月31日へ
            End If
            ' There is no validity check here: any non-empty string of eight or more characters is
            ' cut as yyyymmdd into yyyy-mm-dd, and a shorter one throws.
            strRetDate = strWdata.Substring(0, 4) & "-" & strWdata.Substring(4, 2) & _
                                    "-" & strWdata.Substring(6, 2)
        End If

        Convert2Date = strRetDate
    End Function

#Region "CreateConnectionString"
    Public Function Create_ConnectionStringORCA() As String

        Dim stConnection As String

        ' MSDASQL is the OLE DB provider for ODBC, so the connection goes through the ODBC data
        ' source named in strORCA_DSN with the user and password loaded by Get_Sys_ORCA2. Call
        ' that first, or those parts of the string are empty.
        stConnection = "Provider=MSDASQL;dsn=" & strORCA_DSN & ";uid=" & strORCA_DBID & ";pwd=" & strORCA_DBPass

        Return stConnection
    End Function

    Public Function Create_ConnectionStringORCA2() As String

        Dim stConnection As String
        ' Builds the same text as Create_ConnectionStringORCA.
        stConnection = "Provider=MSDASQL;dsn=" & strORCA_DSN & ";uid=" & strORCA_DBID & ";pwd=" & strORCA_DBPass
        Return stConnection
    End Function
#End Region

    '//2012.09.28 患者番号桁(文字)
    Public Function Create_OrcaKanjyaCode(ByVal strwCode2 As String) As String
        Dim lngWCode As Long
        Dim strRetCode As String = ""
        lngWCode = 0
        ' Empty input returns "" before parsing; non-numeric text makes Convert.ToInt64 throw.
        If strwCode2.Length = 0 Then Return ""
        lngWCode = Convert.ToInt64(strwCode2)
        ' The configured width adds leading zeros but never truncates. With width 6, "123" becomes
        ' "000123" while "1234567" stays "1234567". A width outside 1 to 10 returns "".
        Select Case (intORCAKanjyaKeta)
            Case 1
                strRetCode = lngWCode.ToString("0")
            Case 2
                strRetCode = lngWCode.ToString("00")
            Case 3
                strRetCode = lngWCode.ToString("000")
            Case 4
                strRetCode = lngWCode.ToString("0000")
            Case 5
                strRetCode = lngWCode.ToString("00000")
            Case 6
                strRetCode = lngWCode.ToString("000000")
            Case 7
                strRetCode = lngWCode.ToString("0000000")
            Case 8
                strRetCode = lngWCode.ToString("00000000")
            Case 9
                strRetCode = lngWCode.ToString("000000000")
            Case 10
                strRetCode = lngWCode.ToString("0000000000")
            Case Else
                strRetCode = ""
        End Select

        Return strRetCode
    End Function

    '//2012.09.28 患者番号桁(文字)
    Public Function Create_OrcaKanjyaCode2(ByVal decWCode As Decimal) As String
        Dim strRetCode As String = ""
        ' Uses the same padding rule as Create_OrcaKanjyaCode for a number already held as
        ' Decimal, and likewise returns "" for a width outside 1 to 10.
        Select Case (intORCAKanjyaKeta)
            '//患者番号→桁指定変換
            Case 1
                strRetCode = decWCode.ToString("0")
            Case 2
                strRetCode = decWCode.ToString("00")
            Case 3
                strRetCode = decWCode.ToString("000")
            Case 4
                strRetCode = decWCode.ToString("0000")
            Case 5
                strRetCode = decWCode.ToString("00000")
            Case 6
                strRetCode = decWCode.ToString("000000")
            Case 7
                strRetCode = decWCode.ToString("0000000")
            Case 8
                strRetCode = decWCode.ToString("00000000")
            Case 9
                strRetCode = decWCode.ToString("000000000")
            Case 10
                strRetCode = decWCode.ToString("0000000000")
            Case Else
                strRetCode = ""
        End Select

        Return strRetCode
    End Function

    '//2012.10.18 患者番号桁(文字)
    Public Function Create_OrcaKanjyaCode3(ByVal strwCode2 As String) As String
        Dim strRetCode As String = ""
        Dim decWCode As Decimal = 0
        ' Reverses the padding, so "000123" parses to 123 and returns "123". Unlike
        ' Create_OrcaKanjyaCode, there is no empty check: Decimal.Parse throws on empty or
        ' non-numeric text.
        decWCode = Decimal.Parse(strwCode2)
        Return decWCode.ToString().Trim
    End Function

#Region "GetPutSySteim"
    Public Function Get_Sys_ORCA() As Integer
        Dim intRetCode As Integer
        Dim strBuf As New Text.StringBuilder()
        Dim strIniFile As String

        strBuf.Capacity = 256  '//実態はCapacityというプロパティーらしい！
        ' The path is the startup folder plus Get_AppExeName2() plus ".ini". A backslash is added
        ' only when missing, so the join never doubles it.
        strIniFile = Application.StartupPath
        If strIniFile.EndsWith("\") = False Then
            strIniFile = strIniFile & "\"
        End If
        strIniFile = strIniFile & Get_AppExeName2() & ".ini"
        ' When the key is absent, the default "6" is copied into strBuf, so the width falls back
        ' to 6. A non-numeric value makes Convert.ToInt32 throw. The function returns 0 whenever
        ' it completes.
        intRetCode = GetPrivateProfileString("ORCA", "ORCA_Keta", "6", strBuf, strBuf.Capacity, strIniFile)
        intORCAKanjyaKeta = Convert.ToInt32(strBuf.ToString())

        Get_Sys_ORCA = 0
    End Function

    '//2013.01.04 レセコン側の予約詳細履歴を格納する場所を指定するかも
    Public Function Get_Sys_ORCA2() As Integer
        Dim intRetCode As Integer
        Dim strBuf As New Text.StringBuilder()
        Dim strIniFile As String

        strBuf.Capacity = 256  '//実態はCapacityというプロパティーらしい！
        ' Reads from the folder given by Get_AppPath2 rather than the startup folder, so it can
        ' see a different file from Get_Sys_ORCA.
        strIniFile = Get_AppPath2()
        If strIniFile.EndsWith("\") = False Then
            strIniFile = strIniFile & "\"
        End If
        strIniFile = strIniFile & Get_AppExeName2() & ".ini"
        intRetCode = GetPrivateProfileString("ORCA", "ORCA_Keta", "6", strBuf, strBuf.Capacity, strIniFile)
        intORCAKanjyaKeta = Convert.ToInt32(strBuf.ToString())
        ' strBuf is reused, and each read overwrites it, so every value is copied into its field
        ' before the next read. Missing address, user and password keys become "".
        intRetCode = GetPrivateProfileString("ORCA", "IPAdd", "", strBuf, strBuf.Capacity, strIniFile)
        strORCAIPAddress = strBuf.ToString
        intRetCode = GetPrivateProfileString("ORCA", "IPAddSub", "", strBuf, strBuf.Capacity, strIniFile)
        strORCAIPAddress2 = strBuf.ToString

        intRetCode = GetPrivateProfileString("ORCA", "DBID", "", strBuf, strBuf.Capacity, strIniFile)
        strORCA_DBID = strBuf.ToString
        intRetCode = GetPrivateProfileString("ORCA", "DBPass", "", strBuf, strBuf.Capacity, strIniFile)
        strORCA_DBPass = strBuf.ToString

        intRetCode = GetPrivateProfileString("ORCA", "DBTimeOut", "600", strBuf, strBuf.Capacity, strIniFile)
        ' A missing DBTimeOut falls back to "600". Integer.Parse throws on a non-numeric value,
        ' and fields already read in this call keep their new values.
        intORCA_DBTimeOut = Integer.Parse(strBuf.ToString)

        Get_Sys_ORCA2 = 0
    End Function

    Public Function Put_Sys_ORCA() As Integer
        Dim intRetCode As Integer
        Dim strIniFile As String

        strIniFile = Application.StartupPath
        If strIniFile.EndsWith("\") = False Then
            strIniFile = strIniFile & "\"
        End If
        strIniFile = strIniFile & Get_AppExeName2() & ".ini"
        ' Writes only the width, to the startup-folder file that Get_Sys_ORCA reads.
        intRetCode = WritePrivateProfileString("ORCA", "ORCA_Keta", intORCAKanjyaKeta.ToString, strIniFile)


        Put_Sys_ORCA = 0
    End Function

    '//2013.01.04 レセコン側の予約詳細履歴を格納する場所を指定するかも
    Public Function Put_Sys_ORCA2() As Integer
        Dim intRetCode As Integer
        Dim strIniFile As String

        strIniFile = Get_AppPath2()
        If strIniFile.EndsWith("\") = False Then
            strIniFile = strIniFile & "\"
        End If
        strIniFile = strIniFile & Get_AppExeName2() & ".ini"
        ' Writes the same file and keys that Get_Sys_ORCA2 reads, so a save followed by a load
        ' brings back these field values.
        intRetCode = WritePrivateProfileString("ORCA", "ORCA_Keta", intORCAKanjyaKeta.ToString, strIniFile)
        intRetCode = WritePrivateProfileString("ORCA", "IPAdd", strORCAIPAddress, strIniFile)
        intRetCode = WritePrivateProfileString("ORCA", "IPAddSub", strORCAIPAddress2, strIniFile)

        intRetCode = WritePrivateProfileString("ORCA", "DBID", strORCA_DBID, strIniFile)
        intRetCode = WritePrivateProfileString("ORCA", "DBPass", strORCA_DBPass, strIniFile)

        intRetCode = WritePrivateProfileString("ORCA", "DBTimeOut", intORCA_DBTimeOut.ToString, strIniFile)

        Put_Sys_ORCA2 = 0
    End Function

#End Region

    '//ORCA表示bottom 日付変換 8桁数字(yyyymmdd)化
    Public Function Convert_ORCADate(ByVal strwDay As String) As String
        Dim strRetDate As String = ""
        If strwDay.Trim.Length = 0 Then Return ""
        ' Whitespace-only input and the open-ended "99999999" both give "", so open-ended dates
        ' show as blank.
        If strwDay = "99999999" Then Return ""
        strRetDate = strwDay.Substring(0, 4) & "/" & strwDay.Substring(4, 2) & "/" & strwDay.Substring(6, 2)
        ' IsDate checks the yyyy/mm/dd text, so an impossible date such as month 13 returns ""
        ' instead of failing in a later conversion.
        If Not IsDate(strRetDate) Then Return ""

        Return strRetDate
    End Function

    '//2013.01.11
    Public Function Convert_ORCADate2(ByVal strwDay As String) As String

        Dim strRetDate As String = ""
        If strwDay.Trim.Length = 0 Then Return ""
        ' Returns text ready to splice into SQL. A valid date comes back single-quoted as
        ' 'yyyy/mm/dd', while "99999999" or an invalid date becomes the unquoted keyword NULL.
        ' Blank input still returns "", not NULL.
        If strwDay <> "99999999" Then
            strRetDate = strwDay.Substring(0, 4) & "/" & strwDay.Substring(4, 2) & "/" & strwDay.Substring(6, 2)
            If Not IsDate(strRetDate) Then
                strRetDate = "NULL"
            Else
                strRetDate = "'" & strRetDate & "'"
            End If
        Else
            strRetDate = "NULL"
        End If

        Return strRetDate
    End Function

    '//ORCA表示bottom 日付変換 8桁数字(yyyymmdd)化
    Public Function Convert_ORCADate2Postgre(ByVal strwDay As String) As String
        Dim strRetDate As String = ""
        If strwDay.Trim.Length > 0 Then
            ' "99999999" passes through unchanged. Other values are reformatted as yyyy-mm-dd
            ' without an IsDate check, so a bad date comes back in dashed form.
            If strwDay <> "99999999" Then
                strRetDate = strwDay.Substring(0, 4) & "-" & _
                             strwDay.Substring(4, 2) & "-" & _
                             strwDay.Substring(6, 2)
            Else
                strRetDate = strwDay
            End If
        End If

        Return strRetDate
    End Function

    '//ORCA表示bottom 日付変換 和暦yy変換
    Public Function Convert_ORCADate_Wareki(ByVal strwDay As String) As String
        Dim strRetDate As String = ""
        If strwDay.Trim.Length = 0 Then Return ""
        ' "99999999" skips the conversion and returns "", because strRetDate is still empty.
        If strwDay <> "99999999" Then
            strRetDate = strwDay.Substring(0, 4) & "/" & strwDay.Substring(4, 2) & "/" & strwDay.Substring(6, 2)
            If Not IsDate(strRetDate) Then
                Return ""
            Else
                ' Flag 1 goes to Convert_Date_Wareki, which produces the era text.
                ' Convert_ORCADate_Wareki2 passes 3 instead, and Convert_ORCADate_Wareki3 lets the
                ' caller choose.
                strRetDate = Convert_Date_Wareki(Convert.ToDateTime(strRetDate), 1)
            End If
        End If

        Return strRetDate
    End Function

    '//ORCA表示bottom 日付変換 和暦yy変換
    Public Function Convert_ORCADate_Wareki2(ByVal strwDay As String) As String
        Dim strRetDate As String = ""
        If strwDay.Trim.Length = 0 Then Return ""
        If strwDay <> "99999999" Then
            strRetDate = strwDay.Substring(0, 4) & "/" & strwDay.Substring(4, 2) & "/" & strwDay.Substring(6, 2)
            If Not IsDate(strRetDate) Then
                Return ""
            Else
                strRetDate = Convert_Date_Wareki(Convert.ToDateTime(strRetDate), 3)
            End If
        End If

        Return strRetDate
    End Function

    Public Function Convert_ORCADate_Wareki3(ByVal strwDay As String, ByVal intWFlag As Integer) As String
        Dim strRetDate As String = ""
        If strwDay.Trim.Length = 0 Then Return ""
        If strwDay <> "99999999" Then
            strRetDate = strwDay.Substring(0, 4) & "/" & strwDay.Substring(4, 2) & "/" & strwDay.Substring(6, 2)
            If Not IsDate(strRetDate) Then
                Return ""
            Else
                ' Applies the same blank, "99999999" and IsDate checks as Convert_ORCADate_Wareki,
                ' then passes the caller's flag straight to Convert_Date_Wareki.
                strRetDate = Convert_Date_Wareki(Convert.ToDateTime(strRetDate), intWFlag)
            End If
        End If

        Return strRetDate
    End Function


End Module
