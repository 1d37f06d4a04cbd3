Imports Npgsql

Partial Module basNpgsql



#Region "ORCA"
    ''' <summary>
    ''' ORCA予約テーブルの予約内容名称を返します。
    ''' </summary>
    ''' <param name="strwCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_Get_Yoyaku_Naiyo_Name(ByVal strwCode As String) As String
        ' Does a linear search over slots 1 to intORCAYoyakuNaiyoCount and returns the first name
        ' whose code equals strwCode. It returns "" when nothing matches or the count is 0. Slot 0
        ' is never searched, and the count must be set before the call.
        ORCA_Get_Yoyaku_Naiyo_Name = ""
        For i As Integer = 1 To intORCAYoyakuNaiyoCount

            If strORCAYoyakuNaiyoCode(i) = strwCode Then
                ORCA_Get_Yoyaku_Naiyo_Name = strORCAYoyakuNaiyo(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Loads the kanricd '0051' rows into strORCAYoyakuRenrakuCode and strORCAYoyakuRenraku from
    ''' slot 1, in kbncd order, and returns how many were read. The count is not stored in
    ''' intORCAYoyakuRenrakuCount, which ORCA_Get_Yoyaku_Renraku_Name searches up to.
    ''' </summary>
    Public Function ORCA_Get_Yoyaku_Renraku() As Integer

        Dim strSQL As String
        Dim rtn As Integer

        Dim intWCnt As Integer
        Dim intWWCnt As Integer
        intWCnt = 0
        intWWCnt = 0
        'ORCA予約連絡データ取得
        For intWCnt = 0 To 20
            ' Only slots 0 to 20 are cleared, so both arrays need at least 21 entries. A 21st row
            ' would be written to index 21, outside the cleared range.
            strORCAYoyakuRenrakuCode(intWCnt) = ""
            strORCAYoyakuRenraku(intWCnt) = ""
        Next
        intWCnt = 0
        Try
            strSQL = "SELECT * FROM tbl_syskanri Where kanricd='0051' AND edyukymd='99999999' ORDER BY kbncd"
            rtn = Execute_QueryNpgSQL(strSQL, 1)

            If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read = True
                    intWCnt = intWCnt + 1
                    If Not IsDBNull(NpgsqlDataRdr.Item("kbncd")) Then
                        strORCAYoyakuRenrakuCode(intWCnt) = NpgsqlDataRdr.Item("kbncd").ToString.Trim
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("kanritbl")) Then
                        ' Keeps at most the first 20 characters of kanritbl, so a 35-character
                        ' value is cut to characters 0 to 19 and then trimmed.
                        intWWCnt = NpgsqlDataRdr.Item("kanritbl").ToString.Trim.Length
                        If intWWCnt > 20 Then
                            intWWCnt = 20
                        End If
                        strORCAYoyakuRenraku(intWCnt) = NpgsqlDataRdr.Item("kanritbl").ToString.Substring(0, intWWCnt).Trim
                    End If
                Loop
                ' The reader is closed only when rows were returned.
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            ' After a failure the count reads 0, but the slots filled before the exception keep
            ' their values.
            intWCnt = 0
            MessageBox.Show(ex.Message)
        End Try

        Return intWCnt

    End Function

    ''' <summary>
    ''' Same lookup as ORCA_Get_Yoyaku_Naiyo_Name, bounded by intORCAYoyakuRenrakuCount. The first
    ''' match wins, and "" is returned on a miss.
    ''' </summary>
    Public Function ORCA_Get_Yoyaku_Renraku_Name(ByVal strwCode As String) As String
        ORCA_Get_Yoyaku_Renraku_Name = ""
        For i As Integer = 1 To intORCAYoyakuRenrakuCount
            If strORCAYoyakuRenrakuCode(i) = strwCode Then
                ORCA_Get_Yoyaku_Renraku_Name = strORCAYoyakuRenraku(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Same lookup over the reception-content arrays, bounded by intORCAUketukeNaiyoCount.
    ''' </summary>
    Public Function ORCA_Get_UketukeNaiyo_Name(ByVal strwCode As String) As String
        ORCA_Get_UketukeNaiyo_Name = ""
        For i As Integer = 1 To intORCAUketukeNaiyoCount
            If strORCAUketukeNaiyoCode(i) = strwCode Then
                ORCA_Get_UketukeNaiyo_Name = strORCAUketukeNaiyo(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' 日本のSJISを指定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Set_SJIS() As Integer
        ' Runs directly on NpgsqlConn, so the connection must already be open. Any exception,
        ' including a closed connection, gives -1, and success gives 0.
        Try
            Dim cmd As New NpgsqlCommand("set client_encoding = sjis ;", NpgsqlConn)
            cmd.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 患者IDを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_GetID(ByVal strWPTCode As String) As Integer
        ' The patient is looked up by number (@p0), and the results go to the shared strWORCA_*
        ' fields, not to the return value. It returns 0 even when no patient matches, so callers
        ' must check strWORCA_PTNumber. It returns -1 only on an exception.
        Dim strWID As String = ""
        Try
            ' The fields are cleared first so that a miss never leaves the previous patient's
            ' values.
            strWORCA_PTNumber = ""
            strWORCA_PTName = ""
            strWORCA_PTSex = ""
            strWORCA_PTBirth = ""
            Dim strWSQL As String = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptnum.ptnum=@p0"
            Dim ret As Integer
            ret = Execute_QueryNpgSQL(strWSQL, 1, strWPTCode)

            If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read = True
                    strWID = NpgsqlDataRdr.Item("ptid").ToString()
                    If Not IsDBNull(NpgsqlDataRdr.Item("name")) Then
                        strWORCA_PTName = NpgsqlDataRdr.Item("name").ToString
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("ptnum")) Then
                        strWORCA_PTNumber = NpgsqlDataRdr.Item("ptnum").ToString
                    End If
                    If Not IsDBNull(NpgsqlDataRdr.Item("sex")) Then
                        strWORCA_PTSex = NpgsqlDataRdr.Item("sex").ToString
                    End If
                    ' The raw sex code stored just above is replaced: "1" becomes 男 and any other
                    ' non-null value becomes 女.
                    If Not IsDBNull(NpgsqlDataRdr.Item("sex")) Then
                        If NpgsqlDataRdr.Item("sex").ToString = "1" Then
                            strWORCA_PTSex = "男"
                        Else
                            strWORCA_PTSex = "女"
                        End If
                    End If

                    If Not IsDBNull(NpgsqlDataRdr.Item("birthday")) Then
                        strWORCA_PTBirth = Convert_ORCADate_Wareki2(NpgsqlDataRdr.Item("birthday").ToString)
                    End If
                    ' Only the first row is used.
                    Exit Do
                Loop
                NpgsqlDataRdr.Close()
            End If

            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' ORCAにて前回来院日(処方日)を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_GetZenkaiSyohoDay(ByVal strWPTID As String, ByVal strWka As String, ByVal strWDay As String) As String
        ' Returns the date of the newest outpatient record (nyugaikbn '2') strictly before strWDay
        ' where srykbn2, 3 or 4 is '01'. It goes through Execute_QueryNpgSQL2 and NpgsqlDataRdr2,
        ' so NpgsqlDataRdr is not touched. It returns "" on a miss or an exception.
        ORCA_GetZenkaiSyohoDay = ""
        Try
            Dim strWSQL As String
            Dim strWSQL2 As String
            strWSQL = "SELECT tbl_jyurrk.*,to_date(sryymd,'YYYY/MM/DD') as SyohoDay FROM tbl_jyurrk"

            strWSQL2 = " WHERE ptid=@p0 AND nyugaikbn='2' AND sryymd<@p1"
            strWSQL2 &= " AND (srykbn2='01' or srykbn3='01' or srykbn4='01')"

            ' When strWka is empty, the department filter is left out, but strWka is still passed
            ' as the third argument.
            If strWka.Length > 0 Then
                strWSQL2 &= " AND sryka=@p2"
            End If
            ' Up to three rows are fetched, but the loop reads only the first, which is the
            ' newest.
            strWSQL2 &= " ORDER BY sryymd DESC LIMIT 3 OFFSET 0"
            Dim ret As Integer
            ret = Execute_QueryNpgSQL2(strWSQL & strWSQL2, 1, strWPTID, strWDay, strWka)

            If Not NpgsqlDataRdr2 Is Nothing AndAlso NpgsqlDataRdr2.HasRows Then
                Do While NpgsqlDataRdr2.Read = True
                    If Not IsDBNull(NpgsqlDataRdr2.Item("Syohoday")) Then
                        ORCA_GetZenkaiSyohoDay = NpgsqlDataRdr2.Item("Syohoday").ToString
                    End If
                    Exit Do
                Loop
                NpgsqlDataRdr2.Close()
            End If
            Return ORCA_GetZenkaiSyohoDay
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' ORCAにて前回来院日(処方日)を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_GetZenkaiSyohoDay2(ByVal strWPTID As String, ByVal strWka As String, ByVal strWDay As String, ByVal strWWSkipCode As String) As String
        ' Finds the latest day with a nonzero summed count in the monthly day_1 to day_31 columns,
        ' for the patient and department, in months up to strWDay's month. It returns yyyyMM
        ' followed by a two-digit day, or "" on a miss or an exception.
        ORCA_GetZenkaiSyohoDay2 = ""
        Try
            Dim strWSQL As String
            Dim intWRet As Integer
            ' strWDay must be in yyyyMMdd form. Fewer than six characters throws here, and fewer
            ' than eight throws at the day parse. Either way the Catch returns "".
            Dim strWWKey As String = strWDay.Substring(0, 6)
            Dim intWDay As Integer
            Dim intWWDay As Integer
            Dim strWWSCode As String
            Dim strWWZaiNum As String = ""
            Dim strWWSyohoDay As String = ""
            '除外対象項目がある場合は取得
            If Not strWWSkipCode.Length = 0 Then
                strWSQL = "SELECT zainum from tbl_sryact where ptid=@p0 AND nyugaikbn='2' AND sryka=@p1"
                strWSQL &= " AND sryym<=@p2"
                strWSQL &= " AND (srycd1='008500036' or srycd2='008500036' or srycd3='008500036' or srycd4='008500036' or srycd5='008500036') "

                intWRet = Execute_QueryNpgSQL(strWSQL, 1, strWPTID, strWka, strWWKey)

                If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                    Do While NpgsqlDataRdr.Read = True
                        ' Builds a comma list, so zainum 12 and 15 give " AND
                        ' tbl_sryacct_main.zainum Not In (12,15)". If no rows are found, the
                        ' string stays empty and nothing is excluded.
                        If strWWZaiNum.Length = 0 Then
                            strWWZaiNum = NpgsqlDataRdr.Item("zainum").ToString
                        Else
                            strWWZaiNum &= "," & NpgsqlDataRdr.Item("zainum").ToString
                        End If
                    Loop
                    strWWZaiNum = " AND tbl_sryacct_main.zainum Not In (" & strWWZaiNum & ")"
                    NpgsqlDataRdr.Close()
                End If
            End If
            ' Each day column is summed per month over the joined act rows that pass the srysyukbn
            ' and srykbn filters, and the months are ordered newest first.
            strWSQL = "SELECT tbl_sryacct_main.sryym,"
            strWSQL &= "sum(day_1) AS day1,sum(day_2) AS day2,sum(day_3) AS day3,sum(day_4) AS day4,sum(day_5) AS day5,"
            strWSQL &= "sum(day_6) AS day6,sum(day_7) AS day7,sum(day_8) AS day8,sum(day_9) AS day9,sum(day_10) AS day10,"
            strWSQL &= "sum(day_11) AS day11,sum(day_12) AS day12,sum(day_13) AS day13,sum(day_14) AS day14,sum(day_15) AS day15,"
            strWSQL &= "sum(day_16) AS day16,sum(day_17) AS day17,sum(day_18) AS day18,sum(day_19) AS day19,sum(day_20) AS day20,"
            strWSQL &= "sum(day_21) AS day21,sum(day_22) AS day22,sum(day_23) AS day23,sum(day_24) AS day24,sum(day_25) AS day25,"
            strWSQL &= "sum(day_26) AS day26,sum(day_27) AS day27,sum(day_28) AS day28,sum(day_29) AS day29,sum(day_30) AS day30,"
            strWSQL &= "sum(day_31) AS day31 "
            strWSQL &= "FROM tbl_sryacct_main INNER JOIN tbl_sryact ON (tbl_sryacct_main.zainum = tbl_sryact.zainum) AND (tbl_sryacct_main.ptid = tbl_sryact.ptid) AND "
            strWSQL &= "(tbl_sryacct_main.sryka = tbl_sryact.sryka) AND (tbl_sryacct_main.sryym = tbl_sryact.sryym) AND (tbl_sryacct_main.srykbn = tbl_sryact.srykbn) "
            strWSQL &= "WHERE "
            strWSQL &= "(tbl_sryact.srysyukbn<>'290' AND (tbl_sryact.srysyukbn>'147' AND tbl_sryact.srysyukbn<'235') ) "
            strWSQL &= " AND (tbl_sryacct_main.srykbn='21' or tbl_sryacct_main.srykbn='22' or tbl_sryacct_main.srykbn='23' or tbl_sryacct_main.srykbn='14') "
            strWSQL &= "AND tbl_sryacct_main.ptid=@p0"
            strWSQL &= " AND tbl_sryacct_main.nyugaikbn='2' AND tbl_sryacct_main.sryka=@p1"
            strWSQL &= " AND tbl_sryacct_main.sryym<=@p2"
            strWSQL &= strWWZaiNum
            strWSQL &= " GROUP BY tbl_sryacct_main.sryym ORDER BY tbl_sryacct_main.sryym DESC"

            intWRet = Execute_QueryNpgSQL(strWSQL, 1, strWPTID, strWka, strWWKey)

            If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read = True
                    '日が指定されていたら指定日をMAXとする
                    If strWWKey = NpgsqlDataRdr.Item("sryym").ToString Then
                        intWWDay = Integer.Parse(strWDay.Substring(6, 2))
                    Else
                        intWWDay = 31
                    End If
                    For intWDay = intWWDay To 1 Step -1
                        strWWSCode = "day" & intWDay.ToString
                        If Not IsDBNull(NpgsqlDataRdr.Item(strWWSCode)) Then
                            If Not NpgsqlDataRdr.Item(strWWSCode).ToString = "0" Then
                                ' Day 7 of the month found gives sryym & "07". Exit Do leaves both
                                ' the For and the Do, so the newest nonzero day wins.
                                strWWSyohoDay = NpgsqlDataRdr.Item("sryym").ToString & intWDay.ToString("00")
                                Exit Do
                            End If
                        End If
                    Next
                Loop
                NpgsqlDataRdr.Close()
                ' Stays "" when every scanned day sums to 0.
                ORCA_GetZenkaiSyohoDay2 = strWWSyohoDay
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return ORCA_GetZenkaiSyohoDay2
    End Function

    ''' <summary>
    ''' ORCAにて前回来院日(処方日)を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_GetZenkaiSyohoDay3(ByVal strWPTNum As String, ByVal strWka As String, ByVal strWDay As String) As String
        ' Like ORCA_GetZenkaiSyohoDay, but it finds the patient by number through tbl_ptnum and
        ' accepts "yyyy/MM/dd" by removing the slashes. It uses NpgsqlDataRdr, and it also leaves
        ' the matched ptid in strNowPatientID.
        ORCA_GetZenkaiSyohoDay3 = ""
        Try
            Dim strWSQL As String
            Dim strWSQL2 As String

            Dim strWDay2 As String

            strWDay2 = strWDay.Replace("/", "")

            strWSQL = "SELECT tbl_jyurrk.ptid,to_date(sryymd,'yyyyMMdd') as SyohoDay FROM tbl_jyurrk"
            strWSQL &= " INNER JOIN tbl_ptnum ON tbl_jyurrk.ptid=tbl_ptnum.ptid"

            strWSQL2 = " WHERE ptnum=@p0 AND nyugaikbn='2' AND sryymd<@p1"
            strWSQL2 &= " AND (srykbn2='01' or srykbn3='01' or srykbn4='01')"

            If strWka.Length > 0 Then
                strWSQL2 &= " AND sryka=@p2"
            End If
            strWSQL2 &= " ORDER BY sryymd DESC LIMIT 3 OFFSET 0"

            ' Cleared before the query, so a miss leaves strNowPatientID empty.
            strNowPatientID = ""

            Dim ret As Integer
            ret = Execute_QueryNpgSQL(strWSQL & strWSQL2, 1, strWPTNum, strWDay2, strWka)

            If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read = True
                    If Not IsDBNull(NpgsqlDataRdr.Item("Syohoday")) Then
                        ORCA_GetZenkaiSyohoDay3 = NpgsqlDataRdr.Item("Syohoday").ToString
                    End If

                    ' Set even when SyohoDay is null, as long as a row was found.
                    strNowPatientID = NpgsqlDataRdr.Item("ptid").ToString.Trim
                    Exit Do
                Loop
                NpgsqlDataRdr.Close()
            End If
            Return ORCA_GetZenkaiSyohoDay3
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ORCA連動整理No用の空Dummyデーター作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_Insert_UketukeData(ByVal strWUNum As String, ByVal strWPTID As String, ByVal strWPTName As String, _
                                            ByVal strWKa As String, ByVal strWDrCode As String, ByVal strWNaiyo As String) As Integer

        ' Today's dummy reception row (ukeid 0) keeps the last reception number in its ptid
        ' column. This reads that number, inserts a reception with the number plus 1, and then
        ' writes the new number back into the dummy row. strWUNum is ByVal, so the number used
        ' does not reach the caller.
        Dim s As Date
        s = Date.Now
        Dim strWSQL, strWSQL2 As String
        Dim strWDay, strWTime As String

        ' Day and time come from the same Date.Now, so ukeymd, creymd, upymd, uketime and uphms
        ' all agree.
        strWDay = s.ToString("yyyyMMdd")
        strWTime = s.ToString("HHmmss")
        Dim intWRet As Integer
        Dim strWWUNum As String = ""

        Try
            'ダミーデータ(受付ID=0)がある場合はその後の連番を返す
            strWSQL = "SELECT * FROM tbl_uketuke " & _
                        " where ukeymd='" & strWDay & "' AND ukeid=0"
            intWRet = Execute_QueryNpgSQL(strWSQL, 1)

            If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read = True
                    ' When several dummy rows exist, the last one read supplies the counter.
                    strWWUNum = NpgsqlDataRdr.Item("ptid").ToString
                Loop
                NpgsqlDataRdr.Close()
            End If
            Dim intWUNum As Integer
            '連番記録があればそのIDを セット
            '記録がなければ1をセット
            If strWWUNum.Length > 0 Then
                ' A counter of 4 gives ukeid 5. A non-numeric ptid throws, and the function
                ' returns -1. A dummy row created by ORCA_Insert_UketukeData_First starts at 1, so
                ' the first reception after it gets 2.
                intWUNum = Integer.Parse(strWWUNum) + 1
                strWUNum = intWUNum.ToString
            Else
                ' With no dummy row, number 1 is used, and the later UPDATE matches no row.
                strWUNum = "1"
            End If


            strWSQL = "INSERT INTO tbl_uketuke(ukeymd,ukeid,uketime,ptid,name,sryka,srynaiyo,opid,creymd,upymd,uphms,hospnum"

            ' Day, number and time are concatenated into the SQL. Patient id, name, department and
            ' content go in as @p0 to @p3, with hospnum fixed at 1.
            strWSQL2 = " Values ('" & strWDay & "'," & strWUNum & ",'" & strWTime & "',@p0,@p1,@p2,"
            strWSQL2 &= "@p3,'ormaster','" & strWDay & "','" & strWDay & "','" & strWTime & "',1"

            ' drcd is written only for a non-empty doctor code. Otherwise @p4 is not referenced.
            If strWDrCode.Length > 0 Then
                strWSQL &= ",drcd)"
                strWSQL2 &= " ,@p4)"
            Else
                strWSQL &= ")"
                strWSQL2 &= ")"
            End If

            intWRet = Execute_QueryNpgSQL(strWSQL & strWSQL2, 0, strWPTID, strWPTName, strWKa, strWNaiyo, strWDrCode)
            ' The counter is advanced only when the insert did not return -1.
            If intWRet <> -1 Then

                strWSQL = "UPDATE tbl_uketuke SET ptid=" & strWUNum & " where ukeymd='" & strWDay & "' AND ukeid=0"

                intWRet = Execute_QueryNpgSQL(strWSQL, 0)

            End If
        Catch ex As Exception
            Return -1
        End Try

        ' 登録か連番の更新が失敗したら-1
        Return If(intWRet = -1, -1, 0)

    End Function

    ''' <summary>
    ''' ORCA連動時、ダミーの受付データを先頭に作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_Insert_UketukeData_First() As Integer

        ' Creates today's ukeid 0 counter row with ptid 1, but only when it does not exist yet.
        ' This method has no Try, so query exceptions reach the caller. It returns the SELECT
        ' result when the row exists, and the INSERT result otherwise.
        Dim s As Date

        Dim intWRet As Integer

        Dim strWSQL As String
        Dim strWDay, strWTime As String

        s = Date.Now

        strWDay = s.ToString("yyyyMMdd")
        strWTime = s.ToString("HHmmss")

        strWSQL = "SELECT * FROM tbl_uketuke where ukeymd='" & strWDay & "' AND ukeid=0"
        intWRet = Execute_QueryNpgSQL(strWSQL, 1)

        If Not NpgsqlDataRdr Is Nothing AndAlso NpgsqlDataRdr.HasRows Then
            ' The row already exists, so the reader is only closed.
            NpgsqlDataRdr.Close()

        Else
            strWSQL = "INSERT INTO tbl_uketuke(ukeymd,ukeid,ptid,hospnum,opid,creymd,upymd,uphms) "
            strWSQL &= "Values ('" & strWDay & "',0,1,1,'ormaster','" & strWDay & "','" & strWDay & "','" & strWTime & "')"
            intWRet = Execute_QueryNpgSQL(strWSQL, 0)
        End If
        Return intWRet

    End Function

    Public Function ORCA_Set_NyukinHoho(ByVal strWCode As String) As String
        ORCA_Set_NyukinHoho = ""
        Try
            ' Same code-to-name lookup over slots 1 to intORCANyukinCount, returning "" on a miss.
            For i As Integer = 1 To intORCANyukinCount

                If strWCode = strORCANyukinCode(i) Then
                    ORCA_Set_NyukinHoho = strORCANyukinName(i)
                    Exit For
                End If
            Next

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' 予約連絡印字を解除する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ORCA_Update_Yoyaku_Print_Flag(ByVal strwID As String, ByVal strWDay As String, ByVal strWKa As String) As Integer

        ' Sets kakren to '6' on every appointment matching the patient, day and department. The
        ' result of Execute_QueryNpgSQL is returned unchanged.
        Dim intwErr As Integer = 0

        Dim strWSQL As String

        ' Slashes are removed so that "yyyy/MM/dd" input matches the stored yykymd.
        strWDay = strWDay.Replace("/", "")
        strWSQL = "UPDATE tbl_yyk SET kakren='6' " & _
                     " where ptid=@p0 AND yykymd=@p1 AND sryka=@p2"
        intwErr = Execute_QueryNpgSQL(strWSQL, 0, strwID, strWDay, strWKa)

        Return intwErr

    End Function

#End Region

End Module
