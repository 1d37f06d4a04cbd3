Option Explicit On

''' <summary>
''' 作業用データファイル（strWorkAccessDBName）への接続。プロバイダはiniの WorkDataProvider
''' （既定 System.Data.OleDb = Access、AccessのないところではMono.Data.SqliteでSQLiteファイル）。
''' </summary>
Module basOleDB

    ''' <summary>
    ''' Shared by every caller in the program; it is Nothing whenever no file is open, because both
    ''' a failed DB_Open_OLEDB and every DB_Close_OLEDB reset it.
    ''' </summary>
    Public OledbConn As System.Data.Common.DbConnection
    ''' <summary>
    ''' Holds the result of the last search only; each Execute_Query_OleDB call closes it first, so
    ''' a caller must read it fully before running another statement.
    ''' </summary>
    Public OledbDataRdr As System.Data.Common.DbDataReader
    ' 開いている間のトランザクション（Commit しないまま閉じると元に戻る）
    Public OledbTran As System.Data.Common.DbTransaction

    '
    ' 作業用データファイルを開く：0、開けなければ-1
    '
    Public Function DB_Open_OLEDB() As Integer
        Dim intRet As Integer
        Try
            ' Any earlier connection, reader and transaction are released first, so calling this
            ' twice never leaves a connection open.
            intRet = DB_Close_OLEDB()
            ' Accessと同じく、ないファイルは開かない
            If Not System.IO.File.Exists(strWorkAccessDBName) Then Return -1
            ' The factory is looked up by the provider's invariant name; an unregistered name
            ' throws here and ends in the Catch, returning -1.
            OledbConn = System.Data.Common.DbProviderFactories.GetFactory(strWorkAccessDBProvider).CreateConnection()
            OledbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strWorkAccessDBName
            OledbConn.Open()
            Return 0
        Catch ex As Exception
            intRet = Log_Write("DB接続", ex.Message)
            ' Left Nothing so that a later Execute_Query_OleDB fails inside its own Catch and
            ' returns -1 instead of using a half-opened connection.
            OledbConn = Nothing
            Return -1
        End Try
    End Function

    '
    ' SQL実行：intRetFlag 0 は更新、その他は検索（結果はOledbDataRdr）。0、失敗は-1
    ' objWValues は SQL の ? に順に入る値
    '
    Public Function Execute_Query_OleDB(ByVal strwSQL As String, ByVal intRetFlag As Integer, _
                                        ByVal ParamArray objWValues() As Object) As Integer
        Dim intRet As Integer
        Dim objCmd As System.Data.Common.DbCommand
        Dim objPrm As System.Data.Common.DbParameter

        Try
            ' A connection can have only one open reader, so the previous one must be closed
            ' before a new command runs.
            If OledbDataRdr IsNot Nothing AndAlso Not OledbDataRdr.IsClosed Then
                OledbDataRdr.Close()
            End If
            OledbDataRdr = Nothing

            objCmd = OledbConn.CreateCommand()
            objCmd.CommandText = strwSQL
            objCmd.Transaction = OledbTran
            ' The parameters are unnamed and bind by position, so there must be one value per ?,
            ' in order; Set_List passes one value for its one ?.
            For Each objValue As Object In objWValues
                objPrm = objCmd.CreateParameter()
                objPrm.Value = objValue
                objCmd.Parameters.Add(objPrm)
            Next

            If intRetFlag = 0 Then
                ' The affected row count is discarded; success returns 0 however many rows
                ' changed.
                intRet = objCmd.ExecuteNonQuery()
            Else
                OledbDataRdr = objCmd.ExecuteReader()
            End If
            Return 0
        Catch ex As Exception
            ' Callers test OledbDataRdr for Nothing to tell a failed search from an empty one.
            OledbDataRdr = Nothing
            intRet = Log_Write("SQL実行", ex.Message)
            Return -1
        End Try
    End Function

    '
    ' 作業用データファイルを閉じる：0
    '
    Public Function DB_Close_OLEDB() As Integer
        Try
            ' The order is reader, then transaction, then connection; errors are swallowed, and
            ' the fields are cleared after the Try, so this always returns 0 and leaves everything
            ' Nothing.
            If OledbDataRdr IsNot Nothing AndAlso Not OledbDataRdr.IsClosed Then
                OledbDataRdr.Close()
            End If
            If OledbTran IsNot Nothing Then
                OledbTran.Dispose()
            End If
            If OledbConn IsNot Nothing Then
                OledbConn.Close()
            End If
        Catch ex As Exception
        End Try
        OledbTran = Nothing
        OledbDataRdr = Nothing
        OledbConn = Nothing
        Return 0
    End Function

End Module
