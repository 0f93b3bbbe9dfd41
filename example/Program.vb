''' <summary>
''' Loads the settings as the clinic program does. The one argument is the master settings folder
''' that holds SuClient.ini; it is copied beside this program when no copy is there yet.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim Setup As Object = CreateObject("clsSetupRead_NET.clsSetupRead")
        Dim Con As MySqlConnection = Nothing
        Dim SetupXml As String = ""
        Dim SaupXml As String = ""

        Setup.SetupRead(True, Con, args(0), False, SetupXml)
        Console.WriteLine("ConnectionOpen: " & Setup.ConnectionOpen(Con))
        Dim Current = Setup.CurrentSetup
        Console.WriteLine("HosName: " & Current.HosName)
        Console.WriteLine("Local: " & Current.Local & ", CityYn: " & Current.CityYn)
        Console.WriteLine("WeekChurbang: " & Current.WeekChurbang & ", Setup103: " & Current.Setup103 & ", Setup53: " & Current.Setup53)
        Console.WriteLine(SetupXml)

        Dim Units = Setup.SaupSetupRead(Con, args(0), False, SaupXml)
        For Unit = 1 To UBound(Units)
            Console.WriteLine("Unit " & Unit & ": " & Units(Unit).SangHo & ", " & Units(Unit).Yoyangno)
        Next
        Console.WriteLine(SaupXml)
        Con.Close()
    End Sub
End Module
