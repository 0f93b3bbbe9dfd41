''' <summary>
''' What the database tests share: the workstation SuClient.ini in the startup folder, the rows of
''' cs2002.setup, and the message boxes that the calls show. The user is the one src/cs2002.sql
''' creates.
''' </summary>
Friend Module TestDatabase
    Public Const User As String = "cspsetup"
    Public Const Password As String = "cspsetup2002"

    Public ReadOnly Property LocalSuClient As String
        Get
            Return Path.Combine(Application.StartupPath, "SuClient.ini")
        End Get
    End Property

    ''' <summary>Writes section 0002 with the connection keys and the extra "key=value" lines.</summary>
    Public Sub WriteSuClient(File As String, Pwd As String, ParamArray Extra As String())
        Dim Lines As New List(Of String) From {"[0002]", "01=cs2002", "02=localhost", "04=" & User, "05=" & Pwd, "106=3306"}
        Lines.AddRange(Extra)
        IO.File.WriteAllLines(File, Lines)
    End Sub

    ''' <summary>Replaces every row of cs2002.setup with the given {su_kwamok, su_no, su_value}.</summary>
    Public Sub SetRows(ParamArray Rows As String()())
        Using Con As New MySqlConnection("Server=localhost;Port=3306;User ID=" & User & ";Password=" & Password)
            Con.Open()
            Using Cmd As New MySqlCommand("DELETE FROM cs2002.setup", Con)
                Cmd.ExecuteNonQuery()
            End Using
            For Each Row In Rows
                Using Cmd As New MySqlCommand("INSERT INTO cs2002.setup (su_kwamok, su_no, su_value) VALUES (@kwamok, @no, @value)", Con)
                    Cmd.Parameters.AddWithValue("@kwamok", Row(0))
                    Cmd.Parameters.AddWithValue("@no", Row(1))
                    Cmd.Parameters.AddWithValue("@value", Row(2))
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Runs Action and closes the message box that it shows. Returns the box's text, or Nothing
    ''' when none was shown. The timer ticks inside the box's own message loop.
    ''' </summary>
    Public Function CloseMessageBox(Action As Action) As String
        Dim Text As String = Nothing
        Dim Timer As New Timer With {.Interval = 200}
        AddHandler Timer.Tick, Sub()
                                   For Each Box As Form In Application.OpenForms
                                       Text = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(Box)
                                       Box.Close()
                                       Exit For
                                   Next
                               End Sub
        Timer.Start()
        Try
            Action()
        Finally
            Timer.Dispose()
        End Try
        Return Text
    End Function
End Module
