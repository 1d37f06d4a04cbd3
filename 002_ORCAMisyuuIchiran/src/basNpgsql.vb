' Holds the shared state and helpers for talking to the ORCA PostgreSQL database through Npgsql,
' plus public arrays and strings that carry patient, insurance, reception and code-table data.
' Three parallel sets of connection, command, data reader and open flag exist, each driven by its
' own Open_ORCA_DB*, Execute_QueryNpgSQL* and Close_ORCA_DB* functions. A caller must open a set
' before executing on it, because the open call creates the command object that the execute call
' configures. Read queries leave their rows in that set's public reader for the caller to loop
' over, and the next execute on the same set closes that reader first. The Add_* functions copy a
' 1-based code table or a query result into a list of "code-name" items.
Option Strict Off
Option Explicit On

Imports Npgsql
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module basNpgsql
#Region "定数定義"
    ''' <summary>
    ''' Create_Connection_Npgsql and Create_Connection_Npgsql2 reset this to "" and never store the
    ''' string they build in it; the Open functions keep the live connection string in
    ''' strConnectionORCA instead.
    ''' </summary>
    Public strNpgsqlConnection As String
    ''' <summary>
    ''' Each reader belongs to the set with the same suffix. NpgsqlDataRdr is filled by
    ''' Execute_QueryNpgSQL and Execute_QueryNpgSQL_TimeOut over NpgsqlConn, NpgsqlDataRdr2 by
    ''' Execute_QueryNpgSQL2 over NpgsqlConn2, and NpgsqlDataRdr3 by Execute_QueryNpgSQL3 over
    ''' NpgsqlConn3. An Npgsql connection serves one open reader at a time, so the three sets let a
    ''' caller loop over one reader while querying on another connection.
    ''' </summary>
    Public NpgsqlDataRdr As Npgsql.NpgsqlDataReader
    Public NpgsqlDataRdr2 As Npgsql.NpgsqlDataReader
    Public NpgsqlDataRdr3 As Npgsql.NpgsqlDataReader
    Public NpgsqlConn As Npgsql.NpgsqlConnection
    Public NpgsqlConn2 As Npgsql.NpgsqlConnection
    Public NpgsqlConn3 As Npgsql.NpgsqlConnection
    ''' <summary>
    ''' These stay Nothing until the matching Open function creates them. An execute on a set that
    ''' was never opened therefore throws inside its Try and returns -1.
    ''' </summary>
    Public NpgsqlCmd As Npgsql.NpgsqlCommand
    Public NpgsqlCmd2 As Npgsql.NpgsqlCommand
    Public NpgsqlCmd3 As Npgsql.NpgsqlCommand
    Public NpgsqlDataAdapter As Npgsql.NpgsqlDataAdapter
    ''' <summary>
    ''' Only Open_ORCA_DB_Tran assigns this, and it is always a transaction on NpgsqlConn2.
    ''' </summary>
    Public NpgsqlTran As Npgsql.NpgsqlTransaction
    ''' <summary>
    ''' Every Execute function clears this at the start and fills it with the exception message on
    ''' failure, so it only describes the latest call.
    ''' </summary>
    Public NpgsqlErrorMsg As String
    Public strNowPatientID As String

    Public NpgsqlConnOpen As Boolean = False
    Public blnOpenORCADB As Boolean = False
    ''' <summary>
    ''' Each flag turns True only after its connection's Open succeeds and turns False on Close or
    ''' on a failed open. The Open and Close functions check it, so repeating either call does
    ''' nothing.
    ''' </summary>
    Public blnOpenORCADB2 As Boolean = False
    Public blnOpenORCADB3 As Boolean = False
    'ORCA用
    Public strORCAHospitalCode As String
    Public strORCAHospitalName As String
    Public strORCAHospitalKenCode As String
    Public strORCAHospitalTensu As String
    Public strORCAHospitalKubun As String
    Public strORCAHospitalID As String
    Public strORCAHospitalZip As String
    Public strORCAHospitalAddress As String
    Public strORCAHospitalTel As String
    Public strORCAHospitalFax As String
    '予約
    Public intORCAYoyakuDetailCount As Integer
    ''' <summary>
    ''' An array declared with bound n holds n + 1 elements, 0 to n. The loops in this module read
    ''' the tables from index 1.
    ''' </summary>
    Public strORCAYoyakuDetailCode(100) As String
    Public strORCAYoyakuDetailName(100) As String
    Public intRirekiKaCount As Integer '履歴科数
    Public strKaLastDay As String   '診療科別最終診療日付
    Public strWPatientLastDay As String '患者最終診療日
    Public strWPatientLastKa As String  '患者最終診療科

    Public strRirekiKaCode(30) As String
    Public strRirekiKaName(30) As String
    Public strRirekiKaFirstDay(30) As String
    Public strRirekiKaLastDay(30) As String

    Public strWYoyakuDay(5) As String
    Public strWYoyakuTime(5) As String
    Public strWYoyakuDoctor(5) As String
    Public strWYoyakuKa(5) As String
    Public strWYoyakuNaiyo(5) As String
    Public strWYoyakuMemo(5) As String
    Public strWYoyakuKakunin(5) As String
    Public strWYoyakuKubun(5) As String
    Public strWYoyakuMark(5) As String
    Public intORCAKeikaCount As Integer
    Public strORCAKeikaDay(10) As String

    '受付
    Public strWUketukeDay(10) As String
    Public strWUketukeTime(10) As String
    Public strWUketukeKa(10) As String
    Public strWUketukeKaCode(10) As String
    Public strWUketukeNaiyo(10) As String
    Public strWUketukeNaiyoCode(10) As String
    Public strWUketukeYoyaku(10) As String
    Public strWUketukeNumber(10) As String
    Public strWUketukeHoken(10) As String

    ' 処方
    Public strSyohoDay(3) As String
    Public intORCAYoyakuNaiyoCount As Integer
    Public strORCAYoyakuNaiyoCode(20) As String
    Public strORCAYoyakuNaiyo(20) As String
    Public intORCAYoyakuRenrakuCount As Integer
    Public strORCAYoyakuRenrakuCode(20) As String
    Public strORCAYoyakuRenraku(20) As String


