''' <summary>
''' 集計（Get_MisyuuData）と、それが頼る規則（集計区分、保険区分、患者番号、日付）
''' </summary>
<Collection("ORCA")>
Public Class MisyuuDataTests
    Implements IDisposable

    ''' <summary>
    ''' Rows are read for this machine only and in bill-number order, so the expected arrays can be
    ''' compared by position.
    ''' </summary>
    Private ReadOnly strMisyuuSql As String = "SELECT 伝票番号, 外来入院, 請求日, 入金額計, 自費入金相当分, 保険入金相当分, 保険区分, 集計区分, 保険種類" & _
                                              " FROM 作業用未収金 WHERE マシン名=? ORDER BY 伝票番号"

    ''' <summary>
    ''' Fixture: three patients and five bills whose payments cover overpaid, fully paid, partly
    ''' paid, paid after the reference day and refunded; xUnit builds the class anew for each test,
    ''' so every test starts from this set.
    ''' </summary>
    Public Sub New()
        Use_ORCA()
        ORCA_Clear()
        New_WorkFile()
        ' 2031年1月、基準日 2031/01/22
        ORCA_Patient(9001, "山田 太郎", "ヤマダ タロウ", "060", "", "国保")
        ORCA_Patient(9002, "佐藤 花子", "サトウ ハナコ", "", "012", "生活保護")
        ORCA_Patient(9003, "鈴木 一郎", "スズキ イチロウ", "039", "", "後期")
        ' 3000 + 1000 + 500 = 4500 billed; one 5000 payment overpays it by 500, yet the bill still
        ' appears in the full aggregation.
        ORCA_Bill(9001, "2", 90011, "20310110", 3000, 1000, 500, "20310110", "1", 5000)    ' 過入金
        ORCA_Bill(9001, "2", 90012, "20310112", 2000, 0, 0, "20310112", "1", 2000)         ' 入金済み
        ORCA_Bill(9001, "2", 90013, "20310114", 3000, 1000, 500, "20310114", "1", 1200)    ' 一部入金
        ' 10000 owed, 4000 paid on the bill day and 6000 paid after the reference day that most
        ' tests use.
        ORCA_Bill(9002, "1", 90021, "20310120", 10000, 0, 0, "20310120", "1", 4000, "20310125", "1", 6000)  ' 基準日後の入金
        ' Payment kind "2" is a refund that ORCA_Bill subtracts, so 3000 − 1000 = 2000 is paid on
        ' a 3000 bill.
        ORCA_Bill(9003, "2", 90031, "20310115", 3000, 0, 0, "20310115", "1", 3000, "20310116", "2", 1000)  ' 返金
        DB_Open_OLEDB()
        ' The keys are stored as "0" and "39", without leading zeros, so the checks below show
        ' that insurance codes such as "00" and "039" are matched as numbers.
        Execute_Query_OleDB("INSERT INTO 集計区分 VALUES ('0', '国保', '1'), ('39', '後期', '2')", 0)
        DB_Close_OLEDB()
        ' It runs only after the insert, so whatever it loads from 集計区分 includes these two rows.
        Set_Calc_Kubun()
    End Sub

    ''' <summary>
    ''' Both source connections are closed before clearing the test data.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close_ORCA_DB()
        Close_ORCA_DB2()
        ORCA_Clear()
    End Sub

    ''' <summary>
    ''' Opens both source connections around one Get_MisyuuData call covering the whole month,
    ''' always day 01 to 31, and returns its result: 0 on success and -1 on failure in these tests.
    ''' </summary>
    Private Function Syukei(ByVal strGainyuu As String, ByVal intFlag As Integer, ByVal strKijyun As String, _
                            Optional ByVal strMonth As String = "2031/01") As Integer
        Dim intRet As Integer
        Open_ORCA_DB()
        Open_ORCA_DB2()
        intRet = Get_MisyuuData(strMonth & "/01", strMonth & "/31", strGainyuu, intFlag, strKijyun)
        Close_ORCA_DB()
        Close_ORCA_DB2()
        Return intRet
    End Function

    <Fact>
    Public Sub Syukei_keeps_unpaid_bills_with_payment_split_and_kubun()
        Assert.Equal(0, Syukei("全て", 0, "2031/01/22"))

        ' 90012 は入金済み。90011: 5000 入金 → 自費 1500 / 保険 3000、90013: 1200 → 1200 / 0（コードのコメントの例）
        ' 90021: 基準日後の 6000 は数えない、公費 012 → XX（数字でないので集計区分 4）、90031: 返金 1000 を引く
        Assert.Equal({"90011|外来|2031/01/10|5000|1500|3000|00|1|国保",
                      "90013|外来|2031/01/14|1200|1200|0|00|1|国保",
                      "90021|入院|2031/01/20|4000|0|4000|XX|4|生活保護",
                      "90031|外来|2031/01/15|2000|0|2000|39|2|後期"}, Work_Rows(strMisyuuSql, strMyMachineName))
        ' 請求2件の患者も 作業用患者 は1行
        Assert.Equal({"09001|ヤマダ タロウ|山田 太郎", "09002|サトウ ハナコ|佐藤 花子", "09003|スズキ イチロウ|鈴木 一郎"},
                     Work_Rows("SELECT 患者番号, フリガナ, 氏名 FROM 作業用患者 WHERE マシン名=? ORDER BY 患者番号", strMyMachineName))
    End Sub

    <Fact>
    Public Sub Syukei_filters_gainyuu_kanyukin_and_kijyunbi()
        ' Outpatient bills only, and flag 1 also drops the overpaid 90011, so only 90013 and 90031
        ' remain.
        Assert.Equal(0, Syukei("外来", 1, "2031/01/22"))
        Assert.Equal({"90013", "90031"}, Work_Rows("SELECT 伝票番号 FROM 作業用未収金 WHERE マシン名=? ORDER BY 伝票番号", strMyMachineName))

        ' Inpatient bills only leaves 90021, still owing because its second payment falls after
        ' the reference day.
        Assert.Equal(0, Syukei("入院", 0, "2031/01/22"))
        Assert.Equal({"90021"}, Work_Rows("SELECT 伝票番号 FROM 作業用未収金 WHERE マシン名=?", strMyMachineName))
        ' 基準日を後の入金の日にすると 90021 は入金済み
        Assert.Equal(0, Syukei("入院", 0, "2031/01/25"))
        Assert.Empty(Work_Rows("SELECT 伝票番号 FROM 作業用未収金 WHERE マシン名=?", strMyMachineName))
    End Sub

    <Fact>
    Public Sub Syukei_error_returns_close_their_messages()
        ' データなし
        Dim lstCaptions As List(Of String) = Answer_MessageBox(Sub() Assert.Equal(-1, Syukei("全て", 0, "2041/01/22", "2041/01")))
        ' 自費金額が NULL の請求（例外）、患者の登録がない請求（作業用患者に入らない）は成功としない
        ORCA_Bill(9001, "2", 90014, "20510110", 1000, 0, 0, "20510110", "1", 0)
        ORCA_Execute("UPDATE tbl_syunou_main SET jihi_total=NULL WHERE ptid=9001 AND denpnum=90014")
        ' Each case uses its own later month, so the bills added for one case never fall inside
        ' another case's range.
        lstCaptions.AddRange(Answer_MessageBox(Sub() Assert.Equal(-1, Syukei("全て", 0, "2051/01/22", "2051/01"))))
        ORCA_Bill(9005, "2", 90051, "20610110", 1000, 0, 0, "20610110", "1", 0)
        lstCaptions.AddRange(Answer_MessageBox(Sub() Assert.Equal(-1, Syukei("全て", 0, "2061/01/22", "2061/01"))))
        ' Pointing the work file at a path that does not exist makes the run fail on the work
        ' data; the next test gets a new file from the constructor.
        strWorkAccessDBName = IO.Path.Combine(IO.Path.GetTempPath(), "no_such_work_file.db")
        lstCaptions.AddRange(Answer_MessageBox(Sub() Assert.Equal(-1, Syukei("全て", 0, "2031/01/22"))))
        Assert.Equal({"データなし", "エラー Get MisyuuData", "エラー", "エラー"}, lstCaptions)
    End Sub

    <Fact>
    Public Sub Get_Calc_Kubun_matches_as_numbers_else_4()
        ' "00" and "039" match the keys "0" and "39" as numbers; "40" has no row and "R1" is not a
        ' number, so both give "4".
        Assert.Equal("1", Get_Calc_Kubun("00"))
        Assert.Equal("2", Get_Calc_Kubun("039"))
        Assert.Equal("4", Get_Calc_Kubun("40"))
        Assert.Equal("4", Get_Calc_Kubun("R1"))
    End Sub

    <Fact>
    Public Sub HokenCombi_codes_and_seido()
        ORCA_Patient(9004, "労災 太郎", "ロウサイ タロウ", "971", "", "労災")
        Open_ORCA_DB2()
        ' Each result is a "code,seido" pair; combination 2 does not exist for 9004, so only the
        ' comma comes back.
        Assert.Equal("00,国保", ORCA_Get_HokenCombi_Data2("9001", "1"))
        Assert.Equal("XX,生活保護", ORCA_Get_HokenCombi_Data2("9002", "1"))
        Assert.Equal("39,後期", ORCA_Get_HokenCombi_Data2("9003", "1"))
        Assert.Equal("R1,労災", ORCA_Get_HokenCombi_Data2("9004", "1"))
        Assert.Equal(",", ORCA_Get_HokenCombi_Data2("9004", "2"))
    End Sub

    <Fact>
    Public Sub Create_OrcaKanjyaCode_pads_to_keta_only()
        ' intORCAKanjyaKeta is a shared module field, so it is saved here and put back at the end
        ' for later tests.
        Dim intKeta As Integer = intORCAKanjyaKeta
        intORCAKanjyaKeta = 6
        ' A shorter number is zero-padded to the width, a longer one comes back unchanged, and an
        ' empty one stays empty.
        Assert.Equal("000123", Create_OrcaKanjyaCode("0123"))
        Assert.Equal("1234567", Create_OrcaKanjyaCode("1234567"))
        Assert.Equal("", Create_OrcaKanjyaCode(""))
        intORCAKanjyaKeta = 11
        ' A width of 6 pads, but a width of 11 gives an empty string even for a short number.
        Assert.Equal("", Create_OrcaKanjyaCode("123"))
        intORCAKanjyaKeta = intKeta
    End Sub

    <Fact>
    Public Sub Convert_ORCADate_gives_empty_for_no_date()
        ' Only a valid yyyyMMdd converts; "99999999", an impossible month and day, and a blank all
        ' give an empty string.
        Assert.Equal("2031/01/22", Convert_ORCADate("20310122"))
        Assert.Equal("", Convert_ORCADate("99999999"))
        Assert.Equal("", Convert_ORCADate("20311332"))
        Assert.Equal("", Convert_ORCADate(" "))
    End Sub

End Class
