' Runs patient and master-table queries against PostgreSQL through Npgsql and copies the results
' into module-level variables and arrays that the rest of the program reads. Each function builds
' an SQL string, doubling any single quote in caller-supplied values, passes it to
' Execute_QueryNpgSQL, and then reads rows from the shared NpgsqlDataRdr, so every function
' depends on that one reader. The master loaders clear their target arrays, fill slots from index
' 1 in kbncd order and return the number of rows read. ORCA_Get_KaName and ORCA_Get_NyukinName
' then search slots 1 to intORCAKaCount or intORCANyukinCount, so those counts must match what the
' loaders filled. The per-patient functions either return one value or write into caller-indexed
' array slots.
Imports Npgsql

Partial Module basNpgsql


    ''' <summary>
    ''' Looks up the patient by ptnum exactly as passed, without the Create_OrcaKanjyaCode
    ''' conversion that ORCA_Get_Jyotai1 applies. Returns the hkncombinum of the chosen row, or ""
    ''' when no row matches. The strPatient* variables and the Kohi arrays are filled as a side
    ''' effect.
    ''' </summary>
    Public Function ORCA_GET_Hoken_NyuinRireki(ByVal strwPTCode As String) As String
        Dim iRet As Integer
        Dim strwString As String = ""
        Dim strwSQL As String
        Dim i As Integer
        ' The query below matches tbl_ptnyuinrrk.hkncombinum as text against
        ' tbl_hkncombi.hkncombinum formatted with to_char 'FM0000', so combination 7 must be
        ' stored as '0007' to join. The hkninf join and both kohinf joins are LEFT joins, so a
        ' combination that lacks any of them still returns a row, and the missing columns read as
        ' "" through ToString.
        iRet = 0
        'patientkey,tekstymd desc
        strwSQL = "SELECT tbl_ptnum.ptnum, tbl_ptnyuinrrk.ptid, tbl_ptnyuinrrk.hkncombinum, tbl_pthkninf.hknnum," & _
                  "tbl_hkncombi.syu_tanseidoname, tbl_pthkninf.hknjanum, tbl_pthkninf.hihknjaname, tbl_pthkninf.honkzkkbn, " & _
                  "tbl_pthkninf.kigo, tbl_pthkninf.num, tbl_pthkninf.tekstymd, tbl_pthkninf.tekedymd, tbl_ptkohinf.kohnum," & _
                  "tbl_hkncombi.koh1_tanseidoname, tbl_ptkohinf.ftnjanum, tbl_ptkohinf.jkysnum, tbl_ptkohinf.tekstymd AS tekstymd1," & _
                  " tbl_ptkohinf.tekedymd AS tekedymd1, tbl_ptkohinf_1.kohnum AS kohnum2," & _
                  "tbl_hkncombi.koh2_tanseidoname, tbl_ptkohinf_1.ftnjanum AS ftnjanum2, tbl_ptkohinf_1.jkysnum AS jkysnum2, tbl_ptkohinf_1.tekstymd AS tekstymd2, tbl_ptkohinf_1.tekedymd AS tekedymd2" &
                  " FROM ((((tbl_ptnyuinrrk INNER JOIN tbl_hkncombi ON (tbl_ptnyuinrrk.hkncombinum = to_char(tbl_hkncombi.hkncombinum,'FM0000')) AND (tbl_ptnyuinrrk.ptid = tbl_hkncombi.ptid))" &
                  " INNER JOIN tbl_ptnum ON tbl_ptnyuinrrk.ptid = tbl_ptnum.ptid) LEFT JOIN tbl_pthkninf ON (tbl_hkncombi.hknid = tbl_pthkninf.hknid) AND (tbl_hkncombi.ptid = tbl_pthkninf.ptid))" &
                  " LEFT JOIN tbl_ptkohinf ON (tbl_hkncombi.koh1id = tbl_ptkohinf.kohid) AND (tbl_hkncombi.ptid = tbl_ptkohinf.ptid))" &
                  " LEFT JOIN tbl_ptkohinf AS tbl_ptkohinf_1 ON (tbl_hkncombi.koh2id = tbl_ptkohinf_1.kohid) AND (tbl_hkncombi.ptid = tbl_ptkohinf_1.ptid)" &
                  " where ptnum='" & Replace(strwPTCode, "'", "''") & "' ORDER BY tbl_ptnyuinrrk.rrknum DESC,tbl_ptnyuinrrk.rrkedanum DESC"

        ' All outputs are reset before the query so that a patient with no rows, or with blank
        ' columns, does not keep values left over from the previous patient.
        strPatientHokenNumber = ""             'hokennjnum 
        strPatientHokenKigo = ""                 'KIGO
        strPatientHokenBango = ""              'BANGO
        strPatientHokenHonka = ""               'HONKA
        strPatientHokenStart = ""               'START
        strPatientHokenEnd = ""               'END
        strPatientHokenCode = ""
        strPatientHokenName = ""
        strPatientID = ""
        intPatientKohiCount = 0
        'Spaceに設定
        For i = 0 To 5
            ' Slots 0 to 5 are cleared, but only slots 1 and 2 are ever filled below, so slot 0
            ' always stays empty.
            strPatientKohiName(i) = ""
            strPatientKohiNumberF(i) = ""
            strPatientKohiNumberJ(i) = ""
            strPatientKohiStart(i) = ""
            strPatientKohiEnd(i) = ""
        Next
        ' SQL発行
        iRet = Execute_QueryNpgSQL(strwSQL, 1)
        'データ取得
        If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
            ' Exit Do at the end of the body means only the first row is used, which is the one
            ' with the highest rrknum and then the highest rrkedanum.
            Do While NpgsqlDataRdr.Read
                'SEID
                strwString = NpgsqlDataRdr("hkncombinum").ToString.Trim
                strPatientID = NpgsqlDataRdr("ptid").ToString.Trim
                ' An empty hknnum takes the empty branch and leaves every Hoken field as it was
                ' reset above. The Kohi columns are still read.
                If NpgsqlDataRdr("hknnum").ToString.Trim.Length = 0 Then
                Else
                    '保険
                    If NpgsqlDataRdr("syu_tanseidoname").ToString.Trim.Length > 0 Then
                        strPatientHokenName = NpgsqlDataRdr("syu_tanseidoname").ToString.Trim
                    End If
                    ' The code is the second and third characters of hknnum, so "039" gives "39".
                    ' A value shorter than three characters makes Substring throw, and nothing in
                    ' this function catches it.
                    strPatientHokenCode = (NpgsqlDataRdr("hknnum").ToString.Trim).Substring(1, 2)
                    ' These exact hknnum values replace the derived code. For example, "060" gives
                    ' "00" instead of the "60" that Substring would produce.
                    If NpgsqlDataRdr("hknnum").ToString.Trim = "060" Then
                        strPatientHokenCode = "00"
                    ElseIf NpgsqlDataRdr("hknnum").ToString.Trim = "971" Then
                        strPatientHokenCode = "R1"
                    ElseIf NpgsqlDataRdr("hknnum").ToString.Trim = "973" Then
                        strPatientHokenCode = "R3"
                    ElseIf NpgsqlDataRdr("hknnum").ToString.Trim = "975" Then
                        strPatientHokenCode = "K5"
                    End If
                    If NpgsqlDataRdr("hknjanum").ToString.Trim.Length > 0 Then
                        strPatientHokenNumber = NpgsqlDataRdr("hknjanum").ToString.Trim
                    End If
                    If NpgsqlDataRdr("kigo").ToString.Trim.Length > 0 Then
                        strPatientHokenKigo = NpgsqlDataRdr("kigo").ToString.Trim
                    End If
                    If NpgsqlDataRdr("num").ToString.Trim.Length > 0 Then
                        strPatientHokenBango = NpgsqlDataRdr("num").ToString.Trim
                    End If
                    ' A value of "1" gives "true" and any other non-blank value gives "false". A
                    ' blank value leaves the field as "".
                    If NpgsqlDataRdr("honkzkkbn").ToString.Trim.Length > 0 Then
                        If NpgsqlDataRdr("honkzkkbn").ToString.Trim = "1" Then
                            strPatientHokenHonka = "true"
                        Else
                            strPatientHokenHonka = "false"
                        End If
                    End If
                    ' Dates go through Convert2Date only when present, so a blank start or end
                    ' date stays "".
                    If NpgsqlDataRdr("tekstymd").ToString.Trim.Length > 0 Then
                        strPatientHokenStart = Convert2Date(NpgsqlDataRdr("tekstymd").ToString.Trim)
                    End If
                    If NpgsqlDataRdr("tekedymd").ToString.Trim.Length > 0 Then
                        strPatientHokenEnd = Convert2Date(NpgsqlDataRdr("tekedymd").ToString.Trim)
                    End If
                End If

                '公費(1)
                If NpgsqlDataRdr("kohnum").ToString.Trim.Length = 0 Then
                Else
                    ' A first kohnum of "012" overrides any code set above with "xx", whatever
                    ' hknnum was.
                    If NpgsqlDataRdr("kohnum").ToString.Trim = "012" Then
                        strPatientHokenCode = "xx"
                    End If
                    ' The first entry always goes into slot 1. Its name is appended to
                    ' strPatientHokenName with no separator, so "A" and "B" become "AB".
                    intPatientKohiCount = 1
                    If NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim.Length > 0 Then
                        strPatientHokenName = strPatientHokenName & NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim
                        strPatientKohiName(intPatientKohiCount) = NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim
                    End If
                    If NpgsqlDataRdr("ftnjanum").ToString.Trim.Length > 0 Then
                        strPatientKohiNumberF(intPatientKohiCount) = NpgsqlDataRdr("ftnjanum").ToString.Trim
                    End If
                    If NpgsqlDataRdr("jkysnum").ToString.Trim.Length > 0 Then
                        strPatientKohiNumberJ(intPatientKohiCount) = NpgsqlDataRdr("jkysnum").ToString.Trim
                    End If
                    If NpgsqlDataRdr("tekstymd1").ToString.Trim.Length > 0 Then
                        strPatientKohiStart(intPatientKohiCount) = Convert2Date(NpgsqlDataRdr("tekstymd1").ToString.Trim)
                    End If
                    If NpgsqlDataRdr("tekedymd1").ToString.Trim.Length > 0 Then
                        strPatientKohiEnd(intPatientKohiCount) = Convert2Date(NpgsqlDataRdr("tekedymd1").ToString.Trim)
                    End If
                End If

                '公費(2)
                If NpgsqlDataRdr("kohnum2").ToString.Trim.Length = 0 Then
                Else
                    ' The slot depends on whether the first entry was present. With both present,
                    ' the count goes from 1 to 2. With only the second present, the count goes
                    ' from 0 to 1, so its data lands in slot 1.
                    intPatientKohiCount = intPatientKohiCount + 1
                    If NpgsqlDataRdr("koh2_tanseidoname").ToString.Trim.Length > 0 Then
                        strPatientKohiName(intPatientKohiCount) = NpgsqlDataRdr("koh2_tanseidoname").ToString.Trim
                    End If
                    If NpgsqlDataRdr("ftnjanum2").ToString.Trim.Length > 0 Then
                        strPatientKohiNumberF(intPatientKohiCount) = NpgsqlDataRdr("ftnjanum2").ToString.Trim
                    End If
                    If NpgsqlDataRdr("jkysnum2").ToString.Trim.Length > 0 Then
                        strPatientKohiNumberJ(intPatientKohiCount) = NpgsqlDataRdr("jkysnum2").ToString.Trim
                    End If
                    If NpgsqlDataRdr("tekstymd2").ToString.Trim.Length > 0 Then
                        strPatientKohiStart(intPatientKohiCount) = Convert2Date(NpgsqlDataRdr("tekstymd2").ToString.Trim)
                    End If
                    If NpgsqlDataRdr("tekedymd2").ToString.Trim.Length > 0 Then
                        strPatientKohiEnd(intPatientKohiCount) = Convert2Date(NpgsqlDataRdr("tekedymd2").ToString.Trim)
                    End If
                End If
                Exit Do
            Loop
        End If
        ' The value is "" when the reader had no rows. Otherwise it is the trimmed hkncombinum of
        ' the first row.
        Return strwString
    End Function
    '保険者
    Public Function ORCA_GET_Hoken_Syuho(ByVal strwPTID As String, ByVal strWID As String, ByVal intWWCount As Integer) As Integer

        ' Fills slot intWWCount of the strHoken* arrays from tbl_pthkninf for one ptid and hknid.
        ' It returns whatever Execute_QueryNpgSQL returned, not a row count.
        Dim iRet As Integer
        Dim strwSQL As String

        iRet = 0
        'SEID
        strwSQL = "SELECT * FROM tbl_pthkninf where ptid='" & Replace(strwPTID, "'", "''") & "' AND hknid='" & Replace(strWID, "'", "''") & "'"

        iRet = Execute_QueryNpgSQL(strwSQL, 1)
        'データ取得
        If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
            ' When several rows match, each one overwrites the same slot, so the last row wins.
            ' With no rows, the slot keeps whatever the caller left in it. Dates are stored raw,
            ' without Convert2Date.
            Do While NpgsqlDataRdr.Read
                strHokenNumber(intWWCount) = NpgsqlDataRdr("hknjanum").ToString.Trim                'FORMAT
                strHokenKigo(intWWCount) = NpgsqlDataRdr("kigo").ToString.Trim                        'KIGO
                strHokenBango(intWWCount) = NpgsqlDataRdr("num").ToString.Trim                        'BANGO
                strHokenYuko(intWWCount) = NpgsqlDataRdr("tekedymd").ToString.Trim                    'FORMAY
                strHokenKakunin(intWWCount) = NpgsqlDataRdr("kakuninymd").ToString.Trim                    'FORMAY
                ' Only "1" gives 本人. Every other value, including a blank one, gives 家族.
                If NpgsqlDataRdr("honkzkkbn").ToString.Trim = "1" Then
                    strHokenHonka(intWWCount) = "本人"
                Else
                    strHokenHonka(intWWCount) = "家族"
                End If                    'FORMATHONKA
            Loop

        End If
        Return iRet
    End Function
    ''' <summary>
    ''' Same pattern as ORCA_GET_Hoken_Syuho, applied to tbl_ptkohinf by ptid and kohid. It writes
    ''' slot intWWCount of strKohi1FNumber, strKohi1JNumber, strKohiYuko and strKohiKakunin.
    ''' </summary>
    Public Function ORCA_GET_Hoken_kohi1(ByVal strwPTID As String, ByVal strWID As String, ByVal intWWCount As Integer) As Integer
        Dim iRet As Integer
        Dim strwSQL As String

        iRet = 0
        'SEID
        strwSQL = "SELECT * FROM tbl_ptkohinf where ptid='" & Replace(strwPTID, "'", "''") & "' AND kohid='" & Replace(strWID, "'", "''") & "'"

        iRet = Execute_QueryNpgSQL(strwSQL, 1)
        'データ取得
        If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
            Do While NpgsqlDataRdr.Read
                strKohi1FNumber(intWWCount) = NpgsqlDataRdr("ftnjanum").ToString.Trim                'FTNNO
                strKohi1JNumber(intWWCount) = NpgsqlDataRdr("jkysnum").ToString.Trim                 'JKNO1
                strKohiYuko(intWWCount) = NpgsqlDataRdr("tekedymd").ToString.Trim                    'FORMAY
                strKohiKakunin(intWWCount) = NpgsqlDataRdr("kakuninymd").ToString.Trim                    'FORMAY
            Loop
        End If
        Return iRet
    End Function
    ''' <summary>
    ''' Runs the same query as ORCA_GET_Hoken_kohi1. It differs only in writing to the strKohi2*
    ''' arrays, so the caller picks the target by choosing which function to call.
    ''' </summary>
    Public Function ORCA_GET_Hoken_kohi2(ByVal strwPTID As String, ByVal strWID As String, ByVal intWWCount As Integer) As Integer

        Dim iRet As Integer
        Dim strwSQL As String

        iRet = 0
        'SEID
        strwSQL = "SELECT * FROM tbl_ptkohinf where ptid='" & Replace(strwPTID, "'", "''") & "' AND kohid='" & Replace(strWID, "'", "''") & "'"

        iRet = Execute_QueryNpgSQL(strwSQL, 1)
        'データ取得
        If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
            Do While NpgsqlDataRdr.Read
                strKohi2FNumber(intWWCount) = NpgsqlDataRdr("ftnjanum").ToString.Trim                'FTNNO
                strKohi2JNumber(intWWCount) = NpgsqlDataRdr("jkysnum").ToString.Trim                 'JKNO1
                strKohi2Yuko(intWWCount) = NpgsqlDataRdr("tekedymd").ToString.Trim                    'FORMAY
                strKohi2Kakunin(intWWCount) = NpgsqlDataRdr("kakuninymd").ToString.Trim                    'FORMAY
            Loop
        End If
        Return iRet
    End Function
    ''' <summary>
    ''' Converts the number with Create_OrcaKanjyaCode before matching ptnum. It returns column
    ''' condition_1, condition_2 or condition_3 of the first matching row for intWFlag 1, 2 or 3.
    ''' Any other flag, an empty input, a null column or no match returns "".
    ''' </summary>
    Public Function ORCA_Get_Jyotai1(ByVal strWPTNum As String, ByVal intWFlag As Integer) As String
        Dim iRet As Integer
        Dim strwString As String = ""
        Dim strwOrcaPTNum As String
        Dim strwSQL As String
        If strWPTNum.Length > 0 Then
            strwOrcaPTNum = Create_OrcaKanjyaCode(strWPTNum)
            strwSQL = "SELECT tbl_ptinf.* FROM tbl_ptinf INNER JOIN tbl_ptnum ON tbl_ptinf.ptid=tbl_ptnum.ptid where tbl_ptnum.ptnum='" & Replace(strwOrcaPTNum, "'", "''") & "'"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)
            'データ取得
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read
                    If intWFlag = 1 Then
                        If IsDBNull(NpgsqlDataRdr("condition_1")) = False Then
                            ' Unlike the other readers, this value is not trimmed.
                            strwString = NpgsqlDataRdr("condition_1").ToString
                        End If
                    ElseIf intWFlag = 2 Then
                        If IsDBNull(NpgsqlDataRdr("condition_2")) = False Then
                            strwString = NpgsqlDataRdr("condition_2").ToString
                        End If
                    ElseIf intWFlag = 3 Then
                        If IsDBNull(NpgsqlDataRdr("condition_3")) = False Then
                            strwString = NpgsqlDataRdr("condition_3").ToString
                        End If
                    End If
                    Exit Do
                Loop
            End If
        End If
        Return strwString
    End Function
    ''' <summary>
    ''' Loads the kanricd '1005' rows into strORCAKaCode and strORCAKaName from slot 1, after
    ''' clearing slots 0 to 50, and returns the number of rows read.
    ''' </summary>
    Public Function ORCA_Get_Ka_Data() As Integer
        Dim i As Integer
        Dim strwSQL As String
        Dim iRet As Integer
        Dim j As Integer = 0
        i = 0

        For j = 0 To 50
            strORCAKaCode(j) = ""
            strORCAKaName(j) = ""
        Next

        i = 0
        Try

            strwSQL = "SELECT * FROM tbl_syskanri Where kanricd='1005' AND edyukymd='99999999' ORDER BY kbncd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then

                Do While NpgsqlDataRdr.Read
                    ' Every row advances the slot, so a row with a null kbncd still uses a slot
                    ' whose code stays "".
                    i = i + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then
                        strORCAKaCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    End If

                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then
                        ' The name is the first 20 characters of kanritbl; a shorter one is padded.
                        strORCAKaName(i) = NpgsqlDataRdr("kanritbl").ToString.PadRight(20).Substring(0, 20).Trim
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            ' An exception returns 0, but any slots already written before it keep their values.
            i = 0
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Same query and targets as ORCA_Get_Ka_Data. Here a row whose kbncd is blank still counts
    ''' toward the returned total, but both its code and its name stay "".
    ''' </summary>
    Public Function ORCA_Get_Ka_Data2() As Integer
        Dim i As Integer
        Dim strwSQL As String
        Dim iRet As Integer
        Dim j As Integer = 0
        i = 0

        For j = 0 To 50
            strORCAKaCode(j) = ""
            strORCAKaName(j) = ""
        Next

        i = 0
        Try

            strwSQL = "SELECT * FROM tbl_syskanri Where kanricd='1005' AND edyukymd='99999999' ORDER BY kbncd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read
                    i = i + 1
                    If NpgsqlDataRdr("kbncd").ToString.Trim.Length > 0 Then
                        strORCAKaCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                        ' kanritbl is not null-checked here. A null becomes "" and gives an empty
                        ' name.
                        strORCAKaName(i) = NpgsqlDataRdr("kanritbl").ToString.PadRight(20).Substring(0, 20).Trim
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            i = 0
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Searches slots 1 to intORCAKaCount in order and returns the name from the first matching
    ''' code. No match, or a count of 0, gives "". Slot 0 is never searched.
    ''' </summary>
    Public Function ORCA_Get_KaName(ByVal strwCode As String) As String
        Dim i As Integer
        Dim strwString As String = ""

        For i = 1 To intORCAKaCount
            If strORCAKaCode(i) = strwCode Then
                strwString = strORCAKaName(i)
                Exit For
            End If
        Next
        Return strwString
    End Function

    ''' <summary>
    ''' Collects each distinct keikasochiymd in tbl_tensu that falls on or after today, in ascending
    ''' order, into strORCAKeikaDay from slot 1. It returns how many it found.
    ''' </summary>
    Public Function ORCA_Get_KeikaDay() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iRet As Integer
        Dim strTodayDate As String
        Dim strwSQL As String
        Try
            ' intORCAKeikaCount is set to 0 here and not changed again in this function. The day
            ' count is the return value.
            intORCAKeikaCount = 0
            j = 0
            For i = 0 To 10
                strORCAKeikaDay(i) = ""
            Next
            Dim myADate As DateTime = DateTime.Today
            ' A fixed-width yyyyMMdd string makes the text comparison in the query order the same
            ' way as the dates do.
            strTodayDate = myADate.ToString("yyyyMMdd")


            strwSQL = "SELECT keikasochiymd FROM tbl_tensu Where keikasochiymd>='" & strTodayDate & _
                        "' group By keikasochiymd order by keikasochiymd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then

                Do While NpgsqlDataRdr.Read
                    j = j + 1
                    If Not IsDBNull(NpgsqlDataRdr("keikasochiymd")) Then
                        strORCAKeikaDay(j) = Convert_ORCADate(NpgsqlDataRdr("keikasochiymd").ToString.Trim)
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
            j = 0
            ' Unlike the other loaders, this one shows the error message to the user before
            ' returning 0.
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return j
    End Function

    ''' <summary>
    ''' Loads the kanricd '1012' rows. It clears only slots 1 to 100 and keeps the whole trimmed
    ''' kanritbl, with no 20-character cut.
    ''' </summary>
    Public Function ORCA_Get_Master_YoyakuDatail() As Integer
        Dim iRet As Integer = 0
        Dim j As Integer = 0
        Dim strwSQL As String
        Dim i As Integer = 0

        For j = 1 To 100
            strORCAYoyakuDetailCode(j) = ""
            strORCAYoyakuDetailName(j) = ""
        Next

        i = 0
        Try
            strwSQL = "SELECT * FROM tbl_syskanri Where kanricd='1012' AND edyukymd='99999999' ORDER BY kbncd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read
                    i = i + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then
                        strORCAYoyakuDetailCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    End If
                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then
                        strORCAYoyakuDetailName(i) = NpgsqlDataRdr("kanritbl").ToString.Trim
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            i = 0
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Reads the same kanricd '1012' rows as ORCA_Get_Master_YoyakuDatail, but into the
    ''' strORCAUketukeNaiyo arrays, and clears only slots 1 to 10 beforehand.
    ''' </summary>
    Public Function ORCA_Get_Master_UketukeDatail() As Integer
        Dim iRet As Integer = 0
        Dim j As Integer = 0
        Dim strwSQL As String
        Dim i As Integer = 0

        For j = 1 To 10
            strORCAUketukeNaiyoCode(j) = ""
            strORCAUketukeNaiyo(j) = ""
        Next

        i = 0
        Try
            strwSQL = "SELECT * FROM tbl_syskanri Where kanricd='1012' AND edyukymd='99999999' ORDER BY kbncd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read
                    i = i + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then
                        strORCAUketukeNaiyoCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    End If
                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then
                        strORCAUketukeNaiyo(i) = NpgsqlDataRdr("kanritbl").ToString.Trim
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            i = 0
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Returns the sum of skymoney minus nyukin_total over the patient's matching tbl_syunou_main
    ''' rows. For example, rows of (5000, 3000) and (2000, 2500) give 2000 + (-500) = 1500, so
    ''' overpayments reduce the total.
    ''' </summary>
    Public Function ORCA_Get_Misyukin(ByVal strWCode As String) As Integer
        Dim j As Integer = 0
        Dim strwSQL As String
        Dim iRet As Integer
        Dim strwSKY As Integer = 0
        Dim strwNKN As Integer = 0
        Try
            ' Rows whose difference is zero, or whose denpjtikbn is '3', are left out in SQL, so
            ' the loop sums only the rows that count.
            strwSQL = "SELECT tbl_syunou_main.* FROM tbl_syunou_main INNER JOIN tbl_ptnum ON tbl_syunou_main.ptid=tbl_ptnum.ptid" _
                & " Where ptnum='" & Replace(strWCode, "'", "''") & _
                  "' AND skymoney-nyukin_total<>0 AND denpjtikbn<>'3'"

            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                While NpgsqlDataRdr.Read
                    ' A value Integer.Parse cannot read, such as the "" that a null gives, throws.
                    ' The catch then returns 0 even if earlier rows had already been summed.
                    strwSKY = Integer.Parse(NpgsqlDataRdr("skymoney").ToString.Trim)
                    strwNKN = Integer.Parse(NpgsqlDataRdr("nyukin_total").ToString.Trim)
                    j = j + (strwSKY - strwNKN)
                End While
            End If

        Catch ex As Exception
            j = 0
        End Try
        Return j
    End Function

    ''' <summary>
    ''' Loads kanricd '1041' into slots 1 to the returned count. Names are the first 20 characters,
    ''' as in the Ka loader.
    ''' </summary>
    Public Function ORCA_Get_NyukinCD() As Integer
        Dim i As Integer
        Dim strwSQL As String
        Dim iRet As Integer
        Dim j As Integer = 0
        i = 0

        ' Slots 0 to 10 are cleared before loading.
        For j = 0 To 10
            strORCANyukinCode(j) = ""
            strORCANyukinName(j) = ""
        Next

        i = 0
        Try

            strwSQL = "SELECT * FROM tbl_syskanri Where kanricd='1041' AND edyukymd='99999999' ORDER BY kbncd"
            iRet = Execute_QueryNpgSQL(strwSQL, 1)

            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                Do While NpgsqlDataRdr.Read
                    ' As in ORCA_Get_Ka_Data, every row takes the next slot even when kbncd is
                    ' null.
                    i = i + 1
                    If Not IsDBNull(NpgsqlDataRdr("kbncd")) Then
                        strORCANyukinCode(i) = NpgsqlDataRdr("kbncd").ToString.Trim
                    End If

                    If Not IsDBNull(NpgsqlDataRdr("kanritbl")) Then
                        strORCANyukinName(i) = NpgsqlDataRdr("kanritbl").ToString.PadRight(20).Substring(0, 20).Trim
                    End If
                Loop
                NpgsqlDataRdr.Close()
            End If

        Catch ex As Exception
            i = 0
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Works the same as ORCA_Get_KaName, but searches slots 1 to intORCANyukinCount of the Nyukin
    ''' arrays.
    ''' </summary>
    Public Function ORCA_Get_NyukinName(ByVal strwCode As String) As String
        Dim i As Integer
        Dim strwString As String = ""

        For i = 1 To intORCANyukinCount
            If strORCANyukinCode(i) = strwCode Then
                strwString = strORCANyukinName(i)
                Exit For
            End If
        Next
        Return strwString
    End Function

End Module