#End Region

    '患者登録
    Public strPatientID As String
    Public strPatientKeitaiTel As String  '携帯電話番号
    Public strPatientEMail As String     '遷移元からの引数
    Public strPatientHomeTel As String     '遷移元からの引数

    '入院経歴
    Public strNyuinDay(10) As String
    Public strTaiinDay(10) As String
    Public strNyuinKa(10) As String
    Public strNyuinByotoCode(10) As String
    Public intNyuinCount As Integer = 0

    Public strPatientHokenNumber As String = ""
    Public strPatientHokenKigo As String = ""
    Public strPatientHokenBango As String = ""
    Public strPatientHokenHonka As String = ""
    Public strPatientHokenStart As String = ""
    Public strPatientHokenEnd As String = ""
    Public strPatientHokenCode As String = ""
    Public strPatientHokenName As String = ""
    Public intPatientKohiCount As Integer = 0

    Public strPatientKohiName(5) As String
    Public strPatientKohiNumberF(5) As String
    Public strPatientKohiNumberJ(5) As String
    Public strPatientKohiStart(5) As String
    Public strPatientKohiEnd(5) As String
    '保険情報
    Public strHokenkubun(5) As String
    Public strHokenNumber(5) As String
    Public strHokenKigo(5) As String
    Public strHokenBango(5) As String
    Public strHokenHojo(5) As String
    Public strHokenYuko(5) As String
    Public strHokenKakunin(5) As String
    Public strHokenFutan(5) As String
    Public strHokenHonka(5) As String
    Public strHokenYukoStart(5) As String
    Public strHokenHihoName(5) As String

    Public strHokenGetDay(5) As String
    Public strKohi1FNumber(5) As String
    Public strKohi1JNumber(5) As String
    Public strKohi2FNumber(5) As String
    Public strKohi2JNumber(5) As String
    Public strKohiYuko(5) As String
    Public strKohiYukoStart(5) As String
    Public strKohi2Yuko(5) As String
    Public strKohiKakunin(5) As String
    Public strKohi2Kakunin(5) As String
    Public strHohiFutan(5) As String
    ''' <summary>
    ''' Convert_Combi2Number and Get_HKNCombi compare slots 1 to 5 of this array as strings; neither
    ''' reads slot 0.
    ''' </summary>
    Public strHokenCombi(5) As String
    Public strHokenID(5) As String
    Public strKohiID(5) As String
    Public strKohi2ID(5) As String
    Public strHokenSyuSeido(5) As String
    Public strKohiSeido(5) As String
    Public strKohi2Seido(5) As String


    Public strWORCA_UkeNumber As String
    Public strWORCA_UkeTime As String
    Public strWORCA_YoyakuTime As String
    Public strWORCA_PTNumber As String
    Public strWORCA_PTName As String
    Public strWORCA_PTSex As String
    Public strWORCA_PTBirth As String
    Public strORCAKanjyaJyotai_1 As String
    Public strORCAPatientCode As String
    Public strORCAPatientID As String
    Public strORCAPatientKana As String
    Public strORCAPatientName As String
    Public strORCAPatientBirth As String
    Public strORCAPatientSex As String
    Public strORCAPatientAge As String
    Public strORCAPatientHomeZip As String
    Public strORCAPatientHomeAdd As String
    Public strORCAPatientHomeAdd2 As String
    Public strORCAPatientHomeTel As String
    Public strORCAPatientHomeTel2 As String
    Public strORCAPatientEmail As String
    Public strORCAPatientSetainushi As String
    Public strORCAPatientZokugara As String
    Public strORCAPatientJob As String
    Public strORCAPatientMobile As String
    Public strORCAPatientFax As String
    '2017/09/20 (再診受付）
    Public strORCAPatientCode2 As String
    Public strORCAPatientID2 As String
    Public strORCAPatientKana2 As String
    Public strORCAPatientName2 As String
    Public strORCAPatientBirth2 As String
    Public strORCAPatientSex2 As String
    Public strDrugYCode As String
    Public blnYohoCode As Boolean
    Public strDTaniCode As String
    Public strDtaniName As String


    Public intORCAUketukeNaiyoCount As Integer = 0
    Public strORCAUketukeNaiyoCode(10) As String
    Public strORCAUketukeNaiyo(10) As String

    '2017/12/18
    Public intRoomRateCode(20) As Integer
    Public intRoomRateKingaku(20) As Integer
    Public intRoomRateCount As Integer = 0
    '2018/03/20
    Public intHokenCount As Integer

    'ORCAコード登録
    Public strORCAKaCode(50) As String
    Public strORCAKaName(50) As String
    ''' <summary>
    ''' This is the number of filled slots in strORCAKaCode and strORCAKaName, counted from index 1.
    ''' It must not exceed 50, the arrays' upper bound.
    ''' </summary>
    Public intORCAKaCount As Integer = 0
    Public strORCANyukinCode(10) As String
    Public strORCANyukinName(10) As String
    Public intORCANyukinCount As Integer = 0
    Public strORCAByotoCode(50) As String
    Public strORCAByotoName(50) As String
    Public strORCAByotoNyuinCode(50) As String
    Public strORCAByotoNyuinName(50) As String
    ''' <summary>
    ''' This is the number of filled slots in strORCAByotoCode and strORCAByotoName, read from index
    ''' 1 and capped by the bound of 50.
    ''' </summary>
    Public intORCAByotoCount As Integer = 0
    Public strORCADoctorCode(50) As String
    Public strORCADoctorName(50) As String
    Public intORCADoctorCount As Integer = 0
    '============================================================================================
    Public Function Add_Byoto_Data2CombBox(ByVal objComb As LanmeRen.RalroNor) As Integer
        Dim i As Integer = 0
        Dim intRtn As Integer = 0
        Try
            'オブジェクトクリア
            objComb.Items.Clear()
            ' Slot 0 is skipped. A count of 0 leaves the list empty and still returns 0.
            For i = 1 To intORCAByotoCount
                objComb.Items.Add(strORCAByotoCode(i) & "-" & strORCAByotoName(i))
            Next i

            intRtn = 0
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Add_Generic_Data2CombBox(ByVal objComb As LanmeRen.RalroNor) As Integer
        Dim intRet As Integer = 0
        Dim intRtn As Integer = 0
        Dim strWkSQL As String
        Try
            'オブジェクトクリア
            objComb.Items.Clear()
            strWkSQL = "SELECT * FROM tbl_genericname" & " ORDER BY yakkakjncd"
            ' intRet is not checked; HasRows on the reader alone decides whether any items are
            ' added.
            intRet = Execute_QueryNpgSQL(strWkSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                While NpgsqlDataRdr.Read
                    objComb.Items.Add(NpgsqlDataRdr.Item("yakkakjncd").ToString.Trim & "-" & NpgsqlDataRdr.Item("genericname").ToString.Trim)
                    ' DoEvents on every row keeps the window responsive while a long table loads.
                    ' It also lets other UI event handlers run in the middle of this loop.
                    Application.DoEvents()
                End While
                ' Closing here frees NpgsqlConn for the next query. If an exception leaves the
                ' loop early, the reader stays open until the next Execute_QueryNpgSQL closes it.
                NpgsqlDataRdr.Close()
            End If
            intRtn = 0
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Add_Ka_Data2CombBox(ByVal objComb As LanmeRen.RalroNor) As Integer
        Dim i As Integer = 0
        Dim intRtn As Integer = 0
        Try
            'オブジェクトクリア
            objComb.Items.Clear()
            For i = 1 To intORCAKaCount
                objComb.Items.Add(strORCAKaCode(i) & "-" & strORCAKaName(i))
            Next i

            intRtn = 0
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function

    '============================================================================================
    Public Function Close_ORCA_DB() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB = True Then
                NpgsqlConn.Close()
                blnOpenORCADB = False
            End If
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Close_ORCA_DB2() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB2 = True Then
                NpgsqlConn2.Close()
                blnOpenORCADB2 = False
            End If
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Close_ORCA_DB3() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB3 = True Then
                NpgsqlConn3.Close()
                blnOpenORCADB3 = False
            End If
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Close_ORCA_DB_Tran() As Integer
        Dim intRtn As Integer = 0
        Try
            ' This pairs with Open_ORCA_DB_Tran: the blnOpenORCADB2 flag guards the close of
            ' NpgsqlConn2.
            If blnOpenORCADB2 = True Then
                NpgsqlConn2.Close()
                blnOpenORCADB2 = False
            End If
        Catch ex As Exception
            intRtn = -1
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Convert_Combi2Number(ByVal strwCombi As String) As Integer
        Dim intRtn As Integer = 0
        Dim i As Integer = 0
        For i = 1 To 5
            If strwCombi = strHokenCombi(i) Then
                intRtn = i
                Exit For
            End If
        Next
        Return intRtn
    End Function
    '============================================================================================
    '============================================================================================
    Public Function Create_Connection_Npgsql() As String
        Dim stDBConnect As String
        strNpgsqlConnection = ""
        stDBConnect = "Server=" & strORCAIPAddress _
                         & ";Port=5432;Database=orca;User Id=orca;Password=YOUR_DB_PASSWORD;"
        Return stDBConnect
    End Function

    ''' <summary>
    ''' Same form as Create_Connection_Npgsql, but the user and password come from strORCA_DBID and
    ''' strORCA_DBPass. Every Open function in this module uses this builder.
    ''' </summary>
    Public Function Create_Connection_Npgsql2() As String
        Dim stDBConnect As String
        strNpgsqlConnection = ""
        stDBConnect = "Server=" & strORCAIPAddress _
                        & ";Port=5432;Database=orca;User Id=" & strORCA_DBID & _
                        ";Password=" & strORCA_DBPass & ";"

        Return stDBConnect
    End Function

    '============================================================================================
    Public Function Execute_QueryNpgSQL(ByVal strwSQL As String,
                                        ByVal intRetFlag As Integer,
                                        ByVal ParamArray objWValues() As Object) As Integer
        ' The result is 0 on success and -1 on failure. With intRetFlag 0 a positive affected-row
        ' count passes through, while the -1 that ExecuteNonQuery gives for statements without a
        ' row count becomes 0. With any other intRetFlag the rows are left open in NpgsqlDataRdr
        ' and 0 is returned. objWValues go into @p0, @p1 ... of strwSQL in order.
        Dim intRet As Integer = -1
        Try
            Cursor.Current = Cursors.WaitCursor

            '当関数内のデータリーダに対してエラーは発生させない
            NpgsqlErrorMsg = ""
            ' NpgsqlConn can serve only one open reader, so the previous one must be closed before
            ' the new command runs. A caller still looping over NpgsqlDataRdr loses its rows here.
            If NpgsqlDataRdr IsNot Nothing AndAlso Not NpgsqlDataRdr.IsClosed Then
                NpgsqlDataRdr.Close()
            End If
            With NpgsqlCmd
                .CommandType = CommandType.Text
                ' The timeout is in seconds, so a statement may run up to ten minutes before
                ' Npgsql cancels it.
                .CommandTimeout = 600
                .CommandText = strwSQL
                ' The connection is set on every call because Open_ORCA_DB creates NpgsqlCmd
                ' without one.
                .Connection = NpgsqlConn
            End With
            ' This runs even when no values are passed, so parameters left from an earlier call
            ' are cleared. For example, Execute_QueryNpgSQL("SELECT * FROM tbl_ptnum WHERE
            ' ptnum=@p0", 1, "00012") sends "00012" as p0.
            Set_NpgsqlParameters(NpgsqlCmd, objWValues)
            If intRetFlag = 0 Then
                intRet = NpgsqlCmd.ExecuteNonQuery()
            Else
                NpgsqlDataRdr = NpgsqlCmd.ExecuteReader()
            End If
            Application.DoEvents()
            If intRet = -1 Then
                intRet = 0
            End If
        Catch ex As Exception
            NpgsqlErrorMsg = ex.Message
            ' Log_Write's return value is discarded, because the next line replaces it with -1.
            intRet = Log_Write("SQL実行", ex.Message)
            intRet = -1
        Finally
        End Try
        ' This sits after the Try block, so the default cursor comes back after both success and
        ' failure.
        Cursor.Current = Cursors.Default
        Return intRet
    End Function

    ''' <summary>
    ''' Works like Execute_QueryNpgSQL on the second set (NpgsqlCmd2, NpgsqlConn2, NpgsqlDataRdr2),
    ''' but without the wait cursor or DoEvents.
    ''' </summary>
    Public Function Execute_QueryNpgSQL2(ByVal strwSQL As String,
                                         ByVal intRetFlag As Integer,
                                         ByVal ParamArray objWValues() As Object) As Integer
        Dim intRet As Integer = -1
        Try
            '当関数内のデータリーダに対してエラーは発生させない
            NpgsqlErrorMsg = ""
            ' Only NpgsqlDataRdr2 is closed here; readers on the other two sets stay open.
            If NpgsqlDataRdr2 IsNot Nothing AndAlso Not NpgsqlDataRdr2.IsClosed Then
                NpgsqlDataRdr2.Close()
            End If
            With NpgsqlCmd2
                .CommandType = CommandType.Text
                .CommandText = strwSQL
                .CommandTimeout = 600
                .Connection = NpgsqlConn2
            End With
            Set_NpgsqlParameters(NpgsqlCmd2, objWValues)
            If intRetFlag = 0 Then
                intRet = NpgsqlCmd2.ExecuteNonQuery()
            Else
                NpgsqlDataRdr2 = NpgsqlCmd2.ExecuteReader()
            End If
            ' Positive affected-row counts, and the -1 of a read or of a statement without a row
            ' count, come back as 0, so unlike Execute_QueryNpgSQL the caller cannot read a row
            ' count here.
            If intRet > 0 OrElse intRet = -1 Then
                intRet = 0

            End If
        Catch ex As Exception
            NpgsqlErrorMsg = ex.Message
            intRet = Log_Write("SQL実行", ex.Message)
            intRet = -1
        Finally
        End Try
        Return intRet
    End Function
    '============================================================================================
    Public Function Execute_QueryNpgSQL3(ByVal strwSQL As String,
                                           ByVal intRetFlag As Integer) As Integer
        ' This is the third-set variant and takes no parameter values, so strwSQL must carry its
        ' values inline. It maps results the same way as Execute_QueryNpgSQL2.
        Dim intRet As Integer = -1
        Try
            '当関数内のデータリーダに対してエラーは発生させない
            NpgsqlErrorMsg = ""
            If NpgsqlDataRdr3 IsNot Nothing AndAlso Not NpgsqlDataRdr3.IsClosed Then
                NpgsqlDataRdr3.Close()
            End If
            With NpgsqlCmd3
                .CommandType = CommandType.Text
                .CommandText = strwSQL
                .CommandTimeout = 600
                .Connection = NpgsqlConn3
            End With
            If intRetFlag = 0 Then
                intRet = NpgsqlCmd3.ExecuteNonQuery()
            Else
                NpgsqlDataRdr3 = NpgsqlCmd3.ExecuteReader()
            End If
            If intRet > 0 OrElse intRet = -1 Then
                intRet = 0

            End If
        Catch ex As Exception
            NpgsqlErrorMsg = ex.Message
            intRet = Log_Write("SQL実行", ex.Message)
            intRet = -1
        Finally
        End Try
        Return intRet
    End Function
    '============================================================================================
    Public Function Execute_QueryNpgSQL_TimeOut(ByVal strwSQL As String, ByVal intRetFlag As Integer) As Integer
        Dim intRet As Integer = -1
        Try
            Cursor.Current = Cursors.WaitCursor

            '当関数内のデータリーダに対してエラーは発生させない
            NpgsqlErrorMsg = ""
            If NpgsqlDataRdr IsNot Nothing AndAlso Not NpgsqlDataRdr.IsClosed Then
                NpgsqlDataRdr.Close()
            End If
            With NpgsqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = intORCA_DBTimeOut
                .CommandText = strwSQL
                .Connection = NpgsqlConn
            End With
            If intRetFlag = 0 Then
                intRet = NpgsqlCmd.ExecuteNonQuery()
            Else
                NpgsqlDataRdr = NpgsqlCmd.ExecuteReader()
            End If
            ' Unlike the second and third variants, this passes a positive affected-row count back
            ' unchanged.
            If intRet = -1 Then
                intRet = 0
            End If
        Catch ex As Exception
            NpgsqlErrorMsg = ex.Message
            intRet = Log_Write("SQL実行", ex.Message)
            intRet = -1
        Finally
        End Try
        Cursor.Current = Cursors.Default
        Return intRet
    End Function
    '============================================================================================
    ' SQLの @p0, @p1 … に値を順に入れる。型は決めずに送るので、'…' と書いた値と同じく列の型で読まれる
    ' （Nothing は文字列をつないだときと同じく ""）
    Private Sub Set_NpgsqlParameters(ByVal objCmd As Npgsql.NpgsqlCommand, ByVal objWValues() As Object)
        ' Names are "p" followed by the position, so the first value binds to @p0, the second to
        ' @p1 and so on. Placeholders in the SQL must follow that numbering.
        objCmd.Parameters.Clear()
        For i As Integer = 0 To objWValues.Length - 1
            ' DBNull.Value is not Nothing, so it passes through the If unchanged and is sent as
            ' SQL NULL.
            objCmd.Parameters.Add(New NpgsqlParameter("p" & i.ToString(), NpgsqlTypes.NpgsqlDbType.Unknown)).Value = If(objWValues(i), "")
        Next
    End Sub
    '============================================================================================
    Public Function Get_UketukeNumberMax() As String
        Dim intRet As Integer
        Dim strWkANO As String = ""
        Dim strWDay As String
        Dim strWkSQL As String
        Try
            strWDay = Date.Today.ToString("yyyyMMdd")
            strWkSQL = "SELECT * FROM tbl_uketuke" _
                       & " Where ukeymd='" & strWDay & "'" _
                       & " AND ukeid<>" & 0 _
                       & " order by ukeid DESC LIMIT 3 OFFSET 0"

            intRet = Execute_QueryNpgSQL(strWkSQL, 1)
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                ' The first non-null ukeid, the highest, is returned. It stays "" when there are no
                ' rows or on any error.
                While NpgsqlDataRdr.Read
                    If IsDBNull(NpgsqlDataRdr.Item("ukeid")) = False Then
                        strWkANO = NpgsqlDataRdr.Item("ukeid").ToString
                        Exit While
                    End If
                End While
                NpgsqlDataRdr.Close()
            End If
        Catch ex As Exception
        End Try
        Return strWkANO
    End Function
    '============================================================================================
    Public Function Get_HKNCombi(ByVal strWCombi As String) As Integer
        Dim intRtn As Integer = 0
        Dim i As Integer = 0
        For i = 1 To 5
            If strHokenCombi(i) <> strWCombi Then
                intRtn = Integer.Parse(strHokenCombi(i))
                Exit For
            End If
        Next
        Return intRtn
    End Function
    '============================================================================================
    Public Function Open_ORCA_DB() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB = False Then
                'DB接続文字列　作成
                strConnectionORCA = Create_Connection_Npgsql2()
                NpgsqlConn = New Npgsql.NpgsqlConnection(strConnectionORCA)
                NpgsqlCmd = New Npgsql.NpgsqlCommand
                NpgsqlConn.Open()
                blnOpenORCADB = True
            End If
        Catch ex As Exception
            ' A failed open returns -1 and leaves the flag False, so the next call tries again.
            ' NpgsqlConn and NpgsqlCmd still point at the objects made in the failed attempt.
            intRtn = -1
            blnOpenORCADB = False
        End Try
        Return intRtn
    End Function

    '============================================================================================
    Public Function Open_ORCA_DB2() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB2 = False Then
                'DB接続文字列　作成
                strConnectionORCA = Create_Connection_Npgsql2()
                NpgsqlConn2 = New Npgsql.NpgsqlConnection(strConnectionORCA)
                NpgsqlCmd2 = New Npgsql.NpgsqlCommand
                NpgsqlConn2.Open()
                blnOpenORCADB2 = True
            End If
        Catch ex As Exception
            intRtn = -1
            blnOpenORCADB2 = False
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Open_ORCA_DB3() As Integer
        Dim intRtn As Integer = 0
        Try
            If blnOpenORCADB3 = False Then
                'DB接続文字列　作成
                strConnectionORCA = Create_Connection_Npgsql2()
                NpgsqlConn3 = New Npgsql.NpgsqlConnection(strConnectionORCA)
                NpgsqlCmd3 = New Npgsql.NpgsqlCommand
                NpgsqlConn3.Open()
                blnOpenORCADB3 = True
            End If
        Catch ex As Exception
            intRtn = -1
            blnOpenORCADB3 = False
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function Open_ORCA_DB_Tran() As Integer
        Dim intRtn As Integer = 0
        Try
            ' This checks and sets blnOpenORCADB2, the flag of NpgsqlConn2 that it opens, as
            ' Open_ORCA_DB2 does. Once either one is open the other does nothing.
            If blnOpenORCADB2 = False Then
                'DB接続文字列　作成
                strConnectionORCA = Create_Connection_Npgsql2()
                NpgsqlConn2 = New Npgsql.NpgsqlConnection(strConnectionORCA)
                NpgsqlCmd2 = New Npgsql.NpgsqlCommand
                NpgsqlConn2.Open()
                ' The transaction begins right after the open, inside the same guard, so it exists
                ' only when this function made the connection. NpgsqlTran is replaced on each such
                ' open.
                NpgsqlTran = NpgsqlConn2.BeginTransaction()
                blnOpenORCADB2 = True
            End If
        Catch ex As Exception
            intRtn = -1
            blnOpenORCADB2 = False
        End Try
        Return intRtn
    End Function
    '============================================================================================
    Public Function ORCA_Check_FukusuPrint(ByVal strwPTCode As String) As Integer
        Dim intRtn As Integer = 0
        Dim strPTID As String
        Dim strWkSQL As String
        Try
            strPTID = Create_OrcaKanjyaCode(strwPTCode)
            strWkSQL = "SELECT tbl_ptinf.*" _
            & " FROM tbl_ptinf" _
            & " INNER JOIN tbl_ptnum ON tbl_ptinf.ptid=tbl_ptnum.ptid" _
            & " where ptnum='" & Replace(strPTID, "'", "''") & "'"
            intRtn = Execute_QueryNpgSQL(strWkSQL, 1)
            ' The reader is not closed in this function. It stays open on NpgsqlConn until the
            ' next Execute_QueryNpgSQL call closes it.
            If NpgsqlDataRdr IsNot Nothing AndAlso NpgsqlDataRdr.HasRows Then
                While NpgsqlDataRdr.Read
                    If IsDBNull(NpgsqlDataRdr.Item("contition_1")) = False Then
                        If NpgsqlDataRdr.Item("contition_1").ToString = "01" _
                        OrElse NpgsqlDataRdr.Item("contition_1").ToString = "04" Then
                            '複数枚印刷指示
                            intRtn = 1
                            ' The first matching row ends the loop, so later rows are not read.
                            Exit While
                        End If
                    End If
                End While
            End If

        Catch ex As Exception
            intRtn = 0
        End Try
        Return intRtn
    End Function
End Module
