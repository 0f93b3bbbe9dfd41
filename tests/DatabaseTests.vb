''' <summary>
''' Exercises clsSetupRead against the cs2002.setup table through the TestDatabase helpers. Each
''' test rewrites the workstation SuClient.ini or the setup rows, then calls SetupRead or
''' SaupSetupRead and checks the returned record, the XML string and the connection. xUnit builds a
''' new instance per test, so the constructor's valid SuClient.ini is in place at the start of every
''' test. ReadSetup and ReadUnits replace the rows before each call, and Dispose closes whatever
''' connection the calls left behind.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    Private ReadOnly Setup As New clsSetupRead()
    ''' <summary>
    ''' Master folder holding the master SuClient.ini, which SetupRead copies beside the program
    ''' when no local copy exists.
    ''' </summary>
    Private ReadOnly Master As String = Path.Combine(Path.GetTempPath(), "cspSetupRead.Tests")
    ''' <summary>
    ''' Starts as Nothing and is filled by the calls under test; after a failed open they leave it
    ''' Nothing, as the failure tests assert.
    ''' </summary>
    Private Con As MySqlConnection

    Public Sub New()
        Directory.CreateDirectory(Master)
        WriteSuClient(LocalSuClient, Password)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The null check matters because failing tests leave Con Nothing.
        Con?.Close()
    End Sub

    Private Function ReadSetup(ParamArray Rows As String()()) As SuRec
        SetRows(Rows)
        Return Setup.SetupRead(True, Con, Master)
    End Function

    Private Function ReadUnits(ByRef Xml As String, ParamArray Rows As String()()) As KwaSuRec()
        SetRows(Rows)
        ' Con is opened here first, and SaupSetupRead then runs on that open connection.
        Setup.ConnectionOpen(Con)
        Return Setup.SaupSetupRead(Con, Master, False, Xml)
    End Function

    <Fact>
    Public Sub ConnectionOpenOpensTheDatabaseOfSuClientIni()
        Assert.True(Setup.ConnectionOpen(Con))
        Assert.Equal(ConnectionState.Open, Con.State)
    End Sub

    <Fact>
    Public Sub ConnectionOpenWithoutPasswordShowsItsMessageAndGivesFalse()
        WriteSuClient(LocalSuClient, "")
        Dim Opened As Boolean = True
        ' The lambda captures Opened, so the result survives while CloseMessageBox dismisses the
        ' box.
        Assert.Equal("환경설정을 확인하세요.", CloseMessageBox(Sub() Opened = Setup.ConnectionOpen(Con)))
        Assert.False(Opened)
        Assert.Null(Con)
    End Sub

    <Fact>
    Public Sub SetupReadCopiesTheMasterIniAndMergesItWithTheClinicRows()
        ' Deleting the local copy forces the copy from Master; its extra 14=Y line yielding
        ' PhotoYn True shows that the copied file was the one read.
        File.Delete(LocalSuClient)
        WriteSuClient(Path.Combine(Master, "SuClient.ini"), Password, "14=Y")
        Dim Xml As String = ""
        SetRows({"00", "1", "예시의원"}, {"01", "1", "12345678"})
        Dim Record = Setup.SetupRead(True, Con, Master, False, Xml)
        Assert.True(File.Exists(LocalSuClient))
        Assert.True(Record.PhotoYn)
        Assert.Equal("예시의원", Record.HosName)
        Assert.Contains("<HosName Name=""HosName"" Value=""예시의원"" />", Xml)
    End Sub

    <Fact>
    Public Sub SetupReadWithoutConnectionOrClinicRowsShowsItsMessageAndGivesNothing()
        Dim Xml As String = "before"
        Dim Record As New SuRec With {.ServerPath = "before"}
        ' A wrong password makes the connection fail, so the returned record is blank (ServerPath
        ' Nothing) and Con stays Nothing.
        WriteSuClient(LocalSuClient, "wrong")
        Assert.Equal("Database연결에 실패하였습니다.", CloseMessageBox(Sub() Record = Setup.SetupRead(True, Con, Master, False, Xml)))
        Assert.Null(Record.ServerPath)
        Assert.Null(Con)

        WriteSuClient(LocalSuClient, Password)
        Record.ServerPath = "before"
        ' With only kwamok 01 rows there are no clinic rows. CurrentSetup still keeps ServerPath
        ' cs2002 from the ini's 01 key, and Xml is left untouched.
        SetRows({"01", "1", "12345678"})
        Assert.Equal("환경설정(서버)을 확인하세요.", CloseMessageBox(Sub() Record = Setup.SetupRead(True, Con, Master, False, Xml)))
        Assert.Null(Record.ServerPath)
        Assert.Equal("cs2002", Setup.CurrentSetup.ServerPath)
        Assert.Equal("before", Xml)
    End Sub

    <Fact>
    Public Sub SaupSetupReadFillsTheUnitRecords()
        Dim Xml As String = ""
        ' Kwamok 02 rows make unit 2 the highest, so UBound is 2. The address's slash becomes a
        ' backslash and its trailing space is trimmed.
        Dim Units = ReadUnits(Xml, {"00", "1", "예시의원"}, {"02", "1", "12345678"}, {"02", "12", "Seoul/Jongno "})
        Assert.Equal(2, UBound(Units))
        Assert.Equal("12345678", Units(2).Yoyangno)
        Assert.Equal("Seoul\Jongno", Units(2).Address)
    End Sub

    <Fact>
    Public Sub SaupSetupReadWithoutUnitRowsShowsItsMessageAndGivesNothing()
        Dim Xml As String = "before"
        Dim Units As KwaSuRec() = {}
        Assert.Equal("환경설정(서버)을 확인하세요.", CloseMessageBox(Sub() Units = ReadUnits(Xml, {"00", "1", "예시의원"})))
        Assert.Null(Units)
        Assert.Equal("before", Xml)
    End Sub

    ' The rules that the record rests on.

    <Fact>
    Public Sub Key22FlagSwitchesTheRollPrinterOffOnlyForN()
        ' Key 22's first field turns the roll printer off even in lowercase n. The text after the
        ' first comma becomes RollprtSet, and the final Y there sets RollOnlyHCodeExists.
        WriteSuClient(LocalSuClient, Password, "22=n,EPSON,,,,,,,,,,,Y")
        Dim Record = ReadSetup({"00", "1", "예시의원"})
        Assert.False(Record.RollprtYn)
        Assert.Equal("EPSON,,,,,,,,,,,Y", Record.RollprtSet)
        Assert.True(Record.RollOnlyHCodeExists)

        WriteSuClient(LocalSuClient, Password)
        Record = ReadSetup({"00", "1", "예시의원"})
        Assert.True(Record.RollprtYn)
        Assert.False(Record.RollOnlyHCodeExists)
    End Sub

    <Fact>
    Public Sub Row4FlagsAreReadByPositionAndGatedBySetup136()
        ' Fields are read by position: the sixth field 1 passes through to Setup136, and the text
        ' from the eighth field onward becomes Setup246 as "X,Y".
        Dim Record = ReadSetup({"00", "4", "Y,N,N,N,Y,1,Y,X,Y"})
        Assert.True(Record.NonYn)
        Assert.Equal("Y", Record.Setup240)
        Assert.Equal("1", Record.Setup136)
        Assert.Equal("Y", Record.Setup218)
        Assert.Equal("X,Y", Record.Setup246)
        Assert.True(Record.LtcEMRLoginSign)
        Assert.True(Record.PassYn)

        ' Lowercase y still gives Setup94 "Y". A sixth field of 2 turns Setup136 into "0", which
        ' in turn clears Setup218 to "N" and LtcEMRLoginSign to False.
        Record = ReadSetup({"00", "4", "n,y,N,N,Y,2,Y,X,Y"})
        Assert.False(Record.NonYn)
        Assert.Equal("Y", Record.Setup94)
        Assert.Equal("0", Record.Setup136)
        Assert.Equal("N", Record.Setup218)
        Assert.False(Record.LtcEMRLoginSign)
    End Sub

    <Fact>
    Public Sub Row57FallsBackToItsDefaults()
        ' With only one field, Setup103 and Setup53 take their defaults 08 and 19950101.
        Dim Record = ReadSetup({"00", "57", "1"})
        Assert.Equal("1", Record.WeekChurbang)
        Assert.Equal("08", Record.Setup103)
        Assert.Equal("19950101", Record.Setup53)

        ' A 6 is zero-padded to 06, while 20240230 is no real date, so Setup53 keeps its default.
        Record = ReadSetup({"00", "57", "2,6,20240230,Y"})
        Assert.Equal("06", Record.Setup103)
        Assert.Equal("19950101", Record.Setup53)
        Assert.True(Record.GonghyuRepeat)

        ' A non-numeric x falls back to 08, and a valid date is kept.
        Record = ReadSetup({"00", "57", "2,x,20240301"})
        Assert.Equal("08", Record.Setup103)
        Assert.Equal("20240301", Record.Setup53)
    End Sub

    <Fact>
    Public Sub Row151GatesClearTheDependentFields()
        ' A first field of N blanks Setup207 even though the second field is A.
        Dim Record = ReadSetup({"00", "151", "N,A,Y,3,Y,Y"})
        Assert.Equal("", Record.Setup207)
        Assert.Equal("N", Record.Setup58)
        Assert.Equal("", Record.Setup128)
        Assert.Equal("N", Record.Setup177)
        Assert.True(Record.ByEntryAlwaysShowDC)

        Record = ReadSetup({"00", "151", "Y,A,N,3,Y"})
        Assert.Equal("A", Record.Setup207)
        Assert.Equal("N", Record.Setup58)
        Assert.Equal("", Record.Setup128)
        Assert.Equal("P", Record.Setup177)
    End Sub

    <Fact>
    Public Sub ShortRowsAndSecondFlagsKeepTheirOwnValues()
        ' Row 18 has no fourth field, so Setup147 is blank. In row 116, 03 becomes 3, and in row
        ' 200, n becomes N.
        Dim Record = ReadSetup({"00", "18", "Y,Y,Y"}, {"00", "116", "Y,03"}, {"00", "200", "Y,n"})
        Assert.Equal("", Record.Setup147)
        Assert.Equal("3", Record.Setup116)
        Assert.Equal("Y", Record.Setup226)
        Assert.Equal("N", Record.Setup241)
    End Sub

    <Fact>
    Public Sub SaupSetupReadGroupsEachUnitUnderOneElement()
        Dim Xml As String = ""
        ' Unit slots run up to the highest kwamok, 3. Slot 2 has no rows, so its SangHo is Nothing
        ' and the XML holds no element for it.
        Dim Units = ReadUnits(Xml, {"01", "1", "12345678"}, {"01", "5", "본원"}, {"03", "5", "분원"})
        Assert.Equal(3, UBound(Units))
        Assert.Null(Units(2).SangHo)
        Assert.EndsWith("<사업자Setup><사업자1><Yoyangno Name=""Yoyangno"" Value=""12345678"" /><SangHo Name=""SangHo"" Value=""본원"" /></사업자1>" &
                        "<사업자3><SangHo Name=""SangHo"" Value=""분원"" /></사업자3></사업자Setup>", Xml)
    End Sub

    <Fact>
    Public Sub EachXmlNodeCarriesTheFieldThatItsRowSets()
        Dim Xml As String = ""
        ' Ini keys 49 and 50 come out as the Setup26 and Setup27 nodes.
        WriteSuClient(LocalSuClient, Password, "49=reserve", "50=evaluation")
        SetRows({"00", "18", "Y,Y,Y,x,1"}, {"00", "65", "Y,N"}, {"00", "81", "N,1,,3"}, {"00", "144", "b"},
                {"00", "143", "Y,a"}, {"00", "149", "c"}, {"00", "205", "Y,d"},
                {"01", "5", "본원"}, {"01", "6", "홍길동"}, {"01", "7", "123-45-67890"})
        Dim Record = Setup.SetupRead(True, Con, Master, False, Xml)
        Assert.Equal("x", Record.Setup147)
        Assert.Equal("", Record.ttsjin)
        For Each Node In {"<Setup26 Name=""Setup26"" Value=""reserve"" />", "<Setup27 Name=""Setup27"" Value=""evaluation"" />",
                          "<XrayYn Name=""XrayYn"" Value=""True"" />", "<Setup178 Name=""Setup178"" Value=""3"" />",
                          "<Setup190 Name=""Setup190"" Value=""b"" />", "<Setup198 Name=""Setup198"" Value=""c"" />",
                          "<YoungsuPrt Name=""YoungsuPrt"" Value=""Y"" />"}
            Assert.Contains(Node, Xml)
        Next

        ' This call reuses the Con that SetupRead left open, and the same Xml variable.
        Setup.SaupSetupRead(Con, Master, False, Xml)
        Assert.Contains("<Daepyo Name=""Daepyo"" Value=""홍길동"" /><SaupNo Name=""SaupNo"" Value=""123-45-67890"" />", Xml)
    End Sub
End Class
