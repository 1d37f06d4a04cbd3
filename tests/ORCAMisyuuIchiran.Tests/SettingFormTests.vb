''' <summary>
''' オプション、ORCA接続設定、作業用データ設定、保険区分マスタ：保存した値がiniと作業用データに残り、次に開くと出る
''' </summary>
<Collection("ORCA")>
Public Class SettingFormTests

    <Fact>
    Public Sub Option_saves_printer_and_sort_and_refuses_empty_printer()
        Using frm As New frmOption
            frm.Show()
            frm.cmbPrinter.Text = "テスト プリンタ"
            frm.optSort3.Checked = True
            frm.cmdSave.PerformClick()
        End Using
        ' The globals are blanked before Get_Sys, so the asserts can pass only if the values are
        ' read back from the ini file.
        strPrinterName = "" : intIchiranSort = 1
        Get_Sys()
        Assert.Equal("テスト プリンタ", strPrinterName)
        Assert.Equal(3, intIchiranSort)

        Using frm As New frmOption
            frm.Show()
            ' Reopening checks that the form loads the saved printer and sort choice back into its
            ' controls.
            Assert.Equal("テスト プリンタ", frm.cmbPrinter.Text)
            Assert.True(frm.optSort3.Checked)
            frm.cmbPrinter.Text = ""
            ' An empty printer name is refused and nothing is written, as the Get_Sys check after
            ' the form closes shows.
            Assert.Equal({"入力チェック"}, Answer_MessageBox(Sub() frm.cmdSave.PerformClick()))
        End Using
        Get_Sys()
        Assert.Equal("テスト プリンタ", strPrinterName)
    End Sub

    <Fact>
    Public Sub ORCASetting_saves_keta_and_addresses_and_refuses_empty_keta()
        Using frm As New frmORCASetting2_2
            frm.Show()
            frm.txtKeta.Text = "7"
            frm.txtIPAdd.Text = "localhost"
            frm.txtIPAdd2.Text = "127.0.0.1"
            frm.cmdSave.PerformClick()
        End Using
        ' The globals are blanked so Get_Sys_ORCA2 must supply all three values from the ini.
        intORCAKanjyaKeta = 0 : strORCAIPAddress = "" : strORCAIPAddress2 = ""
        Get_Sys_ORCA2()
        Assert.Equal({"7", "localhost", "127.0.0.1"}, {intORCAKanjyaKeta.ToString(), strORCAIPAddress, strORCAIPAddress2})

        Using frm As New frmORCASetting2_2
            frm.Show()
            ' The second form must show the saved width and both addresses when it opens.
            Assert.Equal({"7", "localhost", "127.0.0.1"}, {frm.txtKeta.Text, frm.txtIPAdd.Text, frm.txtIPAdd2.Text})
            frm.txtKeta.Text = ""
            Assert.Equal({"指定エラー"}, Answer_MessageBox(Sub() frm.cmdSave.PerformClick()))
            frm.txtKeta.Text = "五"
            ' Both an empty width and a kanji numeral are refused, and the width read back stays
            ' 7.
            Assert.Equal({"指定エラー"}, Answer_MessageBox(Sub() frm.cmdSave.PerformClick()))
        End Using
        Get_Sys_ORCA2()
        Assert.Equal(7, intORCAKanjyaKeta)
        ' The connection settings are set back to the test server so later tests in the collection
        ' connect as before.
        Use_ORCA()
        Put_Sys_ORCA2()
    End Sub

    <Fact>
    Public Sub AccessDB_saves_work_file_and_refuses_empty_path()
        ' New_WorkFile writes its path to the ini, so the form must open showing that same path.
        Dim strFile As String = New_WorkFile()
        Using frm As New frmAccessDB
            frm.Show()
            Assert.Equal(strFile, frm.txtFileName.Text)
            frm.txtFileName.Text = strFile & ".new"
            frm.cmdSave.PerformClick()
        End Using
        ' Get_Sys_AccessDB rereads the ini, so this checks that the new path was written to the
        ' file and not only kept in the global.
        Get_Sys_AccessDB()
        Assert.Equal(strFile & ".new", strWorkAccessDBName)

        Using frm As New frmAccessDB
            frm.Show()
            frm.txtFileName.Text = ""
            ' An empty path is refused, and the previously saved path stays in the ini.
            Assert.Equal({"設定保存エラー"}, Answer_MessageBox(Sub() frm.cmdSave.PerformClick()))
        End Using
        Get_Sys_AccessDB()
        Assert.Equal(strFile & ".new", strWorkAccessDBName)
    End Sub

    <Fact>
    Public Sub HokenKubun_loads_the_table_and_saves_exactly_the_grid()
        ' A new work file makes the three rows inserted next the whole table.
        New_WorkFile()
        DB_Open_OLEDB()
        Execute_Query_OleDB("INSERT INTO 集計区分 VALUES ('00', '国保', '1'), ('39', '後期', '2'), ('R1', '労災', '3')", 0)
        DB_Close_OLEDB()

        Using frm As New frmHokenKubun
            frm.Show()
            ' The grid's empty new row is skipped, so exactly the stored rows are compared.
            Assert.Equal({"00|国保|1", "39|後期|2", "R1|労災|3"},
                         frm.dgvData.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", r.Cells(0).Value, r.Cells(1).Value, r.Cells(2).Value)))
            ' Delete R1, blank one name, put a non-numeric kubun and add a row: the save must
            ' write the grid as it now stands and nothing else.
            frm.dgvData.Rows.RemoveAt(2)
            frm.dgvData.Rows(0).Cells(1).Value = Nothing
            frm.dgvData.Rows(1).Cells(2).Value = "A"
            frm.dgvData.Rows.Add("XX", "公費", "5")
            frm.cmdSave.PerformClick()
        End Using

        ' 空の名称は NULL、数字でない集計区分は文字列
        Assert.Equal({"00|NULL|1", "39|後期|A", "XX|公費|5"},
                     Work_Rows("SELECT 保険区分, 名称, 集計区分 FROM 集計区分 ORDER BY 保険区分"))

        ' 登録できない行（"1,0" は数値として値2つになる）があれば表は元のまま、画面も閉じない
        Using frm As New frmHokenKubun
            frm.Show()
            frm.dgvData.Rows(0).Cells(2).Value = "1,0"
            Assert.Equal({"エラー発生"}, Answer_MessageBox(Sub() frm.cmdSave.PerformClick()))
            Assert.True(frm.Visible)
        End Using
        Assert.Equal({"00|NULL|1", "39|後期|A", "XX|公費|5"},
                     Work_Rows("SELECT 保険区分, 名称, 集計区分 FROM 集計区分 ORDER BY 保険区分"))
    End Sub

    <Fact>
    Public Sub HokenKubun_menu_opens_only_the_stored_rows_after_a_cancel()
        New_WorkFile()
        DB_Open_OLEDB()
        Execute_Query_OleDB("INSERT INTO 集計区分 VALUES ('00', '国保', '1'), ('39', '後期', '2')", 0)
        DB_Close_OLEDB()

        Dim lstShown As New List(Of String)
        Using frm As New frmMain
            frm.Show()
            ' 1回目は行を足してキャンセル、2回目は表示された行を控えて閉じる
            Cancel_HokenKubun(frm, Sub(frmKubun) frmKubun.dgvData.Rows.Add("03", Nothing, "9"))
            Cancel_HokenKubun(frm, Sub(frmKubun) lstShown.AddRange(frmKubun.dgvData.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells(0).Value, r.Cells(1).Value, r.Cells(2).Value))))
            frm.Close()
        End Using
        ' The trailing "||" is the grid's empty new row; only the two stored rows come before it.
        Assert.Equal({"00|国保|1", "39|後期|2", "||"}, lstShown)
    End Sub

    ' メニューから保険区分マスタを開き、開いた画面に action を行ってからキャンセルで閉じる
    Private Sub Cancel_HokenKubun(ByVal frm As frmMain, ByVal action As Action(Of frmHokenKubun))
        ' The menu click does not return until the form closes, so the action and the cancel have
        ' to run from a timer tick.
        Using tmrClose As New Timer
            tmrClose.Interval = 200
            AddHandler tmrClose.Tick, Sub()
                                          ' Only a visible instance is used; if none is showing
                                          ' yet, the tick waits for the next one.
                                          Dim frmKubun As frmHokenKubun = Application.OpenForms.OfType(Of frmHokenKubun).FirstOrDefault(Function(f) f.Visible)
                                          If frmKubun Is Nothing Then Exit Sub
                                          ' The timer stops before the action, so a slow action is
                                          ' not entered a second time by the next tick.
                                          tmrClose.Stop()
                                          Try
                                              action(frmKubun)
                                          Finally
                                              ' Cancel is clicked in Finally, so the form closes
                                              ' and the menu click returns even when the action
                                              ' throws.
                                              frmKubun.cmdCancel.PerformClick()
                                          End Try
                                      End Sub
            tmrClose.Start()
            frm.mnuHokenKubun.PerformClick()
        End Using
    End Sub

End Class
