' Stand-in for one member of Visual Basic's runtime under Mono: My.Computer.Network.DownloadFile with
' showUI:=True throws NullReferenceException there (its progress dialog). This replaces only that
' member and hands the download on to the runtime's own DownloadFile without the progress dialog,
' with the same credentials, timeout and overwrite rule. Built into the program off Windows only.
Namespace My

    Partial Friend Class MyComputer
        Private m_Network As New MyNetwork

        Public Shadows ReadOnly Property Network() As MyNetwork
            Get
                Return m_Network
            End Get
        End Property
    End Class

    Friend Class MyNetwork
        Inherits Global.Microsoft.VisualBasic.Devices.Network

        Public Overloads Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, _
                                          ByVal userName As String, ByVal password As String, _
                                          ByVal showUI As Boolean, ByVal connectionTimeout As Integer, _
                                          ByVal overwrite As Boolean, ByVal onUserCancel As FileIO.UICancelOption)
            MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite)
        End Sub
    End Class

End Namespace
