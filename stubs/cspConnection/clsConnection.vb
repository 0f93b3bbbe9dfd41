''' <summary>
''' Stand-in for the clinic's connection component cspConnection.dll, written from its one caller,
''' clsSetupRead.dbLoad, which loads it by reflection. It opens a MySQL/MariaDB connection with
''' MySql.Data. The arguments that dbLoad passes blank are not used.
''' </summary>
Public Class clsConnection
    Public Con As MySqlConnection

    ''' <summary>
    ''' Opens Con to host ip on Port as user ID with password PWD. A blank port leaves the default.
    ''' A failed open leaves Con Nothing instead of throwing.
    ''' </summary>
    Public Sub Connection(PWD As String, ip As String, ID As String, Unused1 As String, Unused2 As String,
                          Unused3 As Integer, Port As String, Unused4 As String, Unused5 As String, AppPath As String)
        Dim Builder As New MySqlConnectionStringBuilder()
        Builder.Server = ip
        If Trim(Port) <> "" Then Builder.Port = CUInt(Port)
        Builder.UserID = ID
        Builder.Password = PWD
        Try
            Con = New MySqlConnection(Builder.ConnectionString)
            Con.Open()
        Catch ex As Exception
            If Con IsNot Nothing Then Con.Dispose()
            Con = Nothing
        End Try
    End Sub
End Class
