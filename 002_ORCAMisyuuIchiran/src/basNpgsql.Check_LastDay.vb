' Answers per-patient questions against a PostgreSQL database through Npgsql: whether insurance is
' still valid, the unpaid balance, a current or recent admission, whether the patient exists, the
' registration date and the most recent visit. Most lookups turn the caller's patient code into a
' patient number with Create_OrcaKanjyaCode and join tbl_ptnum to reach ptid. They build SQL text
' with single quotes doubled, run it with Execute_QueryNpgSQL, and read the module-level reader
' NpgsqlDataRdr that the call leaves behind. Results come back as short encoded strings such as
' "OK-" plus a date field, "NG-", "YES" or "NO", which callers split on the dash.
' ORCA_Check_FukusuPrint2 reads no database and only inspects the module arrays intHokenCount,
' strHokenkubun and strKohi1FNumber.
Imports Npgsql

Partial Module basNpgsql

    ''' <summary>
    ''' Returns 1 when more than one insurance is counted and either a code in strHokenkubun(1..3)
    ''' or the first two characters of strKohi1FNumber(1) or (2) match one of the listed values;
    ''' otherwise 0. For example, intHokenCount = 2 and strKohi1FNumber(1) = "38123456" gives the
    ''' prefix "38", which the first prefix group matches, so the result is 1.
    ''' </summary>
    Function ORCA_Check_FukusuPrint2() As Integer

        ORCA_Check_FukusuPrint2 = 0

        Try

            ' With zero or one insurance nothing is examined, and the result stays 0.
            If intHokenCount > 1 Then
                ' Only indexes 1 to 3 are tested; element 0 of strHokenkubun never affects the
                ' result.
                If strHokenkubun(3) = "975" _
                OrElse strHokenkubun(3) = "973" _
                OrElse strHokenkubun(3) = "971" _
                OrElse strHokenkubun(2) = "975" _
                OrElse strHokenkubun(2) = "973" _
                OrElse strHokenkubun(2) = "971" _
                OrElse strHokenkubun(1) = "975" _
                OrElse strHokenkubun(1) = "973" _
                OrElse strHokenkubun(1) = "971" Then
                    Return 1
                End If

                ' The length guard keeps Substring(0, 2) from throwing on empty or one-character
                ' numbers. A Nothing element would still throw on .Length and end in the Catch,
                ' which gives 0.
                If strKohi1FNumber(2).Length >= 2 Then
                    If strKohi1FNumber(2).Substring(0, 2) = "51" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "10" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "38" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "52" Then
                        Return 1
                    End If

                End If
                If strKohi1FNumber(1).Length >= 2 Then
                    If strKohi1FNumber(1).Substring(0, 2) = "51" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "10" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "38" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "52" Then
                        Return 1
                    End If

                End If

                ' The prefix groups are tested one after another for slot 1 and slot 2. Any single
                ' match returns at once, so the order of these blocks does not change the result.
                If strKohi1FNumber(1).Length >= 2 Then
                    If strKohi1FNumber(1).Substring(0, 2) = "23" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "24" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "15" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "16" Then
                        Return 1
                    End If
                End If

                If strKohi1FNumber(2).Length >= 2 Then
                    If strKohi1FNumber(2).Substring(0, 2) = "23" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "24" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "15" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "16" Then
                        Return 1
                    End If
                End If

                If strKohi1FNumber(1).Length >= 2 Then
                    If strKohi1FNumber(1).Substring(0, 2) = "18" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "19" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "20" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "21" Then
                        Return 1
                    End If
                End If

                If strKohi1FNumber(2).Length >= 2 Then
                    If strKohi1FNumber(2).Substring(0, 2) = "18" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "19" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "20" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "21" Then
                        Return 1
                    End If
                End If

                If strKohi1FNumber(1).Length >= 2 Then
                    If strKohi1FNumber(1).Substring(0, 2) = "29" _
                    OrElse strKohi1FNumber(1).Substring(0, 2) = "28" Then
                        Return 1
                    End If
                End If

                If strKohi1FNumber(2).Length >= 2 Then
                    If strKohi1FNumber(2).Substring(0, 2) = "29" _
                    OrElse strKohi1FNumber(2).Substring(0, 2) = "28" Then
                        Return 1
                    End If
                End If

            End If

        Catch ex As Exception
            ' Any exception, such as an index beyond an array's bounds, gives 0, which is the same
            ' value as "no match".
            ORCA_Check_FukusuPrint2 = 0
        End Try

        Return ORCA_Check_FukusuPrint2

    End Function

    ''' <summary>
    ''' Reads the first tbl_pthkninf row for the patient and returns "OK-" or "NG-", followed
    ''' directly by kakuninymd when that column is not null. Only strwPTCode and strWDay take part
    ''' in the result.
    ''' </summary>
    Function ORCA_Cheack_Hoken(ByVal strwPTCode As String, ByVal strWHokenid As String, ByVal strWKohiid As String, _
                                ByVal strWDay As String, ByVal intWNisu As Integer) As String

        Dim intResult As Integer
        Dim strResult As String
        Dim strSql As String
        Dim strKanjyaCode As String
        Dim strTekeDay As String
        strResult = ""

        strKanjyaCode = Create_OrcaKanjyaCode(strwPTCode)
        strSql = "SELECT tbl_pthkninf.* from tbl_pthkninf INNER JOIN tbl_ptnum on tbl_pthkninf.ptid=tbl_ptnum.ptid" & _
                    " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "'"
        intResult = Execute_QueryNpgSQL(strSql, 1)
        If Not NpgsqlDataRdr Is Nothing Then
            If NpgsqlDataRdr.HasRows Then

                While NpgsqlDataRdr.Read()
                    ' Exit While below means only the first row is used. If its tekedymd is null,
                    ' the result stays "" even though a row exists.
                    If Not IsDBNull(NpgsqlDataRdr.Item("tekedymd")) Then
                        strTekeDay = NpgsqlDataRdr.Item("tekedymd").ToString
                        ' The literal "99999999" is accepted as OK whatever day is passed in.
                        If strTekeDay = "99999999" Then
                            strResult = "OK-"
                        ElseIf strWDay.Replace("/", "") > strTekeDay Then
                            strResult = "NG-"
                        Else
                            strResult = "OK-"
                        End If
                        ' The kakuninymd text is appended straight after the dash. A null
                        ' kakuninymd leaves just "OK-" or "NG-".
                        If Not IsDBNull(NpgsqlDataRdr.Item("kakuninymd")) Then
                            strResult = strResult & NpgsqlDataRdr.Item("kakuninymd").ToString
                        End If
                    End If
                    Exit While
                End While
                NpgsqlDataRdr.Close()
            End If
        End If

        ' "" here means no reader, no rows or a null tekedymd. Callers must treat it apart from
        ' "NG-".
        Return strResult

    End Function

    ''' <summary>
    ''' Finds insurance combinations in tbl_hkncombi whose tekedymd is on or after the given day.
    ''' One branch reaches them through the main insurance (hknid to tbl_pthkninf) and the other
    ''' through the first public-aid entry (koh1id to tbl_ptkohinf). Each branch brings its own
    ''' kakuninymd.
    ''' </summary>
    Function ORCA_Cheack_Hoken2(ByVal strwPTCode As String, ByVal strWDay As String, ByVal intWNisu As Integer) As String

        Dim intResult As Integer
        Dim strResult As String
        Dim strSqlHoken As String
        Dim strSqlKoh As String
        Dim strSql As String
        Dim strKanjyaCode As String
        Dim strDay As String
        strResult = ""

        strKanjyaCode = Create_OrcaKanjyaCode(strwPTCode)
        strDay = strWDay.Replace("/", "")
        strSqlHoken = "SELECT tbl_hkncombi.*, tbl_pthkninf.kakuninymd FROM (tbl_ptnum" & _
                " INNER JOIN tbl_hkncombi ON tbl_ptnum.ptid = tbl_hkncombi.ptid)" & _
                " INNER JOIN tbl_pthkninf ON (tbl_hkncombi.hknid = tbl_pthkninf.hknid) AND (tbl_hkncombi.ptid = tbl_pthkninf.ptid)" & _
                " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "' AND tbl_hkncombi.tekedymd>='" & Replace(strDay, "'", "''") & "'"

        strSqlKoh = "SELECT tbl_hkncombi.*, tbl_ptkohinf.kakuninymd FROM (tbl_ptnum" & _
                " INNER JOIN tbl_hkncombi ON tbl_ptnum.ptid = tbl_hkncombi.ptid)" & _
                " INNER JOIN tbl_ptkohinf ON (tbl_hkncombi.koh1id = tbl_ptkohinf.kohid) AND (tbl_hkncombi.ptid = tbl_ptkohinf.ptid)" & _
                " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "' AND tbl_hkncombi.tekedymd>='" & Replace(strDay, "'", "''") & "'"
        ' UNION ALL keeps duplicate rows. The ORDER BY applies to the whole union, so the highest
        ' hkncombinum comes first from either branch. Both branches must keep the same column list
        ' in the same order, or the union fails.
        strSql = strSqlHoken & " UNION ALL " & strSqlKoh & " ORDER BY hkncombinum DESC"
        intResult = Execute_QueryNpgSQL(strSql, 1)

        ' "NG-" is set only after the query runs, so no matching row gives "NG-" rather than "".
        strResult = "NG-"

        If Not NpgsqlDataRdr Is Nothing Then
            If NpgsqlDataRdr.HasRows Then

                While NpgsqlDataRdr.Read()
                    ' The WHERE clause already requires tekedymd >= day, and a NULL never passes
                    ' that comparison. So any returned row has a non-null tekedymd and yields
                    ' "OK-".
                    If Not IsDBNull(NpgsqlDataRdr.Item("tekedymd")) Then
                        strResult = "OK-"
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("kakuninymd")) Then
                        strResult = strResult & NpgsqlDataRdr.Item("kakuninymd").ToString
                    End If
                    ' Only the first row is used, which is the one with the highest hkncombinum.
                    Exit While
                End While
                NpgsqlDataRdr.Close()
            End If
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Sums skymoney and nyukin_total over every tbl_syunou_main row with skynyukinkbn = '1' and
    ''' returns the difference. For example, rows (3000, 1000) and (2000, 2000) give 5000 - 3000 =
    ''' 2000. There is no Try, so a value Decimal.Parse rejects raises an exception in the caller.
    ''' </summary>
    Function ORCA_Check_Misyuu(ByVal strWPTCode As String) As Decimal

        Dim intResult As Integer
        Dim decResult As Decimal = 0

        Dim decSyoushoTTotal As Decimal = 0
        Dim decNyukinTTotal As Decimal = 0

        Dim strSql As String
        Dim strKanjyaCode As String
        strKanjyaCode = Create_OrcaKanjyaCode(strWPTCode)
        strSql = "SELECT tbl_syunou_main.* from tbl_syunou_main INNER JOIN tbl_ptnum on tbl_syunou_main.ptid=tbl_ptnum.ptid" & _
                    " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "' AND tbl_syunou_main.skynyukinkbn='1'"
        intResult = Execute_QueryNpgSQL(strSql, 1)
        If Not NpgsqlDataRdr Is Nothing Then
            If NpgsqlDataRdr.HasRows Then

                While NpgsqlDataRdr.Read()
                    ' A null column is skipped, which counts it as zero in its total.
                    If Not IsDBNull(NpgsqlDataRdr.Item("skymoney")) Then
                        decSyoushoTTotal = decSyoushoTTotal + Decimal.Parse(NpgsqlDataRdr.Item("skymoney").ToString)
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("nyukin_total")) Then
                        decNyukinTTotal = decNyukinTTotal + Decimal.Parse(NpgsqlDataRdr.Item("nyukin_total").ToString)
                    End If
                End While
                NpgsqlDataRdr.Close()
            End If
        End If

        ' With no reader or no rows, both totals stay 0, so the result is 0.
        decResult = decSyoushoTTotal - decNyukinTTotal
        ORCA_Check_Misyuu = decResult

    End Function

    ''' <summary>
    ''' Looks for an admission-history row whose taiinymd is the literal '99999999'. It returns
    ''' "nyuinymd-taiinymd" from the first such row, or "" when none exists.
    ''' </summary>
    Function ORCA_Check_Nyuin(ByVal strWPTCode As String) As String

        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strKanjyaCode As String
        strKanjyaCode = Create_OrcaKanjyaCode(strWPTCode)
        strSql = "SELECT tbl_ptnyuinrrk.* from tbl_ptnyuinrrk INNER JOIN tbl_ptnum on tbl_ptnyuinrrk.ptid=tbl_ptnum.ptid" & _
        " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "' AND tbl_ptnyuinrrk.taiinymd='99999999'"
        intResult = Execute_QueryNpgSQL(strSql, 1)
        If Not NpgsqlDataRdr Is Nothing Then
            If NpgsqlDataRdr.HasRows Then

                While NpgsqlDataRdr.Read()
                    If Not IsDBNull(NpgsqlDataRdr.Item("nyuinymd")) Then
                        strResult = NpgsqlDataRdr.Item("nyuinymd").ToString
                    End If
                    ' Because of the WHERE filter, this part is always "-99999999" whenever a row
                    ' is read.
                    If Not IsDBNull(NpgsqlDataRdr.Item("taiinymd")) Then
                        strResult = strResult & "-" & NpgsqlDataRdr.Item("taiinymd").ToString
                    End If
                    Exit While
                End While
                NpgsqlDataRdr.Close()
            End If
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Returns "nyuinymd-taiinymd" for an admission whose taiinymd is on or after the given day;
    ''' the literal '99999999' also passes this comparison. The query has no ORDER BY, so when
    ''' several rows match, the one returned depends on the database's row order.
    ''' </summary>
    Function ORCA_Check_Nyuin2(ByVal strWPTCode As String, ByVal strWDay As String) As String

        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strKanjyaCode As String
        strKanjyaCode = Create_OrcaKanjyaCode(strWPTCode)
        ' strWDay is passed ByVal, so removing the slashes here does not change the caller's
        ' variable.
        strWDay = strWDay.Replace("/", "")
        strSql = "SELECT tbl_ptnyuinrrk.* from tbl_ptnyuinrrk INNER JOIN tbl_ptnum on tbl_ptnyuinrrk.ptid=tbl_ptnum.ptid" & _
                    " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "' AND tbl_ptnyuinrrk.taiinymd>='" & Replace(strWDay, "'", "''") & "'"
        intResult = Execute_QueryNpgSQL(strSql, 1)
        If Not NpgsqlDataRdr Is Nothing Then
            If NpgsqlDataRdr.HasRows Then

                While NpgsqlDataRdr.Read()
                    If Not IsDBNull(NpgsqlDataRdr.Item("nyuinymd")) Then
                        strResult = NpgsqlDataRdr.Item("nyuinymd").ToString
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("taiinymd")) Then
                        strResult = strResult & "-" & NpgsqlDataRdr.Item("taiinymd").ToString
                    Else
                        strResult = strResult & "-"
                    End If
                    Exit While
                End While
                NpgsqlDataRdr.Close()
            End If
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Returns "OK" when the patient number has a row in tbl_ptinf, "NG" when the query ran and
    ''' found none, and "" on failure.
    ''' </summary>
    Function ORCA_Check_Patient(ByVal strWPTCode As String) As String

        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strKanjyaCode As String
        Try
            strKanjyaCode = Create_OrcaKanjyaCode(strWPTCode)
            strSql = "SELECT tbl_ptinf.* from tbl_ptinf INNER JOIN tbl_ptnum on tbl_ptinf.ptid=tbl_ptnum.ptid" & _
                        " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "'"
            ' "NG" is set only after the code conversion. An exception returns an empty string.
            strResult = "NG"
            intResult = Execute_QueryNpgSQL(strSql, 1)
            ' A failed query is no answer: "" as for an exception, not "NG".
            If intResult = -1 Then strResult = ""
            If Not NpgsqlDataRdr Is Nothing Then
                If NpgsqlDataRdr.HasRows Then

                    ' Only whether a row exists matters here; no column is read.
                    While NpgsqlDataRdr.Read()
                        strResult = "OK"
                        Exit While
                    End While
                    NpgsqlDataRdr.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Returns "YES" when the first row with a non-null creymd has creymd &gt;= strWDay, "NO" when
    ''' the query ran without that outcome, and "" on failure.
    ''' </summary>
    Function ORCA_Check_SyoshiKanjya(ByVal strWPTCode As String, ByVal strWDay As String) As String
        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strKanjyaCode As String
        Try
            strKanjyaCode = Create_OrcaKanjyaCode(strWPTCode)
            strSql = "SELECT tbl_ptinf.* from tbl_ptinf INNER JOIN tbl_ptnum on tbl_ptinf.ptid=tbl_ptnum.ptid" & _
                        " WHERE tbl_ptnum.ptnum='" & Replace(strKanjyaCode, "'", "''") & "'"

            ' An exception returns an empty string rather than "NO".
            strResult = "NO"
            intResult = Execute_QueryNpgSQL(strSql, 1)
            ' A failed query is no answer: "" as for an exception, not "NO".
            If intResult = -1 Then strResult = ""
            If Not NpgsqlDataRdr Is Nothing Then
                If NpgsqlDataRdr.HasRows Then

                    While NpgsqlDataRdr.Read()
                        ' Rows with a null creymd are skipped and the loop moves to the next row.
                        ' The loop exits only after a non-null creymd has been compared.
                        If Not IsDBNull(NpgsqlDataRdr.Item("creymd")) Then
                            ' This compares text, and strWDay is used as passed, without removing
                            ' slashes as the other lookups do. The caller must therefore supply it
                            ' in the same format that creymd is stored in.
                            If NpgsqlDataRdr.Item("creymd").ToString >= strWDay Then
                                strResult = "YES"
                            End If
                            Exit While
                        End If
                    End While
                    NpgsqlDataRdr.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Returns the raw lastymd text of the newest tbl_srykarrk row for an internal ptid, with no
    ''' tbl_ptnum join. When strWKa is non-empty, only rows for that sryka are considered. Up to
    ''' three rows are fetched, but only the first is read, and the computed LastDay column is not
    ''' used here.
    ''' </summary>
    Function ORCA_GetLastDay(ByVal strwPTID As String, ByVal strWKa As String) As String
        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strSql2 As String

        Try
            strSql = "SELECT tbl_srykarrk.*,to_date(lastymd,'YYYY/MM/DD') as LastDay FROM tbl_srykarrk"
            strSql2 = " WHERE ptid='" & Replace(strwPTID, "'", "''") & "'"

            ' If strWKa is Nothing, .Length throws, and the Catch returns "".
            If strWKa.Length > 0 Then

                strSql2 = strSql2 & " AND sryka='" & Replace(strWKa, "'", "''") & "'"

            End If

            ' lastymd is sorted as text. Descending order puts the newest first only when every
            ' value has the same fixed-width digit format.
            strSql2 = strSql2 & " ORDER BY lastymd DESC LIMIT 3 OFFSET 0"

            intResult = Execute_QueryNpgSQL(strSql + strSql2, 1)
            If Not NpgsqlDataRdr Is Nothing Then
                If NpgsqlDataRdr.HasRows Then

                    While NpgsqlDataRdr.Read()
                        ' Debug.Print writes to the debugger output only in debug builds and has
                        ' no effect on the result.
                        Debug.Print(NpgsqlDataRdr.Item("ptid").ToString)
                        Debug.Print(NpgsqlDataRdr.Item("lastymd").ToString)
                        If Not IsDBNull(NpgsqlDataRdr.Item("lastymd")) Then
                            strResult = NpgsqlDataRdr.Item("lastymd").ToString
                        End If
                        Exit While
                    End While
                    NpgsqlDataRdr.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Works like ORCA_GetLastDay but is keyed by patient number through the tbl_ptnum join. The
    ''' number is used as passed, without Create_OrcaKanjyaCode, so the caller must supply the
    ''' stored form.
    ''' </summary>
    Function ORCA_GetLastDay_Ptnum(ByVal strwPTNum As String, ByVal strWKa As String) As String
        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strSql2 As String

        Try
            strSql = "SELECT tbl_srykarrk.*,to_date(lastymd,'YYYY/MM/DD') as LastDay FROM tbl_srykarrk INNER JOIN tbl_ptnum ON tbl_srykarrk.ptid=tbl_ptnum.ptid"
            strSql2 = " WHERE ptnum='" & Replace(strwPTNum, "'", "''") & "'"

            If strWKa.Length > 0 Then

                strSql2 = strSql2 & " AND sryka='" & Replace(strWKa, "'", "''") & "'"

            End If

            strSql2 = strSql2 & " ORDER BY lastymd DESC LIMIT 3 OFFSET 0"

            intResult = Execute_QueryNpgSQL(strSql + strSql2, 1)
            If Not NpgsqlDataRdr Is Nothing Then
                If NpgsqlDataRdr.HasRows Then

                    While NpgsqlDataRdr.Read()
                        If Not IsDBNull(NpgsqlDataRdr.Item("lastymd")) Then
                            strResult = NpgsqlDataRdr.Item("lastymd").ToString
                        End If
                        Exit While
                    End While
                    NpgsqlDataRdr.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Works like ORCA_GetLastDay_Ptnum but returns lastymd split with slashes after the 4th and
    ''' 6th characters. For example, "12345678" becomes "1234/56/78".
    ''' </summary>
    Function ORCA_GetLastDay_Ptnum2(ByVal strwPTNum As String, ByVal strWKa As String) As String
        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strSql2 As String

        Try
            strSql = "SELECT tbl_srykarrk.* FROM tbl_srykarrk INNER JOIN tbl_ptnum ON tbl_srykarrk.ptid=tbl_ptnum.ptid"
            strSql2 = " WHERE ptnum='" & Replace(strwPTNum, "'", "''") & "'"

            If strWKa.Length > 0 Then

                strSql2 = strSql2 & " AND sryka='" & Replace(strWKa, "'", "''") & "'"

            End If

            strSql2 = strSql2 & " ORDER BY lastymd DESC LIMIT 3 OFFSET 0"

            intResult = Execute_QueryNpgSQL(strSql + strSql2, 1)
            If Not NpgsqlDataRdr Is Nothing Then
                If NpgsqlDataRdr.HasRows Then

                    While NpgsqlDataRdr.Read()
                        If Not IsDBNull(NpgsqlDataRdr.Item("lastymd")) Then
                            ' A lastymd shorter than eight characters makes Substring throw, and
                            ' the Catch then returns "".
                            strResult = NpgsqlDataRdr.Item("lastymd").ToString.Substring(0, 4) & "/" & NpgsqlDataRdr.Item("lastymd").ToString.Substring(4, 2) & "/" & NpgsqlDataRdr.Item("lastymd").ToString.Substring(6, 2)
                        End If
                        Exit While
                    End While
                    NpgsqlDataRdr.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Returns "sryka-LastDay" for the patient's newest visit row by internal ptid, across all
    ''' departments. It runs through Execute_QueryNpgSQL2 and reads NpgsqlDataRdr2 instead of
    ''' NpgsqlDataRdr.
    ''' </summary>
    Function ORCA_GetLastDayKa(ByVal strwPTID As String) As String
        Dim intResult As Integer
        Dim strResult As String = ""
        Dim strSql As String
        Dim strSql2 As String

        Try
            strSql = "SELECT tbl_srykarrk.*,to_date(lastymd,'YYYY/MM/DD') as LastDay FROM tbl_srykarrk"
            strSql2 = " WHERE ptid='" & Replace(strwPTID, "'", "''") & "'"
            strSql2 = strSql2 & " ORDER BY lastymd DESC LIMIT 3 OFFSET 0"

            intResult = Execute_QueryNpgSQL2(strSql + strSql2, 1)
            If Not NpgsqlDataRdr2 Is Nothing Then
                If NpgsqlDataRdr2.HasRows Then

                    While NpgsqlDataRdr2.Read()
                        If Not IsDBNull(NpgsqlDataRdr2.Item("sryka")) Then
                            ' If sryka is null, no dash is written, and the result holds only the
                            ' LastDay text.
                            strResult = NpgsqlDataRdr2.Item("sryka").ToString & "-"
                        End If
                        ' LastDay is the to_date result, so its text is the ToString of the value
                        ' the reader returns for a date column, not the raw lastymd string.
                        If Not IsDBNull(NpgsqlDataRdr2.Item("LastDay")) Then
                            strResult = strResult & NpgsqlDataRdr2.Item("LastDay").ToString
                        End If
                        Exit While
                    End While
                    NpgsqlDataRdr2.Close()
                End If
            End If
        Catch ex As Exception
            strResult = ""
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Sets intNyuinCount to 0 and clears indexes 0 through 10 of strNyuinDay, strTaiinDay,
    ''' strNyuinKa and strNyuinByotoCode, then returns 0.
    ''' </summary>
    Function ORCA_GetNyuin_Rireki(ByVal strwPTID As String) As Integer
        Dim intResult As Integer
        Dim intCount As Integer
        Dim strSql As String
        intResult = 0
        intNyuinCount = 0
        ' All four arrays need at least 11 elements. There is no Try here, so a smaller array
        ' throws IndexOutOfRangeException to the caller.
        For intCount = 0 To 10
            strNyuinDay(intCount) = ""
            strTaiinDay(intCount) = ""
            strNyuinKa(intCount) = ""
            strNyuinByotoCode(intCount) = ""
        Next intCount
        strSql = "SELECT * FROM tbl_ptnyuinrrk where ptid=" & strwPTID
        Return intResult
    End Function

End Module
