' Lets the user view and edit the 集計区分 table in a grid and write it back. On load, Set_Data reads
' every row of the table through the shared OLEDB reader into the grid's three columns as trimmed
' text. Saving calls Put_Data, which deletes all rows and then inserts one row per grid row inside
' the shared transaction, building each INSERT as literal SQL text. The form closes only when that
' call returns 0. Each function opens and closes the shared connection itself, so neither depends
' on one already being open.
Option Explicit On
Public Class frmHokenKubun

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form stays open when saving fails, with the stored table as it was. Saving needs more
    ''' than one grid row, so this screen never leaves the stored table empty.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        '保存
        Dim rtn As Integer

        '画面の内容を保存
        If dgvData.Rows.Count > 1 Then
            'データを保存
            rtn = Put_Data()
        End If
        ' rtn starts at 0, so with one row or fewer nothing is saved and the form still closes.
        If rtn <> 0 Then Exit Sub

        '終了
        Me.Close()


    End Sub

    Private Sub frmHokenKubun_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rtn As Integer
        Me.Icon = frmMain.Icon
        'データを抽出
        rtn = Set_Data()
    End Sub

    'データを保存
    Private Function Put_Data() As Integer

        Dim rtn, j, NumData As Integer
        Dim pHokenKbn, pMeiSyou, pSyukeiKbn As String
        Dim Syoki As String = ""
        Dim Syoki2 As String = ""

        j = 0 : NumData = 0
        pHokenKbn = "" : pMeiSyou = "" : pSyukeiKbn = ""
        Put_Data = 0
        '画面の内容を保存
        If dgvData.Rows.Count > 1 Then
            'データを保存
            Try
                rtn = DB_Open_OLEDB()
                ' The whole table is cleared first, so the grid's rows become the complete new
                ' contents. Both are one transaction: a failure leaves the table as it was.
                OledbTran = OledbConn.BeginTransaction()
                Syoki = "DELETE FROM 集計区分"
                rtn = Execute_Query_OleDB(Syoki, 0)
                If rtn = 0 Then
                    With dgvData
                        ' NumData is the last row index, so the loop visits every grid row,
                        ' including an empty new-entry row; rows whose first cell is Nothing are
                        ' skipped and produce no INSERT.
                        NumData = .Rows.Count - 1
                        Syoki = "INSERT INTO 集計区分(保険区分,名称,集計区分)"
                        For j = 0 To NumData
                            '項目１　コード(数値)
                            If .Rows(j).Cells(0).Value Is Nothing Then
                            Else
                                pHokenKbn = .Rows(j).Cells(0).Value.ToString
                                ' Quotes are doubled before wrapping, so a code typed as A'1
                                ' becomes the literal 'A''1'.
                                pHokenKbn = "'" & pHokenKbn.Replace("'", "''") & "'"

                                '項目２　名称
                                If .Rows(j).Cells(1).Value Is Nothing Then
                                    ' A missing name is stored as SQL NULL rather than as empty
                                    ' text.
                                    pMeiSyou = "NULL"
                                Else
                                    pMeiSyou = .Rows(j).Cells(1).Value.ToString
                                    pMeiSyou = "'" & pMeiSyou.Replace("'", "''") & "'"
                                End If
                                '項目３　集計区分
                                If .Rows(j).Cells(2).Value Is Nothing Then
                                    ' A missing value is written as 0; a numeric value such as "3"
                                    ' stays unquoted, and anything else, such as "x", becomes the
                                    ' quoted text 'x'.
                                    pSyukeiKbn = "0"
                                Else
                                    pSyukeiKbn = .Rows(j).Cells(2).Value.ToString
                                    If Not IsNumeric(pSyukeiKbn) Then
                                        pSyukeiKbn = "'" & pSyukeiKbn.Replace("'", "''") & "'"
                                    End If
                                End If

                                'データを保存
                                Syoki2 = " Values " & "(" & pHokenKbn & "," & pMeiSyou & "," & pSyukeiKbn & ")"
                                rtn = Execute_Query_OleDB(Syoki & Syoki2, 0)
                                ' Only -1 counts as failure here; the loop stops before
                                ' committing, and the Finally block still closes the connection.
                                If rtn = -1 Then
                                    MessageBox.Show("データが保存できません。", "エラー発生", _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Put_Data = -1
                                    Exit Function
                                End If
                            End If
                        Next j
                    End With
                Else
                    MessageBox.Show("現在の集計区分マスタが削除できません。", "エラー発生", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Put_Data = -1
                    Exit Function
                End If
                ' Commit is reached only when the delete and every insert have succeeded.
                OledbTran.Commit()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "エラー発生", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Exceptions, including ones raised while opening the connection, also return -1,
                ' so the form stays open.
                Put_Data = -1
                Exit Function
            Finally
                ' Closing also rolls back what was not committed.
                rtn = DB_Close_OLEDB()
            End Try
        End If

    End Function

    'データを表示
    Private Function Set_Data() As Integer

        Dim rtn As Integer = -1
        Dim i As Integer = -1
        ' Set_Data always returns 0; errors are shown to the user but not reported to the caller.
        Set_Data = 0

        Try
            rtn = DB_Open_OLEDB()

            Dim SqlText As String
            SqlText = "SELECT * FROM 集計区分"

            ' Mode 1 is the call after which results are read from OledbDataRdr; when the table
            ' has no rows, the grid is left unchanged.
            rtn = Execute_Query_OleDB(SqlText, 1)

            If Not OledbDataRdr Is Nothing AndAlso OledbDataRdr.HasRows = True Then
                'データ初期化
                i = -1
                With dgvData
                    ' The grid is hidden while rows are added, and DoEvents lets the window keep
                    ' handling messages after each row.
                    .Visible = False
                    Do While OledbDataRdr.Read
                        i = i + 1
                        .Rows.Add()
                        ' ToString turns database nulls into empty text, so every cell holds a
                        ' string.
                        .Rows(i).Cells(0).Value = OledbDataRdr("保険区分").ToString.Trim
                        .Rows(i).Cells(1).Value = OledbDataRdr("名称").ToString.Trim
                        .Rows(i).Cells(2).Value = OledbDataRdr("集計区分").ToString.Trim
                        Application.DoEvents()
                    Loop
                    'データグリッドビュー１を表示する
                    .Visible = True
                End With
            End If
            rtn = DB_Close_OLEDB()
        Catch ex As Exception
            rtn = DB_Close_OLEDB()
            ' The grid is made visible here as well, because an exception inside the loop would
            ' otherwise leave it hidden.
            dgvData.Visible = True
            MessageBox.Show(ex.Message, "エラー発生", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
