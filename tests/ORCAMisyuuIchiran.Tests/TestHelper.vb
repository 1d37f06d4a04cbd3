''' <summary>
''' テスト用：作業用データ（SQLite）、ORCAのテスト行（PostgreSQL）、メッセージボックスの応答、iniファイル
''' </summary>
Module TestHelper

    ''' <summary>
    ''' Tests write settings here and read them back through the program's Get_Sys functions.
    ''' </summary>
    Public ReadOnly strIniFile As String = Get_AppPath2() & "\" & Get_AppExeName2() & ".ini"

    ' 作業用データファイルをプロジェクトのスキーマで作り、プログラムとiniをそこへ向ける
    Public Function New_WorkFile() As String
        ' The GUID gives every call its own file, so no two tests share work data.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "orca_misyuu_test_" & Guid.NewGuid().ToString("N") & ".db")
        ' An empty file is created first, and the schema script is then run on it through the
        ' program's own connection.
        IO.File.WriteAllBytes(strFile, New Byte() {})
        strWorkAccessDBName = strFile
        strWorkAccessDBProvider = "Mono.Data.Sqlite"
        ' The path and provider go into both the globals and the ini, so code that rereads
        ' settings, such as Get_Sys_AccessDB, opens the same file.
        WritePrivateProfileString("Option", "WorkDataFile", strFile, strIniFile)
        WritePrivateProfileString("Option", "WorkDataProvider", strWorkAccessDBProvider, strIniFile)
        DB_Open_OLEDB()
        ' The whole schema script runs in one call; in this module mode 0 is used for statements
        ' without results and mode 1 for a reader.
        Execute_Query_OleDB(IO.File.ReadAllText(Get_AppPath2() & "\orca_misyuu.sql"), 0)
        DB_Close_OLEDB()
        Return strFile
    End Function

    ' 作業用データへSQLを実行し、結果を行ごとの "値|値|…" で返す
    Public Function Work_Rows(ByVal strSql As String, ByVal ParamArray objValues() As Object) As List(Of String)
        Dim lstRows As New List(Of String)
        DB_Open_OLEDB()
        Execute_Query_OleDB(strSql, 1, objValues)
        ' Rows come from the shared OledbDataRdr that Execute_Query_OleDB leaves open, and they
        ' are read to the end before DB_Close_OLEDB.
        Do While OledbDataRdr.Read
            Dim strCells(OledbDataRdr.FieldCount - 1) As String
            For i As Integer = 0 To OledbDataRdr.FieldCount - 1
                ' NULL becomes the text "NULL", so it can be told apart from an empty string in
                ' the expected arrays.
                strCells(i) = If(OledbDataRdr.IsDBNull(i), "NULL", OledbDataRdr(i).ToString())
            Next
            lstRows.Add(String.Join("|", strCells))
        Loop
        DB_Close_OLEDB()
        Return lstRows
    End Function

    ' ORCAのデータベース（stubs/setup が作る）へ向ける
    Public Sub Use_ORCA()
        ' The globals and the ini keys are set together, so direct calls and code that reloads
        ' settings both reach the stub database.
        strORCAIPAddress = "127.0.0.1"
        strORCA_DBID = "orca"
        strORCA_DBPass = "orca_stub"
        WritePrivateProfileString("ORCA", "IPAdd", strORCAIPAddress, strIniFile)
        WritePrivateProfileString("ORCA", "DBID", strORCA_DBID, strIniFile)
        WritePrivateProfileString("ORCA", "DBPass", strORCA_DBPass, strIniFile)
    End Sub

    ' ORCAへSQLを実行（値は @p0, @p1 …）
    Public Sub ORCA_Execute(ByVal strSql As String, ByVal ParamArray objValues() As Object)
        ' Every call opens its own Npgsql connection, so test setup does not depend on whether the
        ' program's connections are open.
        Using objConn As New Npgsql.NpgsqlConnection("Server=127.0.0.1;Port=5432;Database=orca;User Id=orca;Password=orca_stub;")
            objConn.Open()
            Using objCmd As New Npgsql.NpgsqlCommand(strSql, objConn)
                For i As Integer = 0 To objValues.Length - 1
                    ' Parameters are named p0, p1 … by position, matching @p0, @p1 … in the SQL.
                    objCmd.Parameters.AddWithValue("p" & i.ToString(), objValues(i))
                Next
                objCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' テスト用の患者（ptid 9000番台）をすべて消す
    Public Sub ORCA_Clear()
        ' Only rows with ptid 9000 and above are removed; the list covers every table these
        ' helpers insert into.
        For Each strTable As String In {"tbl_ptinf", "tbl_ptnum", "tbl_hkncombi", "tbl_syunou_main", "tbl_syumei"}
            ORCA_Execute("DELETE FROM " & strTable & " WHERE ptid >= 9000")
        Next
    End Sub

    Public Sub ORCA_Patient(ByVal intPtid As Integer, ByVal strName As String, ByVal strKana As String, ByVal strHknnum As String, ByVal strKoh1hknnum As String, ByVal strSeido As String)
        ORCA_Execute("INSERT INTO tbl_ptinf (ptid, kananame, name, sex, birthday, home_post, home_adrs, home_banti, home_tel1, home_tel2, email) VALUES (@p0, @p1, @p2, '1', '19700101', '', '', '', '', '', '')", intPtid, strKana, strName)
        ' The stored patient number is the ptid padded to five digits, which is why the tests
        ' expect 09001.
        ORCA_Execute("INSERT INTO tbl_ptnum VALUES (@p0, @p1)", intPtid, intPtid.ToString("00000"))
        ' With no public-expense number the first flag is 1 and the second 0, and the reverse when
        ' one is given; the main number @p3 is written twice.
        ORCA_Execute("INSERT INTO tbl_hkncombi VALUES (@p0, 1, @p1, @p2, @p3, @p4, @p5, @p3)", intPtid, If(strKoh1hknnum = "", 1, 0), strHknnum, strSeido, If(strKoh1hknnum = "", 0, 1), strKoh1hknnum)
    End Sub

    ' 請求1件（skymoney = 保険負担金 + 適用外税込 + 自費）と入金（日付, 区分, 金額 の順に並べる）
    Public Sub ORCA_Bill(ByVal intPtid As Integer, ByVal strNyugai As String, ByVal intDenp As Integer, ByVal strDay As String, _
                         ByVal intHoken As Integer, ByVal intTekigai As Integer, ByVal intJihi As Integer, ByVal ParamArray objPays() As Object)
        ' skymoney is the sum of the three parts, and nyukin_total starts at 0 for the payment
        ' loop below to build up.
        ORCA_Execute("INSERT INTO tbl_syunou_main (ptid, nyugaikbn, denpnum, denpjtikbn, createkbn, skystymd, skyedymd, hkncombinum, hkntekmoney, total_tgmoney_tax, jihi_total, skymoney, nyukin_total)" & _
                     " VALUES (@p0, @p1, @p2, '1', @p3, @p4, @p4, '0001', @p5, @p6, @p7, @p8, 0)", _
                     intPtid, strNyugai, intDenp, If(strNyugai = "2", " ", "1"), strDay, intHoken, intTekigai, intJihi, intHoken + intTekigai + intJihi)
        ' objPays is read in triples of date, kind and amount; the loop index i, which goes 0, 3,
        ' 6 …, is stored as the payment row's sequence value.
        For i As Integer = 0 To objPays.Length - 1 Step 3
            ORCA_Execute("INSERT INTO tbl_syumei VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", intPtid, strNyugai, intDenp, i, objPays(i), objPays(i + 1), objPays(i + 2))
            ' Kind "2" counts negative: a 3000 payment of kind 1 and then 1000 of kind 2 leave
            ' nyukin_total at 2000.
            ORCA_Execute("UPDATE tbl_syunou_main SET nyukin_total = nyukin_total + @p3 WHERE ptid=@p0 AND nyugaikbn=@p1 AND denpnum=@p2", _
                         intPtid, strNyugai, intDenp, If(objPays(i + 1) = "2", -1, 1) * objPays(i + 2))
        Next
    End Sub

    ' action の間に出たメッセージボックスを result で閉じ、その見出しを返す
    Public Function Answer_MessageBox(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.OK) As List(Of String)
        Dim lstCaptions As New List(Of String)
        Using tmrClose As New Timer
            tmrClose.Interval = 200
            AddHandler tmrClose.Tick, Sub()
                                          ' Each tick answers every message box open at that
                                          ' moment, so a chain of boxes raised by one action is
                                          ' closed one after another.
                                          For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
                                              ' Message boxes are recognised by the form's type
                                              ' name rather than by a specific type.
                                              If frmOpen.GetType().Name.Contains("MessageBox") Then
                                                  lstCaptions.Add(frmOpen.Text)
                                                  frmOpen.DialogResult = result
                                              End If
                                          Next
                                      End Sub
            tmrClose.Start()
            ' While a box is shown the action blocks on the UI thread, but the timer still ticks
            ' through the box's message loop.
            action()
            tmrClose.Stop()
        End Using
        Return lstCaptions
    End Function

End Module
