' Builds a per-machine snapshot of unpaid invoices in an OLE DB work database from billing data
' read through Npgsql. Get_MisyuuData clears this machine's rows from 作業用未収金 and 作業用患者, then runs
' one grouped query. Each invoice whose billed amount differs from its net payments goes into
' 作業用未収金, each patient gets one 作業用患者 row, and a final update splits payments into self-pay and
' insurance portions. Set_Calc_Kubun should run beforehand to load the table Get_Calc_Kubun uses
' to tag rows with a 集計区分; otherwise every row gets 4. Get_Sys and Put_Sys read and write printer
' and sort settings in an ini file beside the executable.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports Npgsql
Imports System.Data.OleDb
Imports System.Text
Module basORCA_MisyuuIchiran

    Public strDB_DSN As String = ""

    Public strNowKanjyaCode As String '操作する患者番号
    Public strNowKanjyaID As String
    Public strNowKanjyaName As String '操作する患者名

    ''' <summary>
    ''' Loaded by Get_Sys, which uses 1 and 5 when the ini lacks the key, and saved back by Put_Sys.
    ''' </summary>
    Public intIchiranSort As Integer = 0      '任意の集計時のソート順
    Public intIchiranDetailSort As Integer = 0
    Public lngWGT(20) As Long '集計日

    ''' <summary>
    ''' Read from and written to the PrinterName key of the ini file; empty when that key is
    ''' missing.
    ''' </summary>
    Public strPrinterName As String

    ''' <summary>
    ''' Parallel 101-slot arrays filled from slot 1 upwards by Set_Calc_Kubun, with slot 0 left
    ''' empty: insurance category, its name and its 集計区分. intCalcCount holds how many slots are
    ''' filled.
    ''' </summary>
    Public strCalcNum(100) As String
    Public strCalcData(100) As String
    Public strCalcKubun(100) As String
    Public intCalcCount As Integer 
    
    ''' <summary>
    ''' Returns 0 when the work tables are filled and -1 after any failure, including an empty query
    ''' result. strWSDay and strWEDay bound the period and strWKDay is the payment cutoff, all in
    ''' yyyy/mm/dd form with the slashes stripped. strWGainyuu "外来" or "入院" restricts to one kind
    ''' and anything else keeps both; intWFlag 1 drops invoices already overpaid.
    ''' </summary>
    Public Function Get_MisyuuData(ByVal strWSDay As String, _
                                  ByVal strWEDay As String, _
                                  ByVal strWGainyuu As String, _
                                  ByVal intWFlag As Integer, _
                                  ByVal strWKDay As String) As Integer

        Dim intRet As Integer
        Dim intRetCode As Integer = 0
        Dim strPaTData As String = ""
        Dim strHokenCombiData() As String = New String(2) {}
        Dim strMisyuuData() As String
        Dim strSql As String
        Dim strSql2 As String
        Dim strWHD As String
        Dim strHENK As String = ""
        Dim strCalcK As String
        Dim strPaTKuData As String = ""
        Dim strSql3 As String
        Dim strWHDD As String
        Dim lstWPatient As New List(Of String)    '作業用患者へ登録済みの患者ID

        ' Slots 1 to 22 line up with the 22 INSERT columns before マシン名, and slot 0 stays unused.
        ' The same array is reused for every row.
        ReDim strMisyuuData(22)

        strWHD = ""
        strWHDD = ""
        strHENK = ","
        strCalcK = ""
        intRet = 0
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            intRetCode = DB_Open_OLEDB()


            ' Only this machine's rows are removed, so several machines can share the work tables.
            strSql = "DELETE FROM 作業用未収金 WHERE マシン名='" & Esc_SqlStr(strMyMachineName) & "'"
            intRetCode = Execute_Query_OleDB(strSql, 0)
            If intRetCode <> 0 Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MessageBox.Show("作業用未収金が削除できません。", "エラー", _
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return -1
            End If


            strSql = "DELETE FROM 作業用患者 WHERE マシン名='" & Esc_SqlStr(strMyMachineName) & "'"
            intRetCode = Execute_Query_OleDB(strSql, 0)
            If intRetCode <> 0 Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MessageBox.Show("作業用患者が削除できません。", "エラー", _
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return -1
            End If
            '期間設定
            strWHD = " Between '" & Esc_SqlStr(strWSDay.Replace("/", "")) & "' and '" & Esc_SqlStr(strWEDay.Replace("/", "")) & "'"

            ' Payments dated after this cutoff count as zero in the nyuhen_money1 sum below.
            strWHDD = Esc_SqlStr(strWKDay.Replace("/", ""))

            Dim strGainyuu As String = ""
            ' Outpatient is nyugaikbn 2 and inpatient 1, the same codes the loop maps back to
            ' labels.
            If strWGainyuu = "外来" Then
                strGainyuu = " AND tbl_syunou_main.nyugaikbn='2'"
            ElseIf strWGainyuu = "入院" Then
                strGainyuu = " AND tbl_syunou_main.nyugaikbn='1'"
            End If

            ' Keeps only invoices whose billed amount is not below the recorded payment total.
            If intWFlag = 1 Then
                strGainyuu = strGainyuu & " AND skymoney - nyukin_total >=0"
            End If

            ' The WHERE ends in a CASE with no operator, so strWHD's Between clause completes it:
            ' outpatient invoices are filtered by billing start date, inpatient ones by billing
            ' end date. The Sum nets payment movements and counts kind 2 as negative. For example,
            ' 3000 paid, 500 of kind 2 and 1000 after the cutoff give 3000 - 500 + 0 = 2500.
            strSql = "SELECT" & _
                     " tbl_syunou_main.ptid," & _
                     " tbl_syumei.nyugaikbn," & _
                     " tbl_syumei.denpnum," & _
                     " tbl_syunou_main.denpjtikbn," & _
                     " tbl_syunou_main.createkbn," & _
                     " tbl_syunou_main.skystymd," & _
                     " tbl_syunou_main.skystymd," & _
                     " tbl_syunou_main.skyedymd," & _
                     " tbl_syunou_main.hkncombinum," & _
                     " Max(tbl_syunou_main.total_hknten) AS total_hknten1," & _
                     " Max(tbl_syunou_main.hkntekmoney) AS hkntekmoney1  " & _
                     ", Max(tbl_syunou_main.total_tgmoney) AS total_tgmoney1," & _
                     " Max(tbl_syunou_main.total_tgmoney_tax) AS total_tgmoney_tax1," & _
                     " Max(tbl_syunou_main.tgmoney_tax_sai) AS tgmoney_tax_sai1," & _
                     " Max(tbl_syunou_main.jihi_total) AS jihi_total1," & _
                     " Max(tbl_syunou_main.jihi_total_tax) AS jihi_total_tax1," & _
                     " Max(tbl_syunou_main.jihi_tax) AS jihi_tax1," & _
                     " Max(tbl_syunou_main.chosei) AS chosei1," & _
                     " Max(tbl_syunou_main.secmoney) AS secmoney1," & _
                     " Max(tbl_syunou_main.discount_money) AS discount_money1," & _
                     " Max(tbl_syunou_main.skymoney) AS skymoney1," & _
                     " Sum(case when nyuhen_ymd>'" & strWHDD & "' then 0 else case when nyuhen_kbn='2' then nyuhen_money*-1 else  nyuhen_money end end) AS nyuhen_money1" & _
                     " FROM tbl_syumei INNER JOIN tbl_syunou_main ON (tbl_syumei.nyugaikbn = tbl_syunou_main.nyugaikbn) AND (tbl_syumei.ptid = tbl_syunou_main.ptid) AND (tbl_syumei.denpnum = tbl_syunou_main.denpnum)" & _
                     " WHERE (denpjtikbn='1' or  denpjtikbn='2') AND createkbn<>'3' AND CASE WHEN tbl_syunou_main.nyugaikbn='2' THEN skystymd else skyedymd END "

            ' Groups one row per invoice key, so each Max yields a single value per invoice while
            ' the payment Sum runs over all joined rows.
            strSql2 = " GROUP BY tbl_syunou_main.ptid, tbl_syumei.nyugaikbn, tbl_syumei.denpnum, tbl_syunou_main.denpjtikbn, tbl_syunou_main.createkbn, tbl_syunou_main.skystymd, tbl_syunou_main.skystymd, tbl_syunou_main.skyedymd, tbl_syunou_main.hkncombinum"


            ' Mode 1 leaves the result in NpgsqlDataRdr, which the loop below reads.
            intRetCode = Execute_QueryNpgSQL(strSql & strWHD & strGainyuu & strSql2, 1)
            '作業用未収金へデータの設定
            strSql = "INSERT INTO 作業用未収金(患者ID, 外来入院, 伝票番号, 伝票区分, 作成区分, 請求日, 発生日, 請求期間自, 請求期間至, 保険組番号, 保険点数, 保険負担金, 適用外金額, 適用外金額税込, 適用外金額内消費税, 自費金額, 自費金額内消費税, 調整金, 保証金額, 減免金額, 請求金額, 入金額計, マシン名"


            If Not (NpgsqlDataRdr Is Nothing OrElse NpgsqlDataRdr.HasRows = False) Then
                Do While NpgsqlDataRdr.Read
                    intRet = 0

                    ' Only outstanding balances go on. Billed 5000 against net payments of 5000 is
                    ' skipped, while 5000 against 2500 is written. A negative difference is also
                    ' written.
                    If NpgsqlDataRdr("skymoney1") - NpgsqlDataRdr("nyuhen_money1") <> 0 Then


                        strMisyuuData(1) = NpgsqlDataRdr("ptid").ToString.Trim()

                        If NpgsqlDataRdr("nyugaikbn").ToString.Trim() = "1" Then
                            strMisyuuData(2) = "入院"
                        Else
                            strMisyuuData(2) = "外来"
                        End If

                        strMisyuuData(3) = NpgsqlDataRdr("denpnum").ToString.Trim()
                        strMisyuuData(4) = NpgsqlDataRdr("denpjtikbn").ToString.Trim()
                        ' createkbn is compared untrimmed, so the blank code matches a single
                        ' space.
                        If NpgsqlDataRdr("createkbn").ToString = " " Then
                            strMisyuuData(5) = "外来"
                        ElseIf NpgsqlDataRdr("createkbn").ToString = "1" Then
                            strMisyuuData(5) = "退院請求"
                        ElseIf NpgsqlDataRdr("createkbn").ToString = "2" Then
                            strMisyuuData(5) = "定期請求"
                        End If

                        ' Inpatient invoices date both the bill and the occurrence at period end
                        ' and record both period ends. Outpatient ones use the start date for all
                        ' three and leave period end NULL. Slot 9 carries its own quotes because
                        ' NULL must go into the SQL unquoted.
                        If strMisyuuData(2) = "入院" Then
                            strMisyuuData(6) = Convert_ORCADate(NpgsqlDataRdr("skyedymd").ToString.Trim())
                            strMisyuuData(7) = Convert_ORCADate(NpgsqlDataRdr("skyedymd").ToString.Trim())
                            strMisyuuData(8) = Convert_ORCADate(NpgsqlDataRdr("skystymd").ToString.Trim())
                            strMisyuuData(9) = "'" & Convert_ORCADate(NpgsqlDataRdr("skyedymd").ToString.Trim()) & "'"
                        Else
                            strMisyuuData(6) = Convert_ORCADate(NpgsqlDataRdr("skystymd").ToString.Trim())
                            strMisyuuData(7) = Convert_ORCADate(NpgsqlDataRdr("skystymd").ToString.Trim())
                            strMisyuuData(8) = Convert_ORCADate(NpgsqlDataRdr("skystymd").ToString.Trim())
                            strMisyuuData(9) = "NULL"
                        End If
                        strMisyuuData(10) = NpgsqlDataRdr("hkncombinum").ToString.Trim()
                        strMisyuuData(11) = NpgsqlDataRdr("total_hknten1").ToString.Trim()
                        strMisyuuData(12) = NpgsqlDataRdr("hkntekmoney1").ToString.Trim()
                        strMisyuuData(13) = NpgsqlDataRdr("total_tgmoney1").ToString.Trim()
                        strMisyuuData(14) = NpgsqlDataRdr("total_tgmoney_tax1").ToString.Trim()
                        strMisyuuData(15) = NpgsqlDataRdr("tgmoney_tax_sai1").ToString.Trim()
                        ' The self-pay amount is stored tax-inclusive by adding the two columns as
                        ' numbers, which Option Strict Off permits on the reader's values.
                        strMisyuuData(16) = CStr(NpgsqlDataRdr("jihi_total1") + NpgsqlDataRdr("jihi_total_tax1"))
                        strMisyuuData(17) = NpgsqlDataRdr("jihi_tax1").ToString.Trim()
                        strMisyuuData(18) = NpgsqlDataRdr("chosei1").ToString.Trim()
                        strMisyuuData(19) = NpgsqlDataRdr("secmoney1").ToString.Trim()
                        strMisyuuData(20) = NpgsqlDataRdr("discount_money1").ToString.Trim()
                        strMisyuuData(21) = NpgsqlDataRdr("skymoney1").ToString.Trim()
                        strMisyuuData(22) = NpgsqlDataRdr("nyuhen_money1").ToString.Trim()

                        intRet = 1
                        ' The 作業用患者 insert later in this loop reads the strORCAPatient globals
                        ' after this call.
                        intRetCode = ORCA_Get_PatientData2(strMisyuuData(1))

                        strPaTData = ""
                        intRet = 2


                        ' Parsing the combination number drops leading zeros, so 0001 is passed as
                        ' 1. A non-numeric value throws and ends the run through the Catch.
                        strPaTData = ORCA_Get_HokenCombi_Data2(strMisyuuData(1), Int32.Parse(strMisyuuData(10)).ToString)

                        intRet = 3

                        ' The result is a comma-separated insurance category and type. When
                        ' nothing comes back, splitting a lone comma still yields two empty items,
                        ' so both optional columns below are skipped and no index runs past the
                        ' array.
                        If strPaTData.Length > 0 Then
                            strHokenCombiData = strPaTData.Split(","c)
                        Else
                            strHokenCombiData = strHENK.Split(","c)
                        End If

                        intRet = 4
                        ' The column list is copied fresh for each row, so optional columns
                        ' appended for one invoice do not carry over to the next.
                        strSql2 = strSql


                        ' Numeric amounts go in unquoted, while text fields are quoted here; the
                        ' period end brings its own quoting from slot 9.
                        strSql3 = " VALUES (" & strMisyuuData(1) & _
                                     ",'" & strMisyuuData(2) & _
                                     "','" & strMisyuuData(3) & _
                                     "','" & strMisyuuData(4) & _
                                     "','" & strMisyuuData(5) & _
                                     "','" & strMisyuuData(6) & _
                                     "','" & strMisyuuData(7) & _
                                     "','" & strMisyuuData(8) & _
                                     "'," & strMisyuuData(9) & _
                                     ",'" & strMisyuuData(10) & _
                                     "'," & strMisyuuData(11) & _
                                     "," & strMisyuuData(12) & _
                                     "," & strMisyuuData(13) & _
                                     "," & strMisyuuData(14) & _
                                     "," & strMisyuuData(15) & _
                                     "," & strMisyuuData(16) & _
                                     "," & strMisyuuData(17) & _
                                     "," & strMisyuuData(18) & _
                                     "," & strMisyuuData(19) & _
                                     "," & strMisyuuData(20) & _
                                     "," & strMisyuuData(21) & _
                                     "," & strMisyuuData(22) & _
                                     ",'" & Esc_SqlStr(strMyMachineName) & _
                                     "'"

                        intRet = 5
                        If strHokenCombiData(0).Length > 0 Then
                            strSql2 = strSql2 & ",保険区分"
                            strSql3 = strSql3 & ",'" & Esc_SqlStr(strHokenCombiData(0)) & "'"

                            ' The 集計区分 is inserted unquoted as a number. It is 4 when
                            ' Set_Calc_Kubun loaded no matching category.
                            strCalcK = Get_Calc_Kubun(strHokenCombiData(0))
                            intRet = 6
                            If strCalcK.Length > 0 Then
                                strSql2 = strSql2 & ",集計区分"
                                strSql3 = strSql3 & "," & strCalcK
                            End If
                        End If

                        intRet = 7
                        If strHokenCombiData(1).Length > 0 Then
                            strSql2 = strSql2 & ",保険種類"
                            strSql3 = strSql3 & ",'" & Esc_SqlStr(strHokenCombiData(1)) & "'"
                        End If


                        intRet = 8
                        intRetCode = Execute_Query_OleDB(strSql2 & ")" & strSql3 & ")", 0)
                        If intRetCode <> 0 Then
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            MessageBox.Show("作業用未収金に登録できません。", "エラー", _
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return -1
                        End If

                        intRet = 10
                        ' strWHD is no longer needed for the period filter and is reused as the
                        ' 作業用患者 column list. Patient ID goes in unquoted, and name, zip, address
                        ' and phones are added only when non-empty.
                        strWHD = "INSERT INTO 作業用患者 ( 患者番号, 患者ID, フリガナ, 性別, 生年月日,マシン名"

                        strPaTKuData = " VALUES ('" & Esc_SqlStr(strORCAPatientCode) & _
                                        "'," & strORCAPatientID & _
                                        ",'" & Esc_SqlStr(strORCAPatientKana) & _
                                        "','" & Esc_SqlStr(strORCAPatientSex) & _
                                        "','" & Esc_SqlStr(strORCAPatientBirth) & _
                                        "','" & Esc_SqlStr(strMyMachineName) & _
                                        "'"

                        If strORCAPatientName.Length > 0 Then
                            strWHD = strWHD & ",氏名"
                            strPaTKuData = strPaTKuData & ",'" & Esc_SqlStr(strORCAPatientName) & "'"
                        End If

                        If strORCAPatientHomeZip.Length > 0 Then
                            strWHD = strWHD & ",郵便番号"
                            strPaTKuData = strPaTKuData & ",'" & Esc_SqlStr(strORCAPatientHomeZip) & "'"
                        End If

                        If strORCAPatientHomeAdd.Length > 0 Then
                            strWHD = strWHD & ",住所"
                            strPaTKuData = strPaTKuData & ",'" & Esc_SqlStr(strORCAPatientHomeAdd) & "'"
                        End If

                        If strORCAPatientHomeTel.Length > 0 Then
                            strWHD = strWHD & ",電話"
                            strPaTKuData = strPaTKuData & ",'" & Esc_SqlStr(strORCAPatientHomeTel) & "'"
                        End If

                        If strORCAPatientHomeTel2.Length > 0 Then
                            strWHD = strWHD & ",電話２"
                            strPaTKuData = strPaTKuData & ",'" & Esc_SqlStr(strORCAPatientHomeTel2) & "'"
                        End If

                        ' 作業用患者は患者ごとに1行：同じ患者の2枚目からの請求では登録しない
                        If Not lstWPatient.Contains(strMisyuuData(1)) Then
                            intRetCode = Execute_Query_OleDB(strWHD & ")" & strPaTKuData & ")", 0)
                            If intRetCode <> 0 Then
                                System.Windows.Forms.Cursor.Current = Cursors.Default
                                MessageBox.Show("作業用患者に登録できません。", "エラー", _
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Return -1
                            End If
                            lstWPatient.Add(strMisyuuData(1))
                        End If

                    End If

                    ' Lets the window repaint and respond while long result sets are read.
                    System.Windows.Forms.Application.DoEvents()
                Loop
            Else
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ' An empty result counts as failure, and any database error text is appended to
                ' the message.
                MessageBox.Show("データがありません。" & NpgsqlErrorMsg, "データなし", _
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return -1
            End If

            '入金額計の入ったレコードだけ集計対象とする
            strSql = "UPDATE 作業用未収金 SET 自費入金相当分=IIf([入金額計]>=[適用外金額税込]+[自費金額],[適用外金額税込]+[自費金額],[入金額計])," & _
                              "保険入金相当分=IIf([入金額計]-[適用外金額税込]-[自費金額]>=[保険負担金],[保険負担金],IIf([入金額計]-[適用外金額税込]-[自費金額]>0,[入金額計]-[適用外金額税込]-[自費金額],0))" & _
                              " WHERE 作業用未収金.入金額計<>0"
            ' Payments fill the self-pay portion first, then the insurance share, which is capped
            ' at 保険負担金 and floored at zero. With 適用外金額税込 500, 自費金額 700 and 保険負担金 1500, a payment
            ' of 3000 gives 1200 and 1500. A payment of 1000 gives 1000 and 0.
            intRetCode = Execute_Query_OleDB(strSql, 0)
            If intRetCode <> 0 Then
                Return -1
            End If

            intRetCode = DB_Close_OLEDB()
            Return 0

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー Get MisyuuData", _
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Every path, the early returns included, closes the work file.
            intRetCode = DB_Close_OLEDB()
        End Try

        ' Reached only after an exception, so the cursor is restored here.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return -1

    End Function    '<--- End of Get_MisyuuData()

    ''' <summary>
    ''' Doubles single quotes for SQL literals, so a'b becomes a''b; Nothing is returned as is.
    ''' </summary>
    Private Function Esc_SqlStr(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the 集計区分 whose insurance category equals strWKubun when both are compared as
    ''' integers, so 01 matches 1. It falls back to 4 when nothing matches or intCalcCount is 0. It
    ''' also returns 4 when either side fails to parse, which stops the search at that entry.
    ''' </summary>
    Public Function Get_Calc_Kubun(ByVal strWKubun As String) As String
        Dim IchiranCount, iWKubun, iCalcNum As Integer

        Get_Calc_Kubun = "4"

        Try
            For IchiranCount = 1 To intCalcCount

                iWKubun = Int32.Parse(strWKubun)
                iCalcNum = Int32.Parse(strCalcNum(IchiranCount))

                If iWKubun = iCalcNum Then
                    Return strCalcKubun(IchiranCount)
                End If
            Next
        Catch ex As Exception
            Return "4"

        End Try

    End Function


    ''' <summary>
    ''' Loads the printer and both sort orders from the Option section of the ini named after the
    ''' executable, in its startup folder. A missing key gives the default, and a non-numeric sort
    ''' value makes Convert.ToInt32 throw.
    ''' </summary>
    Public Sub Get_Sys()
        Dim ret As Integer
        Dim sb As New StringBuilder(256)
        Dim strPath As String
        strPath = Application.StartupPath
        If Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If
        'iniファイルのパス
        strPath &= Get_AppExeName2() & ".ini"

        'プリンタ名
        ret = GetPrivateProfileString("Option", "PrinterName", "", sb, sb.Capacity, strPath)
        strPrinterName = sb.ToString

        'ソート順
        ret = GetPrivateProfileString("Option", "IchiranSort", "1", sb, sb.Capacity, strPath)
        intIchiranSort = Convert.ToInt32(sb.ToString())

        'ソート順（詳細）
        ret = GetPrivateProfileString("Option", "IchiranDetailSort", "5", sb, sb.Capacity, strPath)
        intIchiranDetailSort = Convert.ToInt32(sb.ToString())
    End Sub

    ''' <summary>
    ''' Writes the same three keys Get_Sys reads, so settings changed at run time survive a restart.
    ''' </summary>
    Public Sub Put_Sys()
        Dim ret As Integer
        Dim strPath As String
        strPath = Application.StartupPath
        If Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If
        'iniファイルのパス
        strPath &= Get_AppExeName2() & ".ini"

        'プリンタ名
        ret = WritePrivateProfileString("Option", "PrinterName", strPrinterName, strPath)
        'ソート順
        ret = WritePrivateProfileString("Option", "IchiranSort", intIchiranSort.ToString(), strPath)
        'ソート順（詳細）
        ret = WritePrivateProfileString("Option", "IchiranDetailSort", intIchiranDetailSort.ToString(), strPath)
    End Sub

    ''' <summary>
    ''' Reloads the category table into the parallel arrays from slot 1, sets intCalcCount and
    ''' returns DB_Close_OLEDB's code. The arrays stop at slot 100, so the table can supply at most
    ''' 100 rows.
    ''' </summary>
    Public Function Set_Calc_Kubun() As Integer

        Dim IchiranCount As Integer
        Dim strOledbStr As String
        Dim intRetCode As Integer = 0

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Clears all 101 slots so entries from an earlier load cannot linger past the new count.
        For IchiranCount = 0 To 100
            strCalcNum(IchiranCount) = ""
            strCalcData(IchiranCount) = ""
            strCalcKubun(IchiranCount) = ""

        Next

        intCalcCount = 0

        intRetCode = DB_Open_OLEDB()

        strOledbStr = "SELECT * FROM 集計区分"

        intRetCode = Execute_Query_OleDB(strOledbStr, 1)
        IchiranCount = 0
        If OledbDataRdr Is Nothing OrElse OledbDataRdr.HasRows = False Then
        Else
            Do While OledbDataRdr.Read
                IchiranCount = IchiranCount + 1
                strCalcNum(IchiranCount) = OledbDataRdr("保険区分").ToString.Trim
                strCalcData(IchiranCount) = OledbDataRdr("名称").ToString.Trim
                strCalcKubun(IchiranCount) = OledbDataRdr("集計区分").ToString.Trim
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If

        intRetCode = DB_Close_OLEDB()

        ' Set after the read so Get_Calc_Kubun scans exactly the rows just loaded; it is zero when
        ' the table is empty.
        intCalcCount = IchiranCount

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return intRetCode
    End Function

End Module
