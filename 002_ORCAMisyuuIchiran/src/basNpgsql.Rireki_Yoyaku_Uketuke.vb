Imports Npgsql

Partial Module basNpgsql


    ''' <summary>
    ''' Looks up the doctor code for one visit history row, found by hospital number, patient ID,
    ''' department, visit date and the in/out-patient flag, using the shared reader NpgsqlDataRdr.
    ''' It returns "" when there is no row, when drcd is null, or on any exception.
    ''' </summary>
    Public Function ORCA_GetRireki_DoctorCode(ByVal strWHospNum As String, ByVal strWPTID As String, ByVal strWYmd As String, ByVal strWKa As String, ByVal strWNyugai As String) As String
        Dim intRet As Integer
        Dim strSQL As String = ""
        intRet = 0
        ORCA_GetRireki_DoctorCode = ""
        Try
            strSQL = "SELECT drcd FROM tbl_jyurrk where hospnum=@p0 AND ptid=@p1 AND sryka=@p2 AND sryymd=@p3 AND nyugaikbn=@p4"
            ' The arguments are not in signature order: @p2 (sryka) takes strWKa and @p3 (sryymd)
            ' takes strWYmd. This order must match the placeholders in the SQL.
            intRet = Execute_QueryNpgSQL(strSQL, 1, strWHospNum, strWPTID, strWKa, strWYmd, strWNyugai)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                ' Only the first row is used. Exit Do stops the loop after it, so if that row's
                ' drcd is null the result stays "" even when later rows have a value.
                Do While NpgsqlDataRdr.Read()
                    If Not IsDBNull(NpgsqlDataRdr.Item("drcd")) Then
                        ORCA_GetRireki_DoctorCode = NpgsqlDataRdr.Item("drcd").ToString()
                    End If
                    Exit Do
                Loop
            End If
        Catch ex As Exception
            ORCA_GetRireki_DoctorCode = ""
        End Try

    End Function
    ''' <summary>
    ''' Does the same lookup as ORCA_GetRireki_DoctorCode, but on a second connection and reader
    ''' (Open_ORCA_DB2 and NpgsqlDataRdr2). It can therefore run while NpgsqlDataRdr is still in
    ''' use.
    ''' </summary>
    Public Function ORCA_GetRireki_DoctorCode2(ByVal strWHospNum As String, ByVal strWPTID As String, ByVal strWYmd As String, ByVal strWKa As String, ByVal strWNyugai As String) As String
        Dim intRet As Integer
        Dim strSQL As String = ""
        intRet = 0
        ORCA_GetRireki_DoctorCode2 = ""
        Try
            ' The second connection is opened here for each call. Its return value is not checked
            ' before the query runs.
            intRet = basNpgsql.Open_ORCA_DB2
            strSQL = "SELECT drcd FROM tbl_jyurrk where hospnum=@p0 AND ptid=@p1 AND sryka=@p2 AND sryymd=@p3 AND nyugaikbn=@p4"
            intRet = basNpgsql.Execute_QueryNpgSQL2(strSQL, 1, strWHospNum, strWPTID, strWKa, strWYmd, strWNyugai)
            If Not (NpgsqlDataRdr2 Is Nothing) AndAlso NpgsqlDataRdr2.HasRows Then
                Do While NpgsqlDataRdr2.Read()
                    If Not IsDBNull(NpgsqlDataRdr2.Item("drcd")) Then
                        ORCA_GetRireki_DoctorCode2 = NpgsqlDataRdr2.Item("drcd").ToString()
                    End If
                    Exit Do
                Loop
            End If
        Catch ex As Exception
            ORCA_GetRireki_DoctorCode2 = ""
        End Try
        ' Close_ORCA_DB2 comes after End Try, so it runs whether or not the query threw.
        intRet = basNpgsql.Close_ORCA_DB2
    End Function

    ''' <summary>
    ''' Fills the shared arrays strRirekiKa* with one entry per department the patient (found by
    ''' patient number) has a history row for, and sets intRirekiKaCount. It returns the value from
    ''' Execute_QueryNpgSQL, or -1 on an exception.
    ''' </summary>
    Public Function ORCA_GetRireki_Ka(ByVal strWPTNUM As String) As Integer
        Dim intWRecCount As Integer
        Dim strSQL As String
        ORCA_GetRireki_Ka = 0
        ' All 31 slots, 0 through 30, are cleared before the query. A call that returns no rows
        ' therefore leaves no entries from an earlier patient.
        intRirekiKaCount = 0
        For intWRecCount = 0 To 30
            strRirekiKaCode(intWRecCount) = ""
            strRirekiKaName(intWRecCount) = ""
            strRirekiKaFirstDay(intWRecCount) = ""
            strRirekiKaLastDay(intWRecCount) = ""
        Next
        Try
            ' The second join turns the department code into a display name: tbl_syskanri rows
            ' with kanricd '1005' are matched on kbncd = sryka. A department with no such row is
            ' dropped by the INNER JOIN.
            strSQL = "SELECT tbl_ptnum.ptnum, tbl_srykarrk.*, tbl_syskanri.kanritbl" _
                   & " FROM (tbl_srykarrk INNER JOIN tbl_ptnum ON tbl_srykarrk.ptid = tbl_ptnum.ptid) INNER JOIN tbl_syskanri ON tbl_srykarrk.sryka = tbl_syskanri.kbncd" _
                   & " WHERE tbl_ptnum.ptnum=@p0 AND tbl_syskanri.kanricd='1005'"
            ORCA_GetRireki_Ka = Execute_QueryNpgSQL(strSQL, 1, strWPTNUM)
            intWRecCount = 0
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read()
                    ' The counter goes up before it is used, so rows are stored from index 1 and
                    ' slot 0 stays "". For example, two rows fill slots 1 and 2, and
                    ' intRirekiKaCount becomes 2.
                    intWRecCount = (intWRecCount + 1)
                    '科コード取得
                    If Not IsDBNull(NpgsqlDataRdr.Item("sryka")) Then
                        strRirekiKaCode(intWRecCount) = NpgsqlDataRdr.Item("sryka").ToString()
                    End If
                    '科名称取得
                    If Not IsDBNull(NpgsqlDataRdr.Item("kanritbl")) Then
                        strRirekiKaName(intWRecCount) = NpgsqlDataRdr.Item("kanritbl").ToString()
                    End If
                    '初診日
                    If Not IsDBNull(NpgsqlDataRdr.Item("syosinymd1")) Then
                        ' The first-visit date goes through Convert_ORCADate, but the last-visit
                        ' date below is stored as the raw column text.
                        strRirekiKaFirstDay(intWRecCount) = Convert_ORCADate(NpgsqlDataRdr.Item("syosinymd1").ToString())
                    End If
                    '最終受診日
                    If Not IsDBNull(NpgsqlDataRdr.Item("lastymd")) Then
                        strRirekiKaLastDay(intWRecCount) = NpgsqlDataRdr.Item("lastymd").ToString()
                    End If
                Loop
                NpgsqlDataRdr.Close()
                ' The count is only set when rows were read. With no rows it keeps the 0 set at
                ' the top.
                intRirekiKaCount = intWRecCount
            End If
        Catch ex As Exception
            intRirekiKaCount = 0
            ORCA_GetRireki_Ka = -1
        End Try
    End Function

    '科の履歴を取得
    Public Function ORCA_GetRireki_Ka2(ByVal strWPTID As String, ByVal strWkaCode As String) As Integer
        Dim strSQL As String
        ORCA_GetRireki_Ka2 = 0
        strKaLastDay = ""
        strWPatientLastDay = ""
        strWPatientLastKa = ""
        Try
            ' ORDER BY lastymd DESC makes the first row read the department visited most recently.
            ' The intFirstFl block depends on this order.
            strSQL = "SELECT tbl_srykarrk.* FROM tbl_srykarrk WHERE tbl_srykarrk.ptid=@p0 ORDER BY lastymd DESC"
            ORCA_GetRireki_Ka2 = Execute_QueryNpgSQL(strSQL, 1, strWPTID)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                Dim intCount As Integer = 0
                Dim intFirstFl As Integer = 1
                Do While NpgsqlDataRdr.Read()
                    '最後に受診した科、および、最終受診日を保存
                    If intFirstFl = 1 Then
                        If Not IsDBNull(NpgsqlDataRdr.Item("sryka")) Then
                            strWPatientLastKa = NpgsqlDataRdr.Item("sryka").ToString()
                        End If
                        If Not IsDBNull(NpgsqlDataRdr.Item("lastymd")) Then
                            strWPatientLastDay = NpgsqlDataRdr.Item("lastymd").ToString()
                        End If
                        intFirstFl = 0
                    End If
                    ' No DBNull check is made here; a null sryka becomes "" and so matches only an
                    ' empty strWkaCode. If several rows match, the last one read wins, which is
                    ' the one with the earliest lastymd.
                    If NpgsqlDataRdr.Item("sryka").ToString() = strWkaCode Then
                        strKaLastDay = NpgsqlDataRdr.Item("lastymd").ToString()
                    End If
                Loop
                NpgsqlDataRdr.Close()
                ' It returns 0 once rows were read. With no rows it keeps the Execute_QueryNpgSQL
                ' result, and it returns -1 on an exception.
                ORCA_GetRireki_Ka2 = 0
            End If
        Catch ex As Exception
            ORCA_GetRireki_Ka2 = (-1)
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed first-visit date (syosinymd1) for a patient and department, or "" when
    ''' there is no row, the value is null, or an exception occurs. Unlike ORCA_GetRireki_Ka, the
    ''' value is not passed through Convert_ORCADate.
    ''' </summary>
    Public Function ORCA_GetSyoshin_Ka(ByVal strWPtId As String, ByVal strWka As String) As String
        Dim intRet As Integer
        Dim strSQL As String
        ORCA_GetSyoshin_Ka = ""
        Try
            strSQL = "SELECT tbl_srykarrk.* FROM tbl_srykarrk WHERE ptid=@p0 AND sryka=@p1"
            intRet = Execute_QueryNpgSQL(strSQL, 1, strWPtId, strWka)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                ' Every row is read, so with several rows the last non-null syosinymd1 is
                ' returned.
                Do While NpgsqlDataRdr.Read()
                    ' Debug.Print is only compiled into debug builds. Release builds skip this
                    ' line.
                    Debug.Print("AA=" + NpgsqlDataRdr.Item("syosinymd1").ToString().Trim)
                    If Not IsDBNull(NpgsqlDataRdr.Item("syosinymd1")) Then
                        ORCA_GetSyoshin_Ka = NpgsqlDataRdr.Item("syosinymd1").ToString().Trim
                    End If
                Loop
            End If
        Catch ex As Exception
            ORCA_GetSyoshin_Ka = ""
        End Try
    End Function

    '来院予約の取得
    Public Function ORCA_GetYoyaku(ByVal strwPTid As String, ByVal strWYDay As String) As Integer
        Dim intRet As Integer
        Dim strSQL As String
        Dim strWYoyakuTimetmp As String
        Dim intWKariNum2 As Integer = 0
        Try
            ' Slots 0 through 5 are cleared so that earlier results don't remain for rows this
            ' call does not return.
            For intWKariNum2 = 0 To 5
                strWYoyakuDay(intWKariNum2) = ""
                strWYoyakuTime(intWKariNum2) = ""
                strWYoyakuKa(intWKariNum2) = ""
                strWYoyakuDoctor(intWKariNum2) = ""
                strWYoyakuNaiyo(intWKariNum2) = ""
                strWYoyakuMemo(intWKariNum2) = ""
                strWYoyakuKakunin(intWKariNum2) = ""
                strWYoyakuKubun(intWKariNum2) = ""
            Next
            ' The INNER JOIN with tbl_yykcom leaves out reservations that have no comment row.
            ' ORCA_GetYoyaku_Ka uses a LEFT JOIN and keeps them.
            strSQL = "select  tbl_yyk.*,tbl_yykcom.comment from tbl_yyk INNER JOIN tbl_yykcom ON tbl_yyk.yykymd=tbl_yykcom.yykymd AND tbl_yyk.yykid=tbl_yykcom.yykid Where ptid=@p0 AND tbl_yyk.yykid<>0"
            If strWYDay.Length <> 0 Then
                ' The day is formatted as yyyyMMdd by CovertData_YYYYMMDD and placed in the SQL
                ' text, not passed as a parameter. When strWYDay is empty, reservations for all
                ' dates are returned.
                strSQL = strSQL & " AND tbl_yyk.yykymd='" & CovertData_YYYYMMDD(strWYDay, "yyyyMMdd") & "'"
            End If

            intWKariNum2 = 0
            intRet = Execute_QueryNpgSQL(strSQL, 1, strwPTid)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read()
                    intWKariNum2 = (intWKariNum2 + 1)
                    If Not IsDBNull(NpgsqlDataRdr.Item("yykymd")) Then
                        strWYoyakuDay(intWKariNum2) = Convert_ORCADate(NpgsqlDataRdr.Item("yykymd").ToString())
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("yyktime")) Then
                        strWYoyakuTimetmp = NpgsqlDataRdr.Item("yyktime").ToString()
                        ' A blank time becomes "0001", which is shown as "00:01". A short time is
                        ' padded with leading zeros, so "930" becomes "0930" and then "09:30".
                        ' Only the first four characters are used.
                        If strWYoyakuTimetmp.Trim.Length = 0 Then
                            strWYoyakuTimetmp = "0001"
                        Else
                            strWYoyakuTimetmp = strWYoyakuTimetmp.PadLeft(4, Convert.ToChar("0"))
                        End If
                        strWYoyakuTime(intWKariNum2) = strWYoyakuTimetmp.Substring(0, 2) & ":" & strWYoyakuTimetmp.Substring(2, 2)
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("sryka")) Then
                        strWYoyakuKa(intWKariNum2) = NpgsqlDataRdr.Item("sryka").ToString
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("drcd")) Then
                        strWYoyakuDoctor(intWKariNum2) = NpgsqlDataRdr.Item("drcd").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("srynaiyo")) Then
                        strWYoyakuNaiyo(intWKariNum2) = NpgsqlDataRdr.Item("srynaiyo").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("kakren")) Then
                        strWYoyakuKakunin(intWKariNum2) = NpgsqlDataRdr.Item("kakren").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("comment")) Then
                        strWYoyakuMemo(intWKariNum2) = NpgsqlDataRdr.Item("comment").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("yykkbn")) Then
                        strWYoyakuKubun(intWKariNum2) = NpgsqlDataRdr.Item("yykkbn").ToString()
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            intWKariNum2 = 0
        End Try
        ORCA_GetYoyaku = intWKariNum2
    End Function
    ''' <summary>
    ''' Does the same work as ORCA_GetYoyaku, but only for one department, and always for a single
    ''' day. That day is strWYDay if given, otherwise today's date on the client clock. The results
    ''' go into the same strWYoyaku* arrays and the row count is returned.
    ''' </summary>
    Public Function ORCA_GetYoyaku_Ka(ByVal strwPTid As String, ByVal strWYDay As String, ByVal strWKa As String) As Integer
        Dim intRet As Integer
        Dim strSQL As String
        Dim strWYoyakuTimetmp As String
        Dim intWKariNum2 As Integer = 0
        Try
            For intWKariNum2 = 0 To 5
                strWYoyakuDay(intWKariNum2) = ""
                strWYoyakuTime(intWKariNum2) = ""
                strWYoyakuKa(intWKariNum2) = ""
                strWYoyakuDoctor(intWKariNum2) = ""
                strWYoyakuNaiyo(intWKariNum2) = ""
                strWYoyakuMemo(intWKariNum2) = ""
                strWYoyakuKakunin(intWKariNum2) = ""
                strWYoyakuKubun(intWKariNum2) = ""
            Next
            strSQL = "select  tbl_yyk.*,tbl_yykcom.comment" _
                   & " FROM tbl_yyk" _
                   & " LEFT JOIN tbl_yykcom ON (tbl_yyk.yykid = tbl_yykcom.yykid)" _
                   & " AND (tbl_yyk.yykymd = tbl_yykcom.yykymd)" _
                   & " Where ptid=@p0 AND tbl_yyk.yykid<>0 and tbl_yyk.sryka=@p2"
            If strWYDay.Length <> 0 Then
                ' Slashes are removed so that a yyyy/MM/dd value compares with the stored yyyyMMdd
                ' form. Other formats are passed unchanged.
                strWYDay = strWYDay.Replace("/", "")
                strSQL = strSQL & " AND tbl_yyk.yykymd=@p1"
            Else
                ' With no day given, @p1 is not in the SQL, but strWYDay is still passed in its
                ' position.
                strSQL = strSQL & " AND tbl_yyk.yykymd='" & Date.Today.ToString("yyyyMMdd") & "'"
            End If

            intWKariNum2 = 0
            intRet = Execute_QueryNpgSQL(strSQL, 1, strwPTid, strWYDay, strWKa)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read()
                    intWKariNum2 = (intWKariNum2 + 1)
                    If Not IsDBNull(NpgsqlDataRdr.Item("yykymd")) Then
                        strWYoyakuDay(intWKariNum2) = Convert_ORCADate(NpgsqlDataRdr.Item("yykymd").ToString())
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("yyktime")) Then
                        strWYoyakuTimetmp = NpgsqlDataRdr.Item("yyktime").ToString()
                        If strWYoyakuTimetmp.Trim.Length = 0 Then
                            strWYoyakuTimetmp = "0001"
                        Else
                            strWYoyakuTimetmp = strWYoyakuTimetmp.PadLeft(4, Convert.ToChar("0"))
                        End If
                        strWYoyakuTime(intWKariNum2) = strWYoyakuTimetmp.Substring(0, 2) & ":" & strWYoyakuTimetmp.Substring(2, 2)
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("sryka")) Then
                        strWYoyakuKa(intWKariNum2) = NpgsqlDataRdr.Item("sryka").ToString
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("drcd")) Then
                        strWYoyakuDoctor(intWKariNum2) = NpgsqlDataRdr.Item("drcd").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("srynaiyo")) Then
                        strWYoyakuNaiyo(intWKariNum2) = NpgsqlDataRdr.Item("srynaiyo").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("kakren")) Then
                        strWYoyakuKakunin(intWKariNum2) = NpgsqlDataRdr.Item("kakren").ToString()
                    End If
                    ' Because of the LEFT JOIN, comment is null for reservations that have no
                    ' tbl_yykcom row, and the memo stays "".
                    If Not IsDBNull(NpgsqlDataRdr.Item("comment")) Then
                        strWYoyakuMemo(intWKariNum2) = NpgsqlDataRdr.Item("comment").ToString()
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("yykkbn")) Then
                        strWYoyakuKubun(intWKariNum2) = NpgsqlDataRdr.Item("yykkbn").ToString()
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            intWKariNum2 = 0
        End Try
        ORCA_GetYoyaku_Ka = intWKariNum2
    End Function

    '当日の受付情報を取得
    Public Function ORCA_GetUketuke(ByVal strwPTid As String, ByVal strWDay As String) As Integer
        Dim intRet As Integer
        Dim strSQL As String
        Dim strWTime As String
        Dim intWKariNum2 As Integer = 0
        intWKariNum2 = 0
        ' The clearing runs outside the Try, before any query, so slots 0 through 5 are always
        ' reset.
        For intWKariNum2 = 0 To 5
            strWUketukeDay(intWKariNum2) = ""
            strWUketukeTime(intWKariNum2) = ""
            strWUketukeKa(intWKariNum2) = ""
            strWUketukeNaiyo(intWKariNum2) = ""
            strWUketukeYoyaku(intWKariNum2) = ""
            strWUketukeNumber(intWKariNum2) = ""
            strWUketukeHoken(intWKariNum2) = ""
        Next
        Try
            strSQL = "SELECT * FROM tbl_uketuke Where ptid=@p0 AND ukeid<>0"
            If strWDay.Length <> 0 Then
                ' strWDay is compared as given, with no reformatting like in ORCA_GetYoyaku. The
                ' caller must pass it in the stored ukeymd form.
                strSQL = strSQL & " AND ukeymd=@p1"
            End If
            intWKariNum2 = 0
            ' strWDay is passed as @p1 even when it is empty and the condition was not added.
            intRet = Execute_QueryNpgSQL(strSQL, 1, strwPTid, strWDay)
            If Not (NpgsqlDataRdr Is Nothing) AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read()
                    intWKariNum2 = (intWKariNum2 + 1)
                    '受付日
                    If Not IsDBNull(NpgsqlDataRdr.Item("ukeymd")) Then
                        strWUketukeDay(intWKariNum2) = Convert_ORCADate(NpgsqlDataRdr.Item("ukeymd").ToString())
                    End If
                    '受付時間
                    If Not IsDBNull(NpgsqlDataRdr.Item("uketime")) Then
                        strWTime = NpgsqlDataRdr.Item("uketime").ToString
                        ' This needs at least four characters. A shorter uketime makes Substring
                        ' throw, which ends the read, and the function returns 0.
                        strWUketukeTime(intWKariNum2) = strWTime.Substring(0, 2) & ":" & strWTime.Substring(2, 2)
                    End If
                    '受付科
                    If Not IsDBNull(NpgsqlDataRdr.Item("sryka")) Then
                        strWUketukeKa(intWKariNum2) = NpgsqlDataRdr.Item("sryka").ToString
                    End If
                    '受付内容
                    If Not IsDBNull(NpgsqlDataRdr.Item("srynaiyo")) Then
                        strWUketukeNaiyo(intWKariNum2) = NpgsqlDataRdr.Item("srynaiyo").ToString
                    End If
                    '予約
                    If Not IsDBNull(NpgsqlDataRdr.Item("yyktime")) Then
                        strWTime = NpgsqlDataRdr.Item("yyktime").ToString
                        ' Only a reservation time of exactly four characters is formatted, for
                        ' example "1030" becomes "10:30". Other lengths leave the slot "".
                        If strWTime.Length = 4 Then
                            strWUketukeYoyaku(intWKariNum2) = strWTime.Substring(0, 2) & ":" & strWTime.Substring(2, 2)
                        End If
                    End If
                    '受付番号
                    If Not IsDBNull(NpgsqlDataRdr.Item("ukeid")) Then
                        strWUketukeNumber(intWKariNum2) = NpgsqlDataRdr.Item("ukeid").ToString
                    End If
                    '保険
                    If Not IsDBNull(NpgsqlDataRdr.Item("hkncombi")) Then
                        strWUketukeHoken(intWKariNum2) = NpgsqlDataRdr.Item("hkncombi").ToString
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            intWKariNum2 = 0
        End Try
        ORCA_GetUketuke = intWKariNum2
    End Function


End Module
