''' <summary>
''' Keeps the work data file name and its provider in module-wide fields that Get_Sys_AccessDB fills
''' from the application's ini file and Put_Sys_AccessDB writes back. Both find the ini as startup
''' folder plus the Get_AppExeName2 result plus ".ini", so Get_Sys_AccessDB should run before the
''' fields are read.
''' </summary>
Module basAccessDB

    Public strWorkAccessDBName As String    ' 作業用Accessの名前
    Public strWorkAccessDBProvider As String = "System.Data.OleDb"   ' 作業用データのプロバイダ

    '
    ' 作業用データファイル名をIniから読む（WinApp用）
    '
    Public Function Get_Sys_AccessDB() As Integer

        Dim intPos As Integer
        Dim Read_Buffer As New System.Text.StringBuilder   ' API用
        Dim strAppPath As String
        Dim strIniFileName As String

        ' The capacity is also passed as the buffer size, so a value longer than 255 characters
        ' comes back cut short.
        Read_Buffer.Capacity = 256

        strAppPath = Application.StartupPath
        If Not (strAppPath.EndsWith("\")) Then
            strAppPath = strAppPath & "\"
        End If

        strIniFileName = strAppPath & Get_AppExeName2() & ".ini"    ' WinApp用

        ' 作業用データファイル名をIniから読む
        intPos = GetPrivateProfileString("Option", "WorkDataFile", "", Read_Buffer, _
                    Read_Buffer.Capacity(), strIniFileName)

        strWorkAccessDBName = Read_Buffer.ToString()

        ' 作業用データのプロバイダをIniから読む
        intPos = GetPrivateProfileString("Option", "WorkDataProvider", "System.Data.OleDb", Read_Buffer, _
                    Read_Buffer.Capacity(), strIniFileName)

        ' The same buffer is reused, so this holds the second read; when the WorkDataProvider key
        ' is missing the "System.Data.OleDb" default is kept.
        strWorkAccessDBProvider = Read_Buffer.ToString()

        Return (0)

    End Function

    '
    ' 作業用データファイル名をIniに書き込む（WinApp用）
    '
    Public Function Put_Sys_AccessDB() As Integer

        Dim intPos As Integer
        Dim strAppPath As String
        Dim strIniFileName As String

        strAppPath = Application.StartupPath
        If Not (strAppPath.EndsWith("\")) Then
            strAppPath = strAppPath & "\"
        End If

        strIniFileName = strAppPath & Get_AppExeName2() & ".ini"    ' WinApp用

        ' 作業用データファイル名をIniに書き込む
        intPos = WritePrivateProfileString("Option", "WorkDataFile", _
                                           strWorkAccessDBName, strIniFileName)

        ' Only the file name is written, so the provider in the ini stays as it was; the write
        ' result is not checked and 0 is always returned.
        Return (0)

    End Function
End Module
