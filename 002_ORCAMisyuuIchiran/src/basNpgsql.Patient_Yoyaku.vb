' Loads ORCA patient, insurance and system-table data from PostgreSQL into module-level variables
' that the rest of basNpgsql shares. Each lookup clears its target globals and builds a SQL string
' with any single quote in the key doubled. It runs that through Execute_QueryNpgSQL (or
' Execute_QueryNpgSQL2), then walks the shared reader NpgsqlDataRdr (or NpgsqlDataRdr2) and copies
' columns out, so when several rows come back the last row read wins. Most functions return 0 for
' success and -1 for a miss or an error, while the reservation-list loaders return how many
' entries they filled. ORCA_Get_Yoyaku_Detail_Name only searches what ORCA_Get_Yoyaku_Detail
' loaded.
Imports Npgsql

Partial Module basNpgsql

    '患者ＷＰＴＩＤより
    Public Function ORCA_Get_PatientData2(ByVal strWPTid As String) As Integer

        ' Fills the shared patient globals for the patient whose internal ptid equals strWPTid,
        ' using the second helper and reader, NpgsqlDataRdr2, instead of NpgsqlDataRdr. The fields
        ' are cleared first, so a miss leaves them empty. On a miss the return value is never
        ' assigned and keeps VB's default 0, so only the -1 from an exception separates failure
        ' from success.
        Try
            strORCAPatientCode = ""
            strORCAPatientID = ""
            strORCAPatientKana = ""
            strORCAPatientName = ""
            strORCAPatientBirth = ""
            strORCAPatientSex = ""
            strORCAPatientHomeZip = ""
            strORCAPatientHomeAdd = ""
            strORCAPatientHomeTel = ""
            strORCAPatientHomeTel2 = ""
            strORCAPatientEmail = ""
            Dim intRtn As Integer
            Dim strQuery As String
            ' The join adds ptnum, the patient number, to every tbl_ptinf column. Doubling single
            ' quotes keeps a quote inside the SQL literal, e.g. ab'c becomes 'ab''c'.
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptinf.ptid='" & Replace(strWPTid, "'", "''") & "'"
            intRtn = Execute_QueryNpgSQL2(strQuery, 1)

            If NpgsqlDataRdr2 IsNot Nothing AndAlso NpgsqlDataRdr2.HasRows = True Then
                Do While NpgsqlDataRdr2.Read
                    strORCAPatientCode = NpgsqlDataRdr2.Item("ptnum").ToString.Trim
                    ' The ptid is taken from the argument rather than from the row, since the row
                    ' was matched on it.
                    strORCAPatientID = strWPTid
                    strORCAPatientKana = NpgsqlDataRdr2.Item("kananame").ToString.Trim
                    ' The emptiness test uses the untrimmed name, so a name made only of spaces
                    ' passes and is stored, after trimming, as "".
                    If NpgsqlDataRdr2.Item("name").ToString.Length > 0 Then
                        strORCAPatientName = NpgsqlDataRdr2.Item("name").ToString.Trim
                    End If
                    strORCAPatientBirth = Convert_ORCADate(NpgsqlDataRdr2.Item("birthday").ToString.Trim)
                    ' Only "1" maps to 男. Every other value, including an empty or NULL column,
                    ' maps to 女.
                    If NpgsqlDataRdr2.Item("sex").ToString = "1" Then
                        strORCAPatientSex = "男"
                    Else
                        strORCAPatientSex = "女"
                    End If
                    ' The non-blank tests below trim, but every value after the zip code is stored
                    ' untrimmed.
                    If NpgsqlDataRdr2.Item("home_post").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeZip = NpgsqlDataRdr2.Item("home_post").ToString.Trim
                    End If
                    ' The lot number home_banti is appended directly to the address, with no
                    ' separator, and only when home_adrs itself is non-blank. A lot number without
                    ' an address is dropped.
                    If NpgsqlDataRdr2.Item("home_adrs").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeAdd = NpgsqlDataRdr2.Item("home_adrs").ToString
                        If NpgsqlDataRdr2.Item("home_banti").ToString.Trim.Length > 0 Then
                            strORCAPatientHomeAdd += NpgsqlDataRdr2.Item("home_banti").ToString
                        End If
                    End If
                    If NpgsqlDataRdr2.Item("home_tel1").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel = NpgsqlDataRdr2.Item("home_tel1").ToString
                    End If
                    If NpgsqlDataRdr2.Item("home_tel2").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel2 = NpgsqlDataRdr2.Item("home_tel2").ToString
                    End If
                    If NpgsqlDataRdr2.Item("email").ToString.Trim.Length > 0 Then
                        strORCAPatientEmail = NpgsqlDataRdr2.Item("email").ToString
                    End If
                Loop

                ORCA_Get_PatientData2 = 0
            End If
        Catch ex As Exception
            ' Any exception is shown to the user in a message box titled エラー before -1 is
            ' returned. The other patient loaders below do the same.
            MessageBox.Show(ex.Message, "エラー")
            ORCA_Get_PatientData2 = -1
        End Try

    End Function

    '患者ＷＰＴコードより
    Public Function ORCA_Get_PatientData(ByVal strWPTCode As String) As Integer
        Dim intRtn As Integer
        ORCA_Get_PatientData = 0
        ' Same field mapping as ORCA_Get_PatientData2, but keyed by patient number ptnum and read
        ' through NpgsqlDataRdr. It also clears strORCAPatientHomeAdd2 and keeps the lot number
        ' there instead of appending it to the address.
        Try
            strORCAPatientCode = ""
            strORCAPatientID = ""
            strORCAPatientKana = ""
            strORCAPatientName = ""
            strORCAPatientBirth = ""
            strORCAPatientSex = ""
            strORCAPatientHomeZip = ""
            strORCAPatientHomeAdd = ""
            strORCAPatientHomeAdd2 = ""
            strORCAPatientHomeTel = ""
            strORCAPatientHomeTel2 = ""
            strORCAPatientEmail = ""
            Dim strQuery As String
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "'"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    strORCAPatientCode = NpgsqlDataRdr.Item("ptnum").ToString.Trim
                    ' The ptid is read from the row because the lookup was by patient number.
                    strORCAPatientID = NpgsqlDataRdr.Item("ptid").ToString.Trim
                    strORCAPatientKana = NpgsqlDataRdr.Item("kananame").ToString.Trim
                    If NpgsqlDataRdr.Item("name").ToString.Length > 0 Then
                        strORCAPatientName = NpgsqlDataRdr.Item("name").ToString.Trim
                    End If
                    strORCAPatientBirth = Convert_ORCADate(NpgsqlDataRdr.Item("birthday").ToString.Trim)
                    If NpgsqlDataRdr.Item("sex").ToString = "1" Then
                        strORCAPatientSex = "男"
                    Else
                        strORCAPatientSex = "女"
                    End If
                    If NpgsqlDataRdr.Item("home_post").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeZip = NpgsqlDataRdr.Item("home_post").ToString.Trim
                    End If
                    If NpgsqlDataRdr.Item("home_adrs").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeAdd = NpgsqlDataRdr.Item("home_adrs").ToString
                        If NpgsqlDataRdr.Item("home_banti").ToString.Trim.Length > 0 Then
                            ' The lot number is kept in its own field, so the address line and lot
                            ' number stay separate for the caller.
                            strORCAPatientHomeAdd2 = NpgsqlDataRdr.Item("home_banti").ToString
                        End If
                    End If
                    If NpgsqlDataRdr.Item("home_tel1").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel = NpgsqlDataRdr.Item("home_tel1").ToString
                    End If
                    If NpgsqlDataRdr.Item("home_tel2").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel2 = NpgsqlDataRdr.Item("home_tel2").ToString
                    End If
                    If NpgsqlDataRdr.Item("email").ToString.Trim.Length > 0 Then
                        strORCAPatientEmail = NpgsqlDataRdr.Item("email").ToString
                    End If
                Loop

                ORCA_Get_PatientData = 0
            Else
                ' Unlike ORCA_Get_PatientData2, a missing row or a Nothing reader gives -1 here.
                ORCA_Get_PatientData = -1
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー")
            ORCA_Get_PatientData = -1
        End Try

    End Function

    '患者ＷＰＴコードより
    Public Function ORCA_Get_PatientData_Copy(ByVal strWPTCode As String) As Integer
        Dim intRtn As Integer
        ORCA_Get_PatientData_Copy = 0
        ' Extends ORCA_Get_PatientData with household head, relationship, job, mobile and fax. It
        ' also fills slot 1 of the insurance (strHoken*) and public-expense (strKohi*) arrays from
        ' the patient's insurance combinations.
        Try
            strORCAPatientCode = ""
            strORCAPatientID = ""
            strORCAPatientKana = ""
            strORCAPatientName = ""
            strORCAPatientBirth = ""
            strORCAPatientSex = ""
            strORCAPatientHomeZip = ""
            strORCAPatientHomeAdd = ""
            strORCAPatientHomeAdd2 = ""
            strORCAPatientHomeTel = ""
            strORCAPatientHomeTel2 = ""
            strORCAPatientEmail = ""
            strORCAPatientSetainushi = ""
            strORCAPatientZokugara = ""
            strORCAPatientJob = ""
            strORCAPatientMobile = ""
            strORCAPatientFax = ""
            ' Only slot 1 of these arrays is touched, and other slots keep whatever they held.
            ' strHokenHonka(1) is not cleared here, but it is assigned on every row read.
            strHokenNumber(1) = ""
            strHokenkubun(1) = ""
            strHokenKigo(1) = ""
            strHokenBango(1) = ""
            strKohi2FNumber(1) = ""
            strKohi2JNumber(1) = ""
            strHokenHojo(1) = ""
            strHokenYuko(1) = ""
            strHokenYukoStart(1) = ""
            strHokenKakunin(1) = ""
            strHokenHihoName(1) = ""
            strHokenGetDay(1) = ""
            strKohi1FNumber(1) = ""
            strKohi1JNumber(1) = ""
            strKohiYuko(1) = ""
            strKohiYukoStart(1) = ""
            strKohiKakunin(1) = ""
            Dim strQuery As String
            ' Returns one row per insurance combination in tbl_hkncombi. Its insurance must exist
            ' because of the inner joins, so a patient with no combination gives no rows and -1.
            ' The first public-expense entry, koh1id, is left-joined and is NULL when absent. Its
            ' dates are aliased k_tekstymd and k_tekedymd because tbl_pthkninf has columns with
            ' the same names.
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.*,tbl_hkncombi.hkncombinum, tbl_pthkninf.hknnum, tbl_pthkninf.hknjanum, " _
            & "tbl_pthkninf.hihknjaname, tbl_pthkninf.honkzkkbn, tbl_pthkninf.hojokbn, tbl_pthkninf.contkbn, tbl_pthkninf.kigo, tbl_pthkninf.num, " _
            & "tbl_pthkninf.skkgetymd, tbl_pthkninf.tekstymd, tbl_pthkninf.tekedymd, tbl_ptkohinf.kohnum, tbl_ptkohinf.paykbn, " _
                & "tbl_ptkohinf.ftnjanum, tbl_ptkohinf.jkysnum, tbl_ptkohinf.tekstymd AS k_tekstymd , tbl_ptkohinf.tekedymd AS k_tekedymd " _
            & "FROM (((tbl_ptnum INNER JOIN tbl_ptinf ON tbl_ptnum.ptid = tbl_ptinf.ptid) INNER JOIN tbl_hkncombi ON tbl_ptinf.ptid = tbl_hkncombi.ptid) " _
            & "INNER JOIN tbl_pthkninf ON (tbl_hkncombi.hknid = tbl_pthkninf.hknid) AND (tbl_hkncombi.ptid = tbl_pthkninf.ptid)) LEFT JOIN tbl_ptkohinf " _
            & "ON (tbl_hkncombi.koh1id = tbl_ptkohinf.kohid) AND (tbl_hkncombi.ptid = tbl_ptkohinf.ptid) " _
            & "WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "' ORDER BY tbl_hkncombi.hkncombinum DESC"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                ' Rows arrive in descending hkncombinum and each one overwrites slot 1, so the
                ' values left belong to the lowest-numbered combination. For example, combinations
                ' 3, 2 and 1 are read in that order, and slot 1 ends up holding combination 1.
                Do While NpgsqlDataRdr.Read
                    strORCAPatientCode = NpgsqlDataRdr.Item("ptnum").ToString.Trim
                    strORCAPatientID = NpgsqlDataRdr.Item("ptid").ToString.Trim
                    strORCAPatientKana = NpgsqlDataRdr.Item("kananame").ToString.Trim
                    If NpgsqlDataRdr.Item("name").ToString.Length > 0 Then
                        strORCAPatientName = NpgsqlDataRdr.Item("name").ToString.Trim
                    End If
                    strORCAPatientBirth = Convert_ORCADate(NpgsqlDataRdr.Item("birthday").ToString.Trim)
                    If NpgsqlDataRdr.Item("sex").ToString = "1" Then
                        strORCAPatientSex = "男"
                    Else
                        strORCAPatientSex = "女"
                    End If
                    If NpgsqlDataRdr.Item("home_post").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeZip = NpgsqlDataRdr.Item("home_post").ToString.Trim
                    End If
                    If NpgsqlDataRdr.Item("home_adrs").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeAdd = NpgsqlDataRdr.Item("home_adrs").ToString
                        If NpgsqlDataRdr.Item("home_banti").ToString.Trim.Length > 0 Then
                            strORCAPatientHomeAdd2 = NpgsqlDataRdr.Item("home_banti").ToString
                        End If
                    End If
                    If NpgsqlDataRdr.Item("home_tel1").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel = NpgsqlDataRdr.Item("home_tel1").ToString
                    End If
                    If NpgsqlDataRdr.Item("home_tel2").ToString.Trim.Length > 0 Then
                        strORCAPatientHomeTel2 = NpgsqlDataRdr.Item("home_tel2").ToString
                    End If
                    If NpgsqlDataRdr.Item("email").ToString.Trim.Length > 0 Then
                        strORCAPatientEmail = NpgsqlDataRdr.Item("email").ToString
                    End If
                    If NpgsqlDataRdr.Item("setainusi").ToString.Trim.Length > 0 Then
                        strORCAPatientSetainushi = NpgsqlDataRdr.Item("setainusi").ToString
                    End If
                    If NpgsqlDataRdr.Item("zokugara").ToString.Trim.Length > 0 Then
                        strORCAPatientZokugara = NpgsqlDataRdr.Item("zokugara").ToString
                    End If
                    If NpgsqlDataRdr.Item("job").ToString.Trim.Length > 0 Then
                        strORCAPatientJob = NpgsqlDataRdr.Item("job").ToString
                    End If
                    If NpgsqlDataRdr.Item("keitai_tel").ToString.Trim.Length > 0 Then
                        strORCAPatientMobile = NpgsqlDataRdr.Item("keitai_tel").ToString
                    End If
                    If NpgsqlDataRdr.Item("fax").ToString.Trim.Length > 0 Then
                        strORCAPatientFax = NpgsqlDataRdr.Item("fax").ToString
                    End If

                    strHokenNumber(1) = NpgsqlDataRdr.Item("hknjanum").ToString.Trim
                    strHokenKigo(1) = NpgsqlDataRdr.Item("kigo").ToString.Trim
                    strHokenBango(1) = NpgsqlDataRdr.Item("num").ToString.Trim
                    ' The insurance dates are stored as the raw column text. Unlike the birthday,
                    ' they do not go through Convert_ORCADate.
                    strHokenYuko(1) = NpgsqlDataRdr.Item("tekedymd").ToString.Trim
                    strHokenYukoStart(1) = NpgsqlDataRdr.Item("tekstymd").ToString.Trim
                    ' honkzkkbn "1" gives 本人. Anything else, including blank, gives 家族.
                    If NpgsqlDataRdr.Item("honkzkkbn").ToString.Trim = "1" Then
                        strHokenHonka(1) = "本人"
                    Else
                        strHokenHonka(1) = "家族"
                    End If
                    strHokenHihoName(1) = NpgsqlDataRdr.Item("hihknjaname").ToString.Trim
                    strHokenGetDay(1) = NpgsqlDataRdr.Item("skkgetymd").ToString.Trim
                    ' When no public-expense row joined, these columns are NULL and come out as
                    ' "", because DBNull.ToString returns an empty string.
                    strKohi1FNumber(1) = NpgsqlDataRdr.Item("ftnjanum").ToString.Trim
                    strKohi1JNumber(1) = NpgsqlDataRdr.Item("jkysnum").ToString.Trim
                    strKohiYuko(1) = NpgsqlDataRdr.Item("k_tekedymd").ToString.Trim
                    strKohiYukoStart(1) = NpgsqlDataRdr.Item("k_tekstymd").ToString.Trim


                Loop

                ORCA_Get_PatientData_Copy = 0
            Else
                ORCA_Get_PatientData_Copy = -1
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー")
            ORCA_Get_PatientData_Copy = -1
        End Try

    End Function

    '家族データ取得ＷＰＴコードより
    Public Function ORCA_Get_PatientData_Family(ByVal strWPTCode As String, ByVal strWPTCode2 As String) As Integer
        Dim intRtn As Integer
        ORCA_Get_PatientData_Family = 0
        ' Loads the number, ptid, kana, name, birthday and sex for two patient numbers in one
        ' query. The results go into the unsuffixed globals for strWPTCode and the "2"-suffixed
        ' globals for strWPTCode2.
        Try
            strORCAPatientCode = ""
            strORCAPatientID = ""
            strORCAPatientKana = ""
            strORCAPatientName = ""
            strORCAPatientBirth = ""
            strORCAPatientSex = ""
            strORCAPatientCode2 = ""
            strORCAPatientID2 = ""
            strORCAPatientKana2 = ""
            strORCAPatientName2 = ""
            strORCAPatientBirth2 = ""
            strORCAPatientSex2 = ""
            Dim strQuery As String
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "' or tbl_ptnum.ptnum='" & Replace(strWPTCode2, "'", "''") & "'"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    ' Each row is compared with both codes independently. If strWPTCode equals
                    ' strWPTCode2, the same row fills both sets.
                    If strWPTCode = NpgsqlDataRdr.Item("ptnum").ToString.Trim Then
                        strORCAPatientCode = NpgsqlDataRdr.Item("ptnum").ToString.Trim
                        strORCAPatientID = NpgsqlDataRdr.Item("ptid").ToString.Trim
                        strORCAPatientKana = NpgsqlDataRdr.Item("kananame").ToString.Trim
                        If NpgsqlDataRdr.Item("name").ToString.Length > 0 Then
                            strORCAPatientName = NpgsqlDataRdr.Item("name").ToString.Trim
                        End If
                        strORCAPatientBirth = Convert_ORCADate(NpgsqlDataRdr.Item("birthday").ToString.Trim)
                        If NpgsqlDataRdr.Item("sex").ToString = "1" Then
                            strORCAPatientSex = "男"
                        Else
                            strORCAPatientSex = "女"
                        End If
                    End If
                    If strWPTCode2 = NpgsqlDataRdr.Item("ptnum").ToString.Trim Then
                        strORCAPatientCode2 = NpgsqlDataRdr.Item("ptnum").ToString.Trim
                        strORCAPatientID2 = NpgsqlDataRdr.Item("ptid").ToString.Trim
                        strORCAPatientKana2 = NpgsqlDataRdr.Item("kananame").ToString.Trim
                        If NpgsqlDataRdr.Item("name").ToString.Length > 0 Then
                            strORCAPatientName2 = NpgsqlDataRdr.Item("name").ToString.Trim
                        End If
                        strORCAPatientBirth2 = Convert_ORCADate(NpgsqlDataRdr.Item("birthday").ToString.Trim)
                        If NpgsqlDataRdr.Item("sex").ToString = "1" Then
                            strORCAPatientSex2 = "男"
                        Else
                            strORCAPatientSex2 = "女"
                        End If
                    End If
                Loop

                ' The function returns 0 as soon as any row came back, even if only one of the two
                ' numbers was found. The still-empty strORCAPatientCode or strORCAPatientCode2
                ' shows which one is missing.
                ORCA_Get_PatientData_Family = 0
            Else
                ORCA_Get_PatientData_Family = -1
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー")
            ORCA_Get_PatientData_Family = -1
        End Try

    End Function


    'ＰＴＩＤより
    Public Function ORCA_Get_PTID(ByVal strWPTCode As String) As Integer
        Dim strReturn As String = ""
        ORCA_Get_PTID = 0
        ' Maps a patient number to its numeric ptid and returns the ptid itself as the function
        ' value.
        Try
            Dim strQuery As String
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptnum.ptnum='" & Replace(strWPTCode, "'", "''") & "'"
            ' The return value first holds whatever Execute_QueryNpgSQL returns. It is replaced by
            ' the ptid only when a row is read, so on a miss the caller gets the helper's result.
            ORCA_Get_PTID = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    strReturn = NpgsqlDataRdr.Item("ptid").ToString
                    ' Only the first row is used. A non-numeric ptid makes Integer.Parse throw,
                    ' and the catch then returns 0, the same as any error.
                    ORCA_Get_PTID = Integer.Parse(strReturn)
                    Exit Do
                Loop
                ' This lookup, and the ones below it, close the shared reader themselves. The
                ' patient loaders above leave it open.
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            ORCA_Get_PTID = 0
        End Try

    End Function

    '貸借料金テーブルコードより
    Public Function ORCA_Get_Room_Rate() As Integer
        Dim intRtn As Integer
        ORCA_Get_Room_Rate = 0
        ' Loads charge amounts for management code 5113 from tbl_syskanri into intRoomRateCode and
        ' intRoomRateKingaku, indexed by kbncd.
        Try
            ' Slots 1 to 20 are reset. Slot 0 is left as it was.
            For intCnt As Integer = 1 To 20
                intRoomRateCode(intCnt) = 0
                intRoomRateKingaku(intCnt) = 0
            Next
            ' intRoomRateCount is reset here and is not incremented anywhere in this function.
            intRoomRateCount = 0
            Dim intKey As Integer
            Dim strQuery As String
            strQuery = "select * FROM tbl_syskanri where kanricd='5113' order by kbncd"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    ' kbncd is used directly as the array index, so code "3" fills slot 3 and any
                    ' unused codes stay 0. A kbncd that is non-numeric or outside the arrays
                    ' throws, and so does a non-integer kanritbl; either one returns -1.
                    intKey = Integer.Parse(NpgsqlDataRdr.Item("kbncd").ToString)
                    intRoomRateCode(intKey) = intKey
                    intRoomRateKingaku(intKey) = Integer.Parse(NpgsqlDataRdr.Item("kanritbl").ToString)
                Loop
                NpgsqlDataRdr.Close()
            End If
            ' The function returns 0 also when the query returns no rows.
            ORCA_Get_Room_Rate = 0
        Catch ex As Exception
            ORCA_Get_Room_Rate = -1
        End Try

    End Function

    '連絡先電話番号取得
    Public Function ORCA_Get_Tel(ByVal strwCode As String) As Integer
        ' The contact globals are cleared before the Try, so they are empty on any failure path.
        strPatientKeitaiTel = ""
        strPatientEMail = ""
        strPatientHomeTel = ""
        Dim strReturn As String = ""
        ORCA_Get_Tel = 0
        Try
            Dim strQuery As String
            strQuery = "SELECT tbl_ptnum.ptnum, tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid = tbl_ptnum.ptid WHERE tbl_ptnum.ptnum='" & Replace(strwCode, "'", "''") & "'"
            ' As in ORCA_Get_PTID, the helper's result stays the return value unless a row is
            ' read, in which case it is reset to 0.
            ORCA_Get_Tel = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    ' Only the first row is used, and its values are stored untrimmed.
                    strPatientKeitaiTel = NpgsqlDataRdr.Item("keitai_tel").ToString
                    strPatientEMail = NpgsqlDataRdr.Item("email").ToString
                    strPatientHomeTel = NpgsqlDataRdr.Item("home_tel1").ToString
                    ORCA_Get_Tel = 0

                    Exit Do
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            ORCA_Get_Tel = -1
        End Try

    End Function

    '点数名称
    Public Function ORCA_Get_TensuCode(ByVal strwCode As String, ByVal strWYMD As String) As String
        Dim intRtn As Integer
        Dim strReturn As String = ""
        ORCA_Get_TensuCode = ""
        ' Looks up the name of a tbl_tensu entry by srycd. Only rows whose yukoedymd is the
        ' literal '99999999' are considered.
        Try
            Dim strQuery As String
            strQuery = "SELECT *  FROM tbl_tensu WHERE srycd='" & Replace(strwCode, "'", "''") & "' AND yukoedymd='99999999'"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    ' Returns the first matching row's trimmed name, or "" when there is no row or
                    ' an error occurs.
                    ORCA_Get_TensuCode = NpgsqlDataRdr.Item("name").ToString.Trim
                    Exit Do
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            ORCA_Get_TensuCode = ""
        End Try

    End Function

    ''' <summary>
    ''' Loads the reservation-detail entries for management code 1012 from tbl_syskanri into
    ''' strORCAYoyakuDetailCode and strORCAYoyakuDetailName, starting at slot 1, and returns the
    ''' number of rows read.
    ''' </summary>
    Public Function ORCA_Get_Yoyaku_Detail() As Integer
        Dim intRtn As Integer
        Dim strKeta As String = ""
        ORCA_Get_Yoyaku_Detail = 0
        Dim intCnt As Integer = 0
        ' Slots 0 to 100 are cleared, although filling starts at slot 1, so entries from a longer
        ' earlier load don't linger.
        For intCnt = 0 To 100
            strORCAYoyakuDetailCode(intCnt) = ""
            strORCAYoyakuDetailName(intCnt) = ""
        Next
        intCnt = 0
        Try
            Dim strQuery As String
            strQuery = "SELECT * FROM tbl_syskanri Where kanricd='1012' AND edyukymd='99999999' ORDER BY kbncd"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    ' The counter is incremented before the assignment, so the first row lands in
                    ' slot 1. A NULL column leaves its slot "" but still counts.
                    intCnt = intCnt + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then strORCAYoyakuDetailCode(intCnt) = NpgsqlDataRdr.Item("kbncd").ToString.Trim
                    ' PadRight(20).Substring(0, 20) makes every value exactly 20 characters before
                    ' Trim, so longer text is cut. A 25-character kanritbl keeps its first 20
                    ' characters, and a 5-character one comes back unchanged apart from trimming.
                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then strORCAYoyakuDetailName(intCnt) = NpgsqlDataRdr.Item("kanritbl").ToString.PadRight(20).Substring(0, 20).Trim
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            ' On any error, including more rows than the arrays hold, the reported count is 0,
            ' though the slots already filled keep their values.
            intCnt = 0
        End Try

        Return intCnt

    End Function

    ''' <summary>
    ''' Returns the name for a detail code by a linear search over slots 1 to
    ''' intORCAYoyakuDetailCount, where the first match wins. It returns "" when nothing matches.
    ''' That count has to reflect the entries loaded by ORCA_Get_Yoyaku_Detail; if it is 0, nothing
    ''' is ever found.
    ''' </summary>
    Public Function ORCA_Get_Yoyaku_Detail_Name(ByVal strwCode As String) As String
        Dim intCnt As Integer
        ORCA_Get_Yoyaku_Detail_Name = ""
        For intCnt = 1 To intORCAYoyakuDetailCount
            If strORCAYoyakuDetailCode(intCnt) = strwCode Then
                ORCA_Get_Yoyaku_Detail_Name = strORCAYoyakuDetailName(intCnt)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Uses the same loader pattern for the reservation-content entries of management code 1028,
    ''' filling strORCAYoyakuNaiyoCode and strORCAYoyakuNaiyo from slot 1 and returning the number
    ''' of rows read.
    ''' </summary>
    Public Function ORCA_Get_Yoyaku_Naiyo() As Integer
        Dim intRtn As Integer
        Dim strKeta As String = ""
        ORCA_Get_Yoyaku_Naiyo = 0
        Dim intCnt As Integer = 0
        ' Only slots 0 to 20 are cleared here.
        For intCnt = 0 To 20
            strORCAYoyakuNaiyoCode(intCnt) = ""
            strORCAYoyakuNaiyo(intCnt) = ""
        Next
        intCnt = 0
        Try
            Dim strQuery As String
            strQuery = "SELECT * FROM tbl_syskanri Where kanricd='1028' AND edyukymd='99999999' ORDER BY kbncd"
            intRtn = Execute_QueryNpgSQL(strQuery, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows = True Then
                Do While NpgsqlDataRdr.Read
                    intCnt = intCnt + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then strORCAYoyakuNaiyoCode(intCnt) = NpgsqlDataRdr.Item("kbncd").ToString.Trim
                    ' The same 20-character cut applies, so a longer content name keeps only its
                    ' first 20 characters.
                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then strORCAYoyakuNaiyo(intCnt) = NpgsqlDataRdr.Item("kanritbl").ToString.PadRight(20).Substring(0, 20).Trim
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            ' An error, including more rows than the arrays hold, reports 0 entries while the
            ' slots already filled keep their values.
            intCnt = 0
        End Try

        Return intCnt

    End Function


End Module
