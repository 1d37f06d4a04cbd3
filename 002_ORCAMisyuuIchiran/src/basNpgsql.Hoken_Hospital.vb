' Reads patient insurance combinations, drug master rows and clinic settings from PostgreSQL
' through Npgsql, building each query as a string whose literal values pass through
' EscapeSqlLiteral. Most results land in module-level fields and arrays rather than return values.
' The insurance loaders clear slots 0 to 5, fill rows from slot 1, then call per-slot helpers for
' the main insurance and both public-expense entries. The hospital loaders cut fixed-width columns
' out of a single kanritbl text. Each function reads whichever of NpgsqlDataRdr or NpgsqlDataRdr2
' its query call (Execute_QueryNpgSQL or Execute_QueryNpgSQL2) has just populated.
Imports Npgsql

Partial Module basNpgsql

    ' Hospital Data 1

    ' Hospital Data 2

    ' 保険情報

    ' 2015/01/30 「資格情報（保険、公費１、２）」に、全ての公費情報ではなく、受給者番号が前ゼロより多いデータ・ファイルが存在していたため、
    ' その対応として、被保険者証記号・番号を追加、及び、連結と一行化のためのデータを追加

    ' SQL文字列リテラル用のエスケープ
    Private Function EscapeSqlLiteral(ByVal strWValue As String) As String
        ' A Nothing value is handed back unchanged. Since VB's & operator treats Nothing as an
        ' empty string, the concatenated SQL comes out the same either way.
        If strWValue Is Nothing Then
            Return strWValue
        End If
        ' Doubling every single quote keeps the value inside its quoted SQL literal; for example
        ' ab'c becomes ab''c. Nothing else is altered, so the result is only fit for single-quoted
        ' literals.
        Return strWValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Looks up one code in tbl_tensu for the given date and returns its trimmed name, or an empty
    ''' string when no row matches. As side effects it sets the module fields for the price-standard
    ''' code, the "001" flag, the unit code and the unit name. It uses the second reader, so it can
    ''' run while the first reader is in use.
    ''' </summary>
    Public Function ORCA_Get_DrugName2(ByVal strWCode As String, ByVal strWDay As String) As String
        Dim intWResult As Integer                   ' SQL実行結果
        Dim strORCADrugName As String               ' ORCAデータベース項目
        Dim strWSQL As String                       ' SQL文
        Dim strWDate As String                      ' 検索日付

        ORCA_Get_DrugName2 = ""
        ' The return value comes from this local, so an exception after the name was read still
        ' returns that name.
        strORCADrugName = ""

        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' 変数クリア
            strDrugYCode = ""
            ' The module fields are reset here so that a missing row or an exception leaves empty
            ' or False values rather than those of the previously looked-up code.
            blnYohoCode = False
            strDTaniCode = ""
            strDtaniName = ""

            ' A date such as yyyy/mm/dd becomes yyyymmdd, the eight-digit form that the string
            ' comparisons against the start and end columns rely on.
            strWDate = strWDay.Replace("/", "")

            ' 薬品項目単位表示用変数設定
            strWSQL = "SELECT * FROM tbl_tensu WHERE srycd='" & EscapeSqlLiteral(strWCode) & "' AND yukostymd<='" & EscapeSqlLiteral(strWDate) & "' AND yukoedymd>='" & EscapeSqlLiteral(strWDate) & "'"
            ' Both bounds are inclusive, so the tbl_tensu row whose validity range contains the
            ' date is chosen.
            intWResult = Execute_QueryNpgSQL2(strWSQL, 1)

            If NpgsqlDataRdr2 Is Nothing = False AndAlso NpgsqlDataRdr2.HasRows = True Then
                ' Only the first row is read because of the Exit While below; if validity ranges
                ' overlapped, whichever row the database returns first wins.
                While NpgsqlDataRdr2.Read
                    ' Empty columns leave the field at its reset value instead of overwriting it
                    ' with an empty string.
                    If NpgsqlDataRdr2("name").ToString.Trim.Length > 0 Then
                        strORCADrugName = NpgsqlDataRdr2("name").ToString.Trim()             ' 薬品名称
                    End If

                    If NpgsqlDataRdr2("yakkakjncd").ToString.Trim.Length > 0 Then
                        strDrugYCode = NpgsqlDataRdr2("yakkakjncd").ToString.Trim()             ' 薬価基準コード
                    End If

                    ' 予防注射単位取り込み
                    If strWCode.Substring(0, 3) = "001" Then
                        ' This is set only when a row was found, and it tests the requested code
                        ' rather than a column. A code shorter than three characters makes
                        ' Substring throw; the empty Catch absorbs that, leaving the unit fields
                        ' unset.
                        blnYohoCode = True
                    End If

                    If NpgsqlDataRdr2("tanicd").ToString.Trim.Length > 0 Then
                        strDTaniCode = NpgsqlDataRdr2("tanicd").ToString.Trim               ' 単位コード
                    End If

                    ' This is a string comparison, not a numeric one: "2" is greater than "0", so
                    ' the unit name is taken, while "0" or an empty value leaves it empty.
                    If NpgsqlDataRdr2("tanimojisu").ToString.Trim > "0" Then
                        strDtaniName = NpgsqlDataRdr2("taniname").ToString.Trim
                    End If

                    Exit While
                End While

                NpgsqlDataRdr2.Close()
            End If

        Catch ex As Exception


        End Try

        ' The cursor is restored outside the Try, so it returns to normal whether or not the
        ' lookup threw.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return strORCADrugName

    End Function

    '****************************************************************************************
    ' 機能      : 保険情報取得処理 (保険以外は将来使用を見据えて取得するが画面には表示しない)
    '
    ' 返り値    : 取得件数
    '
    ' 機能説明  : 各種情報を取得する
    '****************************************************************************************
    Public Function ORCA_Get_Hoken(ByVal strWPTID As String, ByVal strWDay As String) As Integer
        ' Loads every non-deleted insurance combination whose end date is on or after the given
        ' date, so combinations that start later are included too. Descending hkncombinum puts the
        ' highest combination number in slot 1.
        Dim intWResult As Integer                   ' SQL実行結果
        Dim strWSQL As String
        Dim strWDate As String                      ' 検索日付

        ' The count doubles as the slot index: it is incremented before each store, so slot 0 is
        ' cleared but never filled.
        intHokenCount = 0

        ' 初期化
        For i As Integer = 0 To 5
            strHokenNumber(i) = ""
            strHokenkubun(i) = ""
            strHokenKigo(i) = ""
            strHokenBango(i) = ""
            strKohi1FNumber(i) = ""
            strKohi1JNumber(i) = ""
            strKohi2FNumber(i) = ""
            strKohi2JNumber(i) = ""
            strHokenHojo(i) = ""
            strHokenYuko(i) = ""
            strHokenKakunin(i) = ""
            strHokenCombi(i) = ""
            strHokenID(i) = ""
            strKohiID(i) = ""
            strKohi2ID(i) = ""
            strHokenSyuSeido(i) = ""
            strKohiSeido(i) = ""
            strKohi2Seido(i) = ""
            strKohiYuko(i) = ""
            strKohi2Yuko(i) = ""
            strKohiKakunin(i) = ""
            strKohi2Kakunin(i) = ""
            strHokenFutan(i) = ""
            strHohiFutan(i) = ""

        Next

        ' Slashes are stripped so the date compares as eight characters against tekedymd.
        strWDate = strWDay.Replace("/", "")

        strWSQL = "SELECT tbl_hkncombi.* FROM tbl_hkncombi where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND tekedymd>='" & EscapeSqlLiteral(strWDate) & "' AND delkbn<>'1' ORDER BY hkncombinum DESC"

        ' The integer result is not consulted; whether rows exist is judged only from the reader
        ' it leaves behind.
        intWResult = Execute_QueryNpgSQL(strWSQL, 1)

        If NpgsqlDataRdr Is Nothing = False AndAlso NpgsqlDataRdr.HasRows = True Then
            While NpgsqlDataRdr.Read

                ' Slots are written without a bound check, while the clearing loop above only
                ' covers indices 0 to 5.
                intHokenCount = intHokenCount + 1

                strHokenCombi(intHokenCount) = NpgsqlDataRdr("hkncombinum").ToString.Trim()             ' 組み合わせ
                strHokenID(intHokenCount) = NpgsqlDataRdr("hknid").ToString.Trim()                      ' 保険ID
                strKohiID(intHokenCount) = NpgsqlDataRdr("koh1id").ToString.Trim()                      ' 公費1ID
                strKohi2ID(intHokenCount) = NpgsqlDataRdr("koh2id").ToString.Trim()                      ' 公費2ID
                strHokenkubun(intHokenCount) = NpgsqlDataRdr("hknnum").ToString.Trim()                  ' 保険区分

                strHokenSyuSeido(intHokenCount) = NpgsqlDataRdr("syu_tanseidoname").ToString.Trim()      ' 保険種別制度名
                strKohiSeido(intHokenCount) = NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim()      ' 公費1制度名
                strKohi2Seido(intHokenCount) = NpgsqlDataRdr("koh2_tanseidoname").ToString.Trim()      ' 公費2制度名

                strHokenHojo(intHokenCount) = NpgsqlDataRdr("hojokbn").ToString.Trim()                     ' 保険補助区分
                ' Unlike the other columns, the outpatient rate is stored untrimmed.
                strHokenFutan(intHokenCount) = NpgsqlDataRdr("gai_kftnrate").ToString                   ' 外来負担率

                ' 直ちに処理を返し、画面を表示する
                System.Windows.Forms.Application.DoEvents()

            End While

            ' The reader is closed before the per-slot calls, which start their own queries.
            NpgsqlDataRdr.Close()
            ' 公費の取得（保険組合せ番号の重複がある可能性があるため）
            If intHokenCount > 0 Then
                For j As Integer = 1 To intHokenCount
                    ' For each filled slot j, the helpers receive the patient ID, the matching ID
                    ' from slot j and j itself. Their results are not checked, and a slot's IDs
                    ' are passed even when they are "0".
                    intWResult = ORCA_GET_Hoken_Syuho(strWPTID, strHokenID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi1(strWPTID, strKohiID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi2(strWPTID, strKohi2ID(j), j)
                Next

            End If

        End If

        ' The count equals the number of filled slots, counting from 1; it is 0 when no row
        ' matched.
        ORCA_Get_Hoken = intHokenCount

    End Function

    ''' <summary>
    ''' Same as ORCA_Get_Hoken, except the start date must also be on or before the given date, so
    ''' only combinations in force on that day are loaded. It also drops one specific row pattern.
    ''' </summary>
    Public Function ORCA_Get_Hoken2(ByVal strWPTID As String, ByVal strWDay As String) As Integer

        Dim intWResult As Integer                   ' SQL実行結果
        Dim strWSQL As String
        Dim strWDate As String                      ' 検索日付

        intHokenCount = 0

        ' 初期化
        For i As Integer = 0 To 5
            strHokenNumber(i) = ""
            strHokenkubun(i) = ""
            strHokenKigo(i) = ""
            strHokenBango(i) = ""
            strKohi1FNumber(i) = ""
            strKohi1JNumber(i) = ""
            strKohi2FNumber(i) = ""
            strKohi2JNumber(i) = ""
            strHokenHojo(i) = ""
            strHokenYuko(i) = ""
            strHokenKakunin(i) = ""
            strHokenCombi(i) = ""
            strHokenID(i) = ""
            strKohiID(i) = ""
            strKohi2ID(i) = ""
            strHokenSyuSeido(i) = ""
            strKohiSeido(i) = ""
            strKohi2Seido(i) = ""
            strKohiYuko(i) = ""
            strKohi2Yuko(i) = ""
            strKohiKakunin(i) = ""
            strKohi2Kakunin(i) = ""
            strHokenFutan(i) = ""
            strHohiFutan(i) = ""

        Next

        strWDate = strWDay.Replace("/", "")

        ' The added tekstymd bound narrows the search to combinations valid on exactly this date,
        ' still with the highest number first.
        strWSQL = "SELECT tbl_hkncombi.* FROM tbl_hkncombi where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND tekedymd>='" & EscapeSqlLiteral(strWDate) & "' AND delkbn<>'1' AND tekstymd<='" & EscapeSqlLiteral(strWDate) & "' ORDER BY hkncombinum DESC"

        intWResult = Execute_QueryNpgSQL(strWSQL, 1)

        If NpgsqlDataRdr Is Nothing = False AndAlso NpgsqlDataRdr.HasRows = True Then

            ' Rows whose hknid and koh2id are both "0" and whose koh1hknnum is "010" fall into the
            ' empty If branch. They take no slot and do not raise the count, so later slots shift
            ' up.
            While NpgsqlDataRdr.Read

                '20160303 追加 合一型なのに、一括をだしてはいけない
                If NpgsqlDataRdr("hknid").ToString.Trim = "0" AndAlso NpgsqlDataRdr("koh2id").ToString.Trim = "0" AndAlso NpgsqlDataRdr("koh1hknnum").ToString.Trim = "010" Then
                Else
                    intHokenCount = intHokenCount + 1

                    strHokenCombi(intHokenCount) = NpgsqlDataRdr("hkncombinum").ToString.Trim()             ' 組み合わせ
                    strHokenID(intHokenCount) = NpgsqlDataRdr("hknid").ToString.Trim()                      ' 保険ID
                    strKohiID(intHokenCount) = NpgsqlDataRdr("koh1id").ToString.Trim()                      ' 公費1ID
                    strKohi2ID(intHokenCount) = NpgsqlDataRdr("koh2id").ToString.Trim()                      ' 公費2ID
                    strHokenkubun(intHokenCount) = NpgsqlDataRdr("hknnum").ToString.Trim()                  ' 保険区分

                    strHokenSyuSeido(intHokenCount) = NpgsqlDataRdr("syu_tanseidoname").ToString.Trim()      ' 保険種別制度名
                    strKohiSeido(intHokenCount) = NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim()      ' 公費1制度名
                    strKohi2Seido(intHokenCount) = NpgsqlDataRdr("koh2_tanseidoname").ToString.Trim()      ' 公費2制度名

                    strHokenHojo(intHokenCount) = NpgsqlDataRdr("hojokbn").ToString.Trim()                     ' 保険補助区分
                    strHokenFutan(intHokenCount) = NpgsqlDataRdr("gai_kftnrate").ToString                   ' 外来負担率
                End If

                ' 直ちに処理を返し、画面を表示する
                System.Windows.Forms.Application.DoEvents()

            End While

            NpgsqlDataRdr.Close()
            ' 公費の取得（保険組合せ番号の重複がある可能性があるため）
            If intHokenCount > 0 Then
                ' Because skipped rows take no slot, j always points at a slot filled by a kept
                ' row.
                For j As Integer = 1 To intHokenCount
                    intWResult = ORCA_GET_Hoken_Syuho(strWPTID, strHokenID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi1(strWPTID, strKohiID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi2(strWPTID, strKohi2ID(j), j)
                Next

            End If


        End If

        ' The count excludes skipped rows, so it can be smaller than the number of rows the query
        ' returned.
        ORCA_Get_Hoken2 = intHokenCount

    End Function

    ''' <summary>
    ''' Same filtering as ORCA_Get_Hoken2, but in ascending hkncombinum order, so the lowest
    ''' combination number lands in slot 1.
    ''' </summary>
    Public Function ORCA_Get_Hoken3(ByVal strWPTID As String, ByVal strWDay As String) As Integer

        Dim intWResult As Integer                   ' SQL実行結果
        Dim strWSQL As String
        Dim strWDate As String                      ' 検索日付

        intHokenCount = 0

        ' 初期化
        For i As Integer = 0 To 5
            strHokenNumber(i) = ""
            strHokenkubun(i) = ""
            strHokenKigo(i) = ""
            strHokenBango(i) = ""
            strKohi1FNumber(i) = ""
            strKohi1JNumber(i) = ""
            strKohi2FNumber(i) = ""
            strKohi2JNumber(i) = ""
            strHokenHojo(i) = ""
            strHokenYuko(i) = ""
            strHokenKakunin(i) = ""
            strHokenCombi(i) = ""
            strHokenID(i) = ""
            strKohiID(i) = ""
            strKohi2ID(i) = ""
            strHokenSyuSeido(i) = ""
            strKohiSeido(i) = ""
            strKohi2Seido(i) = ""
            strKohiYuko(i) = ""
            strKohi2Yuko(i) = ""
            strKohiKakunin(i) = ""
            strKohi2Kakunin(i) = ""
            strHokenFutan(i) = ""
            strHohiFutan(i) = ""

        Next

        strWDate = strWDay.Replace("/", "")

        ' The query differs from ORCA_Get_Hoken2's only in that ORDER BY has no DESC.
        strWSQL = "SELECT tbl_hkncombi.* FROM tbl_hkncombi where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND tekedymd>='" & EscapeSqlLiteral(strWDate) & "' AND delkbn<>'1' AND tekstymd<='" & EscapeSqlLiteral(strWDate) & "' ORDER BY hkncombinum"

        intWResult = Execute_QueryNpgSQL(strWSQL, 1)

        If NpgsqlDataRdr Is Nothing = False AndAlso NpgsqlDataRdr.HasRows = True Then
            While NpgsqlDataRdr.Read

                '20160303 追加 合一型なのに、一括をだしてはいけない
                If NpgsqlDataRdr("hknid").ToString.Trim = "0" AndAlso NpgsqlDataRdr("koh2id").ToString.Trim = "0" AndAlso NpgsqlDataRdr("koh1hknnum").ToString.Trim = "010" Then
                Else
                    intHokenCount = intHokenCount + 1

                    strHokenCombi(intHokenCount) = NpgsqlDataRdr("hkncombinum").ToString.Trim()             ' 組み合わせ
                    strHokenID(intHokenCount) = NpgsqlDataRdr("hknid").ToString.Trim()                      ' 保険ID
                    strKohiID(intHokenCount) = NpgsqlDataRdr("koh1id").ToString.Trim()                      ' 公費1ID
                    strKohi2ID(intHokenCount) = NpgsqlDataRdr("koh2id").ToString.Trim()                      ' 公費2ID
                    strHokenkubun(intHokenCount) = NpgsqlDataRdr("hknnum").ToString.Trim()                  ' 保険区分

                    strHokenSyuSeido(intHokenCount) = NpgsqlDataRdr("syu_tanseidoname").ToString.Trim()      ' 保険種別制度名
                    strKohiSeido(intHokenCount) = NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim()      ' 公費1制度名
                    strKohi2Seido(intHokenCount) = NpgsqlDataRdr("koh2_tanseidoname").ToString.Trim()      ' 公費2制度名

                    strHokenHojo(intHokenCount) = NpgsqlDataRdr("hojokbn").ToString.Trim()                     ' 保険補助区分
                    strHokenFutan(intHokenCount) = NpgsqlDataRdr("gai_kftnrate").ToString                   ' 外来負担率
                End If

                ' 直ちに処理を返し、画面を表示する
                System.Windows.Forms.Application.DoEvents()

            End While

            NpgsqlDataRdr.Close()
            ' 公費の取得（保険組合せ番号の重複がある可能性があるため）
            If intHokenCount > 0 Then
                For j As Integer = 1 To intHokenCount
                    intWResult = ORCA_GET_Hoken_Syuho(strWPTID, strHokenID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi1(strWPTID, strKohiID(j), j)
                    intWResult = ORCA_GET_Hoken_kohi2(strWPTID, strKohi2ID(j), j)
                Next

            End If

        End If

        ' The count matches ORCA_Get_Hoken2's result for the same patient and date; only the slot
        ' order differs.
        Return intHokenCount

    End Function

    ''' <summary>
    ''' Returns a "code,system name" pair for one combination number. The public-expense entry takes
    ''' precedence over the main insurance, and the name is the matching tanseidoname column.
    ''' </summary>
    Public Function ORCA_Get_HokenCombi_Data(ByVal strWPTID As String, ByVal strWCombi As String) As String
        'ボタンから、その保険組み合わせの表示文字列(文字列方式)を出します

        Dim intWResult As Integer
        Dim strWHokenName As String
        Dim strWSeidoName As String
        Dim strWSQL As String

        ' An empty patient ID returns an empty string with no comma, unlike the "," returned when
        ' a row has neither entry.
        ORCA_Get_HokenCombi_Data = ""

        strWHokenName = ""
        strWSeidoName = ""

        If strWPTID.Length = 0 Then
            Return ""
        End If

        ' If several rows matched, the loop below lets the last row read decide the result.
        strWSQL = "select * from tbl_hkncombi where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND hkncombinum='" & EscapeSqlLiteral(strWCombi) & "'"
        intWResult = Execute_QueryNpgSQL(strWSQL, 1)
        If (NpgsqlDataRdr Is Nothing = False) AndAlso NpgsqlDataRdr.HasRows Then
            While NpgsqlDataRdr.Read()

                ' When koh1id is anything but "0", the public-expense branch wins even if hknid is
                ' also set.
                If NpgsqlDataRdr("koh1id").ToString.Trim() <> "0" Then                ' 公費ID
                    ' 公費の場合、公費1負担者番号
                    strWHokenName = NpgsqlDataRdr("koh1hknnum").ToString.Trim().Substring(1, 2)
                    If strWHokenName = "12" Then                ' 12は10,11と同じ
                        ' "12" is shown as "XX"; any other pair passes through unchanged.
                        strWHokenName = "XX"
                    End If

                    If NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim.Length > 0 Then   ' 公費制度
                        strWSeidoName = NpgsqlDataRdr("koh1_tanseidoname").ToString.Trim
                    Else
                        strWSeidoName = ""
                    End If
                Else                ' 保険
                    ' When both koh1id and hknid are "0", both parts stay empty and the result is
                    ' just ",".
                    If NpgsqlDataRdr("hknid").ToString.Trim() <> "0" Then
                        ' 患者本人、未就学は順に00,01、保険の場合は公費負担者の2桁目の番号
                        If NpgsqlDataRdr("hknnum").ToString.Trim() = "060" Then
                            ' Three-digit codes 060, 971, 973 and 975 map to fixed labels; any
                            ' other value uses its second and third characters, so "039" gives
                            ' "39".
                            strWHokenName = "00"
                        ElseIf NpgsqlDataRdr("hknnum").ToString.Trim() = "971" Then       ' R1追加
                            strWHokenName = "R1"
                        ElseIf NpgsqlDataRdr("hknnum").ToString.Trim() = "973" Then       ' R3追加
                            strWHokenName = "R3"
                        ElseIf NpgsqlDataRdr("hknnum").ToString.Trim() = "975" Then       ' K5追加
                            strWHokenName = "K5"
                        Else
                            strWHokenName = NpgsqlDataRdr("hknnum").ToString.Trim().Substring(1, 2)
                        End If

                        If NpgsqlDataRdr("syu_tanseidoname").ToString.Trim.Length > 0 Then   ' 保険種別制度名
                            strWSeidoName = NpgsqlDataRdr("syu_tanseidoname").ToString.Trim
                        Else
                            strWSeidoName = ""
                        End If
                    Else
                        ' いずれでもない
                    End If
                End If

            End While
        End If

        ' The two parts are always joined by a comma, so callers can split on it even when either
        ' side is empty.
        Return strWHokenName & "," & strWSeidoName

    End Function

    ''' <summary>
    ''' Same mapping as ORCA_Get_HokenCombi_Data, but it queries through the second reader and
    ''' catches errors.
    ''' </summary>
    Public Function ORCA_Get_HokenCombi_Data2(ByVal strWPTID As String, ByVal strWCombi As String) As String

        Dim intWResult As Integer
        Dim strWHokenName As String
        Dim strWSeidoName As String
        Dim strWSQL As String

        ORCA_Get_HokenCombi_Data2 = ""

        strWHokenName = ""
        strWSeidoName = ""

        Try

            If strWPTID.Length = 0 Then
                Return ""
            End If

            strWSQL = "select * from tbl_hkncombi where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND hkncombinum='" & EscapeSqlLiteral(strWCombi) & "'"
            ' The second reader is used, so a caller can run this while the first reader is still
            ' open.
            intWResult = Execute_QueryNpgSQL2(strWSQL, 1)
            If (NpgsqlDataRdr2 Is Nothing = False) AndAlso NpgsqlDataRdr2.HasRows Then
                While NpgsqlDataRdr2.Read()

                    If NpgsqlDataRdr2("koh1id").ToString.Trim() <> "0" Then                ' 公費ID
                        ' 公費の場合、公費1負担者番号
                        strWHokenName = NpgsqlDataRdr2("koh1hknnum").ToString.Trim().Substring(1, 2)
                        If strWHokenName = "12" Then                ' 12は10,11と同じ
                            strWHokenName = "XX"
                        End If

                        If NpgsqlDataRdr2("koh1_tanseidoname").ToString.Trim.Length > 0 Then   ' 公費制度
                            strWSeidoName = NpgsqlDataRdr2("koh1_tanseidoname").ToString.Trim
                        Else
                            strWSeidoName = ""
                        End If
                    Else                ' 保険
                        If NpgsqlDataRdr2("hknid").ToString.Trim() <> "0" Then
                            ' 患者本人、未就学は順に00,01、保険の場合は公費負担者の2桁目の番号
                            If NpgsqlDataRdr2("hknnum").ToString.Trim() = "060" Then
                                strWHokenName = "00"
                            ElseIf NpgsqlDataRdr2("hknnum").ToString.Trim() = "971" Then       ' R1追加
                                strWHokenName = "R1"
                            ElseIf NpgsqlDataRdr2("hknnum").ToString.Trim() = "973" Then       ' R3追加
                                strWHokenName = "R3"
                            ElseIf NpgsqlDataRdr2("hknnum").ToString.Trim() = "975" Then       ' K5追加
                                strWHokenName = "K5"
                            Else
                                strWHokenName = NpgsqlDataRdr2("hknnum").ToString.Trim().Substring(1, 2)
                            End If

                            If NpgsqlDataRdr2("syu_tanseidoname").ToString.Trim.Length > 0 Then   ' 保険種別制度名
                                strWSeidoName = NpgsqlDataRdr2("syu_tanseidoname").ToString.Trim
                            Else
                                strWSeidoName = ""
                            End If
                        Else
                            ' いずれでもない
                        End If
                    End If

                End While
            End If


        Catch ex As Exception
            ' On any exception the message is shown and both parts are cleared, so the caller
            ' receives ",".
            MessageBox.Show(ex.Message, "エラー")
            strWHokenName = ""
            strWSeidoName = ""

        End Try

        Return strWHokenName & "," & strWSeidoName

    End Function

    ''' <summary>
    ''' Finds the UID stored beside a combination number in the patient's tbl_clm_uid row for one
    ''' department. It returns an empty string when there is no row or no column matches.
    ''' </summary>
    Public Function ORCA_Get_HokenUID(ByVal strWPTID As String, ByVal strWKa As String, ByVal intWCombi As Integer) As String
        ' 指定された保険組み合わせ番号のUIDを取得する
        Dim intWResult As Integer               ' SQL実行結果
        Dim intWIdx As Integer
        Dim strWHokenCombi As String
        Dim strWUID As String = ""
        Dim strWUID1 As String
        Dim strWSQL As String

        ORCA_Get_HokenUID = ""

        If strWPTID.Length = 0 Then
            Return ""
        End If

        ' If several rows match, only the first one read is examined, because of the Exit While
        ' below.
        strWSQL = "select * from tbl_clm_uid where ptid='" & EscapeSqlLiteral(strWPTID) & "' AND sryka='" & EscapeSqlLiteral(strWKa) & "'"
        intWResult = Execute_QueryNpgSQL(strWSQL, 1)
        If (NpgsqlDataRdr Is Nothing = False) AndAlso NpgsqlDataRdr.HasRows Then
            While NpgsqlDataRdr.Read()

                ' The row has twenty paired columns, hkncombi1 to hkncombi20 and uid1 to uid20,
                ' and the first matching pair wins. For example, if hkncombi3 holds 2 and
                ' intWCombi is 2, uid3 is returned.
                For intWIdx = 1 To 20

                    strWHokenCombi = "hkncombi" & intWIdx.ToString
                    ' Each column is converted to an integer before comparing. A blank or
                    ' non-numeric value makes Convert.ToInt32 throw, and since there is no Try,
                    ' the exception reaches the caller.
                    If Convert.ToInt32(NpgsqlDataRdr(strWHokenCombi).ToString.Trim()) = intWCombi Then
                        strWUID1 = "uid" & intWIdx.ToString
                        strWUID = NpgsqlDataRdr(strWUID1).ToString.Trim()
                        Exit For
                    End If
                Next
                Exit While

            End While
        End If

        ' Returns the empty initial value when no row exists or none of the twenty columns
        ' matched.
        Return strWUID

    End Function

    ''' <summary>
    ''' Loads the current record for management code 1001 and splits it into the prefecture code,
    ''' score table, institution code, category, ID and name fields. It returns 0 on success or when
    ''' nothing is found, and 1 only when an exception occurs.
    ''' </summary>
    Public Function ORCA_GET_HospitalData1() As Integer
        Dim intWResult As Integer
        Dim strHospitalData As String = ""
        Dim strWSQL As String

        Try
            ' The fields are cleared first, so a missing row or an empty kanritbl leaves them
            ' empty while still returning 0.
            strORCAHospitalKenCode = ""
            strORCAHospitalTensu = ""
            strORCAHospitalCode = ""
            strORCAHospitalKubun = ""
            strORCAHospitalID = ""
            strORCAHospitalName = ""

            ' An end date of 99999999 selects the record that is open-ended, meaning the one
            ' currently in force.
            strWSQL = "select * from tbl_syskanri where kanricd='1001' AND edyukymd='99999999'"
            intWResult = Execute_QueryNpgSQL(strWSQL, 1)
            If (NpgsqlDataRdr Is Nothing = False) AndAlso NpgsqlDataRdr.HasRows Then
                While NpgsqlDataRdr.Read()                                                  ' 取得できた

                    If IsDBNull(NpgsqlDataRdr("kanritbl")) = False Then                     ' データあり
                        ' The whole kanritbl is trimmed before cutting fixed columns, so a name
                        ' shorter than its 60 characters is padded back to 95 characters.
                        strHospitalData = NpgsqlDataRdr("kanritbl").ToString.Trim()
                        If strHospitalData.Length > 0 Then
                            strHospitalData = strHospitalData.PadRight(95)
                            ' The layout is 0-1 prefecture, 2 score table, 3-9 institution code,
                            ' 10 category, 11-34 ID and 35-94 name; the name ends exactly at the
                            ' padded length of 95.
                            strORCAHospitalKenCode = strHospitalData.Substring(0, 2)        ' 医療機関県コード
                            strORCAHospitalTensu = strHospitalData.Substring(2, 1)          ' 医療機関点数表 1:医科入院 2:医科外来　3:歯科入院 4:歯科外来
                            strORCAHospitalCode = strHospitalData.Substring(3, 7)           ' 医療機関コード
                            strORCAHospitalKubun = strHospitalData.Substring(10, 1)         ' 医院 0:病院 1 歯科 2
                            strORCAHospitalID = strHospitalData.Substring(11, 24).Trim
                            strORCAHospitalName = strHospitalData.Substring(35, 60).Trim   ' 医療機関の不要な空白を削除し、変数に設定
                        End If

                    End If

                    Exit While
                End While
            End If

            ' Reaching this line returns 0 whether or not any record was found, so the caller must
            ' check the fields to tell the two cases apart.
            Return 0

        Catch ex As Exception
            ' Fields cleared before the failure stay empty, while fields already assigned keep
            ' their new values.
            Return 1

        End Try
    End Function

    ''' <summary>
    ''' Loads the current record for management code 1002 into the zip code, address, telephone and
    ''' fax fields, using the same return codes as ORCA_GET_HospitalData1.
    ''' </summary>
    Public Function ORCA_GET_HospitalData2() As Integer
        Dim intWResult As Integer
        Dim strHospitalData As String = ""
        Dim strWSQL As String

        Try
            strORCAHospitalZip = ""
            strORCAHospitalAddress = ""
            strORCAHospitalTel = ""
            strORCAHospitalFax = ""

            ' As with code 1001, an end date of 99999999 picks the open-ended current record.
            strWSQL = "select * from tbl_syskanri where kanricd='1002' AND edyukymd='99999999'"
            intWResult = Execute_QueryNpgSQL(strWSQL, 1)
            If (NpgsqlDataRdr Is Nothing = False) AndAlso NpgsqlDataRdr.HasRows Then
                While NpgsqlDataRdr.Read()

                    ' There is no IsDBNull test here: a NULL column yields an empty string from
                    ' ToString, which takes the Length = 0 path and leaves the fields empty.
                    strHospitalData = NpgsqlDataRdr("kanritbl").ToString.Trim                   ' 医療機関情報
                    If strHospitalData.Length > 0 Then
                        ' The layout is 0-6 zip, 7-106 address, 107-121 tel, 122-136 fax, so the
                        ' trimmed data is padded back to 137 characters.
                        ' Unlike HospitalData1, these fields keep their padding because they are
                        ' not trimmed.
                        strHospitalData = strHospitalData.PadRight(137)
                        strORCAHospitalZip = strHospitalData.Substring(0, 7)                   ' 郵便番号
                        strORCAHospitalAddress = strHospitalData.Substring(7, 100)                   ' 住所
                        strORCAHospitalTel = strHospitalData.Substring(107, 15)                   ' 電話
                        strORCAHospitalFax = strHospitalData.Substring(122, 15)                   ' FAX
                    End If

                    Exit While
                End While
            End If

            ' As in ORCA_GET_HospitalData1, returning 0 does not mean a row was found.
            Return 0

        Catch ex As Exception
            Return 1

        End Try
    End Function

End Module
