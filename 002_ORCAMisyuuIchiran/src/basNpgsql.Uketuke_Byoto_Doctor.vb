' Reads reservation, reception, ward and doctor data from the ORCA PostgreSQL database into
' module-level arrays and strings, which callers read after each call. Every query goes through
' Execute_QueryNpgSQL and is read from the shared NpgsqlDataRdr, except ORCA_Get_Comment2, which
' uses Open_ORCA_DB2, Execute_QueryNpgSQL2 and NpgsqlDataRdr2. The ward and doctor loaders fill
' arrays from index 1 and return a row count. The lookup functions then scan those arrays up to
' intORCAByotoCount or intORCADoctorCount. The loaders therefore have to run, and those counts
' have to be set, before any lookup can find a name.
Option Strict Off
Option Explicit On

Imports Npgsql
Imports System.Data.SqlServerCe
Imports System

Imports VB = Microsoft.VisualBasic

Partial Module basNpgsql

    ' Set Reader


    Public Function ORCA_GetYoyaku_Ka2(ByVal strwPTid As String, ByVal strWYDay As String, ByVal strWKa As String) As Integer
        ' i is both the last filled slot and the return value, so it has to stay in step with what
        ' was written to the strWYoyaku arrays.
        Dim Ret, i As Integer
        Dim strWSQL, strWTime As String

        ORCA_GetYoyaku_Ka2 = 0
        Ret = 0

        Try

            ' Clears slots 0 through 5 so that no result from an earlier patient is left behind in
            ' the shared arrays.
            For i = 0 To 5
                strWYoyakuDay(i) = ""
                strWYoyakuTime(i) = ""
                strWYoyakuKa(i) = ""
                strWYoyakuDoctor(i) = ""
                strWYoyakuNaiyo(i) = ""
                strWYoyakuMemo(i) = ""
                strWYoyakuKakunin(i) = ""
                strWYoyakuKubun(i) = ""
                strWYoyakuMark(i) = ""

            Next

            ' The LEFT JOIN keeps reservations that have no comment row, in which case comment
            ' reads as DBNull and the memo stays blank.
            strWSQL = "select  tbl_yyk.*,tbl_yykcom.comment FROM tbl_yyk LEFT JOIN tbl_yykcom ON (tbl_yyk.yykid = tbl_yykcom.yykid) AND (tbl_yyk.yykymd = tbl_yykcom.yykymd) AND (tbl_yyk.yyktime = tbl_yykcom.keyyyktime) " & _
                    " Where ptid='" & Replace(strwPTid, "'", "''") & "'" & _
                    " AND tbl_yyk.yykid<>0"
            ' strWYDay is passed ByVal, so removing the slashes does not change the caller's
            ' string; for example "2024/04/01" becomes "20240401" to match yykymd.
            If strWYDay.Length <> 0 Then
                strWYDay = strWYDay.Replace("/", "")
                strWSQL = strWSQL & " AND tbl_yyk.yykymd='" & Replace(strWYDay, "'", "''") & "'"
            Else
                ' An empty day means today's reservations, built in the same yyyyMMdd form as the
                ' stored column.
                strWSQL = strWSQL & " AND tbl_yyk.yykymd='" & DateTime.Today.ToString("yyyyMMdd") & "'"
            End If
            strWSQL = strWSQL & " ORDER BY yyktime,sryka"

            ' Slot 1 is kept for the sryka "08" row, so other rows start at slot 2 because i is
            ' raised before each write.
            i = 1
            Ret = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                ' Rows arrive in time order, so slots 2 and up follow reservation time. An "08"
                ' row never moves i, so with one "08" row and two others the function returns 3.
                Do While (NpgsqlDataRdr.Read())
                    ' More than one "08" row keeps reusing slot 1. A later row overwrites only the
                    ' fields that are not null in it.
                    If NpgsqlDataRdr("sryka").ToString = "08" Then
                        If IsDBNull(NpgsqlDataRdr("yykymd")) = False Then strWYoyakuDay(1) = Convert_ORCADate(NpgsqlDataRdr("yykymd").ToString)
                        If IsDBNull(NpgsqlDataRdr("yyktime")) = False Then
                            strWTime = NpgsqlDataRdr("yyktime").ToString
                            ' A blank time becomes "0001" and shows as "00:01". A short value is
                            ' zero-padded, so "930" becomes "0930" and then "09:30".
                            If strWTime.Trim.Length = 0 Then
                                strWTime = "0001"
                            Else
                                strWTime = strWTime.PadLeft(4, Convert.ToChar("0"))
                            End If
                            strWYoyakuTime(1) = strWTime.Substring(0, 2) + ":" + strWTime.Substring(2, 2)
                        End If
                        If IsDBNull(NpgsqlDataRdr("sryka")) = False Then
                            strWYoyakuKa(1) = NpgsqlDataRdr("sryka").ToString
                            ' The mark "○" is set only where the reservation's department equals
                            ' the strWKa passed in.
                            If strWKa = strWYoyakuKa(1) Then
                                strWYoyakuMark(1) = "○"
                            End If
                        End If
                        If IsDBNull(NpgsqlDataRdr("drcd")) = False Then strWYoyakuDoctor(1) = NpgsqlDataRdr("drcd").ToString
                        If IsDBNull(NpgsqlDataRdr("srynaiyo")) = False Then strWYoyakuNaiyo(1) = NpgsqlDataRdr("srynaiyo").ToString
                        If IsDBNull(NpgsqlDataRdr("kakren")) = False Then strWYoyakuKakunin(1) = NpgsqlDataRdr("kakren").ToString
                        If IsDBNull(NpgsqlDataRdr("comment")) = False Then strWYoyakuMemo(1) = NpgsqlDataRdr("comment").ToString
                        If IsDBNull(NpgsqlDataRdr("yykkbn")) = False Then strWYoyakuKubun(1) = NpgsqlDataRdr("yykkbn").ToString
                    Else
                        ' Each row other than "08" takes the next slot, from 2 upward.
                        i = i + 1
                        If IsDBNull(NpgsqlDataRdr("yykymd")) = False Then strWYoyakuDay(i) = Convert_ORCADate(NpgsqlDataRdr("yykymd").ToString)
                        If IsDBNull(NpgsqlDataRdr("yyktime")) = False Then
                            strWTime = NpgsqlDataRdr("yyktime").ToString
                            If strWTime.Trim.Length = 0 Then
                                strWTime = "0001"
                            Else
                                strWTime = strWTime.PadLeft(4, Convert.ToChar("0"))
                            End If
                            strWYoyakuTime(i) = strWTime.Substring(0, 2) + ":" + strWTime.Substring(2, 2)
                        End If
                        If IsDBNull(NpgsqlDataRdr("sryka")) = False Then
                            strWYoyakuKa(i) = NpgsqlDataRdr("sryka").ToString
                            If strWKa = strWYoyakuKa(i) Then
                                strWYoyakuMark(i) = "○"
                            End If
                        End If
                        If IsDBNull(NpgsqlDataRdr("drcd")) = False Then strWYoyakuDoctor(i) = NpgsqlDataRdr("drcd").ToString
                        If IsDBNull(NpgsqlDataRdr("srynaiyo")) = False Then strWYoyakuNaiyo(i) = NpgsqlDataRdr("srynaiyo").ToString
                        If IsDBNull(NpgsqlDataRdr("kakren")) = False Then strWYoyakuKakunin(i) = NpgsqlDataRdr("kakren").ToString
                        If IsDBNull(NpgsqlDataRdr("comment")) = False Then strWYoyakuMemo(i) = NpgsqlDataRdr("comment").ToString
                        If IsDBNull(NpgsqlDataRdr("yykkbn")) = False Then strWYoyakuKubun(i) = NpgsqlDataRdr("yykkbn").ToString
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            ' On any exception the count is 0, even if some slots were already filled before the
            ' failure.
            i = 0
        End Try

        ' If neither slot 1 nor slot 2 received a date, the result is 0. If there are no "08"
        ' rows, slot 1 stays empty and the function still returns 1 plus the number of other rows,
        ' so callers should not assume slot 1 is filled.
        If strWYoyakuDay(1).Length = 0 AndAlso strWYoyakuDay(2).Length = 0 Then
            i = 0
        End If

        ORCA_GetYoyaku_Ka2 = i
    End Function

    ''' <summary>
    ''' Looks up a patient by patient number and finds that patient's reception on strWDay in a
    ''' single joined query.
    ''' </summary>
    Public Function ORCA_GetID_Uketuke(ByVal strWPTCode As String, ByVal strWDay As String) As Integer
        Dim strWSQL, strWPTid As String
        strWPTid = ""

        Try
            ' The shared result strings are reset first, so a patient or day with no match leaves
            ' them all blank. strWORCA_YoyakuTime is cleared here but never set by this function.
            strWORCA_UkeNumber = ""
            strWORCA_UkeTime = ""
            strWORCA_YoyakuTime = ""
            strWORCA_PTNumber = ""
            strWORCA_PTName = ""
            strWORCA_PTSex = ""
            strWORCA_PTBirth = ""

            ' Because the WHERE clause tests tbl_uketuke.ukeymd, a patient with no reception that
            ' day returns no row despite the LEFT JOIN.
            strWSQL = "SELECT tbl_ptnum.ptnum, tbl_ptinf.kananame, tbl_ptinf.name, tbl_ptinf.sex, tbl_ptinf.birthday, " & _
                         "tbl_uketuke.ukeymd, tbl_uketuke.ukeid, tbl_uketuke.uketime, tbl_uketuke.yyktime " & _
                         "FROM (tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid) " & _
                         "LEFT JOIN tbl_uketuke ON tbl_ptnum.ptid = tbl_uketuke.ptid " & _
                         "WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "' AND tbl_uketuke.ukeymd='" & Replace(strWDay, "'", "''") & "'" & _
                         " AND tbl_uketuke.ukeid<>0"

            ' The value from Execute_QueryNpgSQL is overwritten below, so success always returns 0
            ' whether or not a row was found.
            ORCA_GetID_Uketuke = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While (NpgsqlDataRdr.Read())
                    If IsDBNull(NpgsqlDataRdr("ukeid")) = False Then strWORCA_UkeNumber = NpgsqlDataRdr("ukeid").ToString
                    ' uketime is split as HHmm, so "0915" becomes "09:15". A value shorter than
                    ' four characters makes Substring throw, and the function then returns -1.
                    If IsDBNull(NpgsqlDataRdr("uketime")) = False Then strWORCA_UkeTime = NpgsqlDataRdr("uketime").ToString.Substring(0, 2) + ":" + NpgsqlDataRdr("uketime").ToString.Substring(2, 2)
                    If IsDBNull(NpgsqlDataRdr("name")) = False Then strWORCA_PTName = NpgsqlDataRdr("name").ToString
                    If IsDBNull(NpgsqlDataRdr("ptnum")) = False Then strWORCA_PTNumber = NpgsqlDataRdr("ptnum").ToString
                    If IsDBNull(NpgsqlDataRdr("sex")) = False Then strWORCA_PTSex = NpgsqlDataRdr("sex").ToString
                    ' Any non-null sex code other than "1" becomes 女, which replaces the raw code
                    ' stored on the line before.
                    If IsDBNull(NpgsqlDataRdr("sex")) = False Then
                        If NpgsqlDataRdr("sex").ToString = "1" Then
                            strWORCA_PTSex = "男"
                        Else
                            strWORCA_PTSex = "女"
                        End If
                    End If

                    If IsDBNull(NpgsqlDataRdr("birthday")) = False Then strWORCA_PTBirth = Convert_ORCADate_Wareki2(NpgsqlDataRdr("birthday").ToString)

                    ' Only the first matching row is used.
                    Exit Do
                Loop
                NpgsqlDataRdr.Close()
            End If
            ORCA_GetID_Uketuke = 0

        Catch ex As Exception
            ORCA_GetID_Uketuke = -1
        End Try

    End Function


    ''' <summary>
    ''' Does the same job as ORCA_GetID_Uketuke in three steps: patient by number, then reception
    ''' and then reservation for that patient's ptid on strWDay. It also fills strWORCA_YoyakuTime.
    ''' </summary>
    Public Function ORCA_GetID_Uketuke2(ByVal strWPTCode As String, ByVal strWDay As String) As Integer
        Dim strWSQL, strWPTid As String
        strWPTid = ""

        Try
            strWORCA_UkeNumber = ""
            strWORCA_UkeTime = ""
            strWORCA_YoyakuTime = ""
            strWORCA_PTNumber = ""
            strWORCA_PTName = ""
            strWORCA_PTSex = ""
            strWORCA_PTBirth = ""

            strWSQL = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid " &
                      "WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "'"

            ORCA_GetID_Uketuke2 = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While (NpgsqlDataRdr.Read())
                    ' ptid is taken from the first patient row and is then placed into the next
                    ' two queries without quotes.
                    strWPTid = NpgsqlDataRdr("ptid").ToString
                    If IsDBNull(NpgsqlDataRdr("name")) = False Then strWORCA_PTName = NpgsqlDataRdr("name").ToString
                    If IsDBNull(NpgsqlDataRdr("ptnum")) = False Then strWORCA_PTNumber = NpgsqlDataRdr("ptnum").ToString
                    If IsDBNull(NpgsqlDataRdr("sex")) = False Then strWORCA_PTSex = NpgsqlDataRdr("sex").ToString
                    If IsDBNull(NpgsqlDataRdr("sex")) = False Then
                        If NpgsqlDataRdr("sex").ToString = "1" Then
                            strWORCA_PTSex = "男"
                        Else
                            strWORCA_PTSex = "女"
                        End If
                    End If

                    If IsDBNull(NpgsqlDataRdr("birthday")) = False Then strWORCA_PTBirth = Convert_ORCADate_Wareki2(NpgsqlDataRdr("birthday").ToString)

                    Exit Do
                Loop
                ' The reception and reservation queries run only inside this If, so an unknown
                ' patient number leaves everything blank and still returns 0.
                NpgsqlDataRdr.Close()

                ' Only the first reception row that day is read. A patient with no reception keeps
                ' a blank number and time, while the reservation step still runs.
                strWSQL = "SELECT  tbl_uketuke.* FROM tbl_uketuke WHERE tbl_uketuke.ptid=" & strWPTid & " AND tbl_uketuke.ukeymd='" & Replace(strWDay, "'", "''") & "'" &
                           " AND tbl_uketuke.ukeid<>0"
                ORCA_GetID_Uketuke2 = Execute_QueryNpgSQL(strWSQL, 1)
                If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                    Do While (NpgsqlDataRdr.Read())
                        If IsDBNull(NpgsqlDataRdr("ukeid")) = False Then strWORCA_UkeNumber = NpgsqlDataRdr("ukeid").ToString
                        If IsDBNull(NpgsqlDataRdr("uketime")) = False Then strWORCA_UkeTime = NpgsqlDataRdr("uketime").ToString.Substring(0, 2) + ":" + NpgsqlDataRdr("uketime").ToString.Substring(2, 2)
                        Exit Do
                    Loop
                End If

                ' The reservation time uses the same HHmm split as the reception time, and only
                ' the first row is used.
                strWSQL = "SELECT  tbl_yyk.* FROM tbl_yyk WHERE tbl_yyk.ptid=" & strWPTid & " AND tbl_yyk.yykymd='" & Replace(strWDay, "'", "''") & "'" &
                           " AND tbl_yyk.yykid<>0"
                ORCA_GetID_Uketuke2 = Execute_QueryNpgSQL(strWSQL, 1)
                If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                    Do While (NpgsqlDataRdr.Read())
                        If IsDBNull(NpgsqlDataRdr("yyktime")) = False Then strWORCA_YoyakuTime = NpgsqlDataRdr("yyktime").ToString.Substring(0, 2) + ":" + NpgsqlDataRdr("yyktime").ToString.Substring(2, 2)
                        Exit Do
                    Loop
                End If

            End If
            ' The intermediate query results are discarded, and 0 means only that no exception
            ' occurred.
            ORCA_GetID_Uketuke2 = 0

        Catch ex As Exception
            ORCA_GetID_Uketuke2 = -1
        End Try

    End Function

    '*******************  ORCAマスタ用　******************************

    Public Function ORCA_Get_Byoto_Data() As Integer
        Dim strWSQL As String
        Dim Ret, i As Integer

        ORCA_Get_Byoto_Data = 0
        i = 0

        ' Indexes 0 through 50 are cleared. strORCAByotoNyuinName is cleared here but not filled
        ' by this function.
        For i = 0 To 50
            strORCAByotoCode(i) = ""
            strORCAByotoName(i) = ""
            strORCAByotoNyuinCode(i) = ""
            strORCAByotoNyuinName(i) = ""
        Next

        i = 0

        Try

            ' Only management rows with kanricd 5001 and edyukymd '99999999' are read, ordered by
            ' kbncd, so the array index follows code order.
            strWSQL = "SELECT * FROM tbl_syskanri Where kanricd='5001'" &
                      " AND edyukymd='99999999' ORDER BY kbncd"

            Ret = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While (NpgsqlDataRdr.Read())
                    ' Filling starts at index 1, so the returned count is also the highest filled
                    ' index.
                    i = i + 1
                    If IsDBNull(NpgsqlDataRdr("kbncd")) = False Then strORCAByotoCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    If IsDBNull(NpgsqlDataRdr("kanritbl")) = False Then
                        ' The name is the trimmed slice that GARROLIO_MidB returns from start 3,
                        ' length 20. The second field comes from start 57, length 9 and is not
                        ' trimmed.
                        strORCAByotoName(i) = GARROLIO_MidB(NpgsqlDataRdr("kanritbl").ToString.Trim, 3, 20).Trim
                        strORCAByotoNyuinCode(i) = GARROLIO_MidB(NpgsqlDataRdr("kanritbl").ToString.Trim, 57, 9)
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            ' A failure returns 0, even though some entries may already have been written.
            i = 0
        End Try

        ORCA_Get_Byoto_Data = i
    End Function

    '**********************************
    Public Function ORCA_Get_ByotoName(ByVal strwCode As String) As String
        Dim strWname As String
        Dim iloop As Integer

        strWname = ""

        ' Only entries up to intORCAByotoCount are searched, so that count has to reflect the
        ' loaded rows.
        For iloop = 1 To intORCAByotoCount
            If strORCAByotoCode(iloop) = strwCode Then
                strWname = strORCAByotoName(iloop)
                Exit For
            End If
        Next

        ORCA_Get_ByotoName = strWname
    End Function

    ''' <summary>
    ''' Fetches the patient comment that matches all five key values. rennum and hospnum default to
    ''' "0" when not passed.
    ''' </summary>
    Public Function ORCA_Get_Comment(ByVal strWPTID As String, ByVal strWCD1 As String, ByVal strWZaiNum As String, _
                            Optional ByVal strWRenNum As String = "0", Optional ByVal strWHospNum As String = "0") As String
        Dim Ret As Integer
        Dim strWSQL, strWWhere, strWRet As String

        strWSQL = ""
        strWWhere = ""
        strWRet = ""

        Try
            strWSQL = "SELECT * FROM tbl_ptcom"
            strWWhere = " WHERE ptid='" & Replace(strWPTID, "'", "''") & "' AND srycd='" & Replace(strWCD1, "'", "''") & "'" &
                        " AND zainum='" & Replace(strWZaiNum, "'", "''") & "'" &
                        " AND rennum='" & Replace(strWRenNum, "'", "''") & "'" &
                        " AND hospnum='" & Replace(strWHospNum, "'", "''") & "'"

            Ret = Execute_QueryNpgSQL(strWSQL & strWWhere, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                ' If several rows match, the last row read wins. No row, or any exception, gives
                ' "".
                Do While (NpgsqlDataRdr.Read())
                    strWRet = NpgsqlDataRdr("inputcoment").ToString.Trim
                Loop
            End If

        Catch ex As Exception
            strWRet = ""
        End Try

        ORCA_Get_Comment = strWRet

    End Function


    ''' <summary>
    ''' Runs the same lookup as ORCA_Get_Comment on the second connection and reader. NpgsqlDataRdr
    ''' is not touched, so a read in progress on it is left as it is.
    ''' </summary>
    Public Function ORCA_Get_Comment2(ByVal strWPTID As String, ByVal strWCD1 As String, ByVal strWZaiNum As String, _
                            Optional ByVal strWRenNum As String = "0", Optional ByVal strWHospNum As String = "0") As String
        Dim Ret As Integer
        Dim strWSQL, strWWhere, strWRet As String

        strWSQL = ""
        strWWhere = ""
        strWRet = ""

        Try
            ' Open_ORCA_DB2 is called on every call, before the query goes through
            ' Execute_QueryNpgSQL2.
            Ret = Open_ORCA_DB2()
            strWSQL = "SELECT * FROM tbl_ptcom"
            strWWhere = " WHERE ptid='" & Replace(strWPTID, "'", "''") & "' AND srycd='" & Replace(strWCD1, "'", "''") & "'" &
                        " AND zainum='" & Replace(strWZaiNum, "'", "''") & "'" &
                        " AND rennum='" & Replace(strWRenNum, "'", "''") & "'" &
                        " AND hospnum='" & Replace(strWHospNum, "'", "''") & "'"

            Ret = Execute_QueryNpgSQL2(strWSQL & strWWhere, 1)
            If NpgsqlDataRdr2 IsNot Nothing AndAlso NpgsqlDataRdr2.HasRows Then
                Do While (NpgsqlDataRdr2.Read())
                    strWRet = NpgsqlDataRdr2("inputcoment").ToString.Trim
                Loop
            End If

        Catch ex As Exception
            strWRet = ""
        End Try

        ORCA_Get_Comment2 = strWRet

    End Function


    '*******************  doctor *****************************
    '*******************  ORCAマスタ用　******************************

    Public Function ORCA_Get_Doctor() As Integer
        ' This loader and ORCA_Get_Doctor_Data fill the same doctor arrays, so the one that ran
        ' last decides which form of code the lookups will match.
        Dim strWSQL, strWD As String
        Dim lenWD, Ret, i As Integer

        lenWD = 0
        ORCA_Get_Doctor = 0
        i = 0

        For i = 0 To 50
            strORCADoctorCode(i) = ""
            strORCADoctorName(i) = ""
        Next

        i = 0

        Try

            ' Only codes under kanricd 1010 that begin with "1" are read.
            strWSQL = "SELECT * FROM tbl_syskanri Where kanricd='1010'" &
                      " AND kbncd Like '1%' AND " &
                      " edyukymd='99999999' ORDER BY kbncd"

            Ret = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While (NpgsqlDataRdr.Read())
                    i = i + 1
                    If IsDBNull(NpgsqlDataRdr("kbncd")) = False Then
                        strWD = NpgsqlDataRdr("kbncd").ToString.Trim
                        lenWD = strWD.Length()
                        ' The leading "1" is dropped, so a kbncd of "10002" is stored as "0002". A
                        ' kbncd of just "1" becomes "".
                        strORCADoctorCode(i) = strWD.Substring(1, lenWD - 1)
                    End If
                    ' The doctor name is the trimmed GARROLIO_MidB slice from start 97, length 40,
                    ' taken from the untrimmed kanritbl text.
                    If IsDBNull(NpgsqlDataRdr("kanritbl")) = False Then strORCADoctorName(i) = GARROLIO_MidB(NpgsqlDataRdr("kanritbl").ToString, 97, 40).Trim
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            i = 0
        End Try

        ORCA_Get_Doctor = i
    End Function

    ''' <summary>
    ''' Loads every code under kanricd 1010 as a full trimmed kbncd, without the prefix filter or
    ''' the stripping done in ORCA_Get_Doctor.
    ''' </summary>
    Public Function ORCA_Get_Doctor_Data() As Integer
        Dim strWSQL As String
        Dim Ret, i As Integer

        ORCA_Get_Doctor_Data = 0
        i = 0

        For i = 0 To 50
            strORCADoctorCode(i) = ""
            strORCADoctorName(i) = ""
        Next

        i = 0

        Try

            strWSQL = "SELECT * FROM tbl_syskanri Where kanricd='1010'" &
                      " AND edyukymd='99999999' ORDER BY kbncd"

            Ret = Execute_QueryNpgSQL(strWSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While (NpgsqlDataRdr.Read())
                    ' As with the ward loader, filling starts at index 1 and the return value is
                    ' the number of rows, or 0 on any exception.
                    i = i + 1
                    If IsDBNull(NpgsqlDataRdr("kbncd")) = False Then strORCADoctorCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    If IsDBNull(NpgsqlDataRdr("kanritbl")) = False Then strORCADoctorName(i) = GARROLIO_MidB(NpgsqlDataRdr("kanritbl").ToString, 97, 40).Trim
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            i = 0
        End Try

        ORCA_Get_Doctor_Data = i
    End Function


    '**********************************
    'doctor code
    Public Function ORCA_Get_Doctor_Name(ByVal strwCode As String) As String
        Dim strWname As String
        Dim iloop As Integer

        strWname = ""

        ' The scan stops at intORCADoctorCount, so entries past that count are never found even if
        ' they were loaded.
        For iloop = 1 To intORCADoctorCount
            If strORCADoctorCode(iloop) = strwCode Then
                strWname = strORCADoctorName(iloop)
                Exit For
            End If
        Next

        ORCA_Get_Doctor_Name = strWname
    End Function


    Public Function ORCA_Get_Doctor_Name2(ByVal strwCode As String) As String
        Dim strWname, strWWcode As String
        Dim iloop, lenWD As Integer

        strWname = ""
        strWWcode = strwCode
        lenWD = 0
        ' Drops a leading "1" so that a full kbncd matches codes loaded by ORCA_Get_Doctor. An
        ' empty code matches no doctor and gives "".
        If strWWcode.StartsWith("1") Then
            lenWD = strWWcode.Length()
            strWWcode = strWWcode.Substring(1, lenWD - 1)
        End If

        ' After stripping, "12" is compared as "2", and a code not starting with "1", such as "2",
        ' is compared as given. Only the first match is returned.
        For iloop = 1 To intORCADoctorCount
            If strORCADoctorCode(iloop) = strWWcode Then
                strWname = strORCADoctorName(iloop)
                Exit For
            End If
        Next

        ORCA_Get_Doctor_Name2 = strWname
    End Function

End Module
