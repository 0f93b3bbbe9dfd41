<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class HelperTests
    Private ReadOnly Setup As New clsSetupRead()

    <Fact>
    Public Sub GetValueReturnsTheCommaFieldOrBlankPastTheEnd()
        ' Fields are numbered from 0, so index 1 gives N, and index 5 lies past the three fields.
        Assert.Equal("N", Setup.getValue("Y,N,3", 1))
        Assert.Equal("", Setup.getValue("Y,N,3", 5))
    End Sub

    <Fact>
    Public Sub GetStrDropsNulsAndTurnsApostrophesIntoBackticks()
        Dim size As Integer = 0
        Assert.Equal("O`Neil", Setup.GetStr("O'Neil" & Chr(0), size))
        ' size comes back as 7, the input's length with its NUL.
        Assert.Equal(7, size)
    End Sub

    <Fact>
    Public Sub DllReflectionCreatesTheNamedClassOfADllInBasePath()
        Setup.BasePath = Application.StartupPath
        ' The class is found even though the name is given in upper case. A dll that is absent
        ' from BasePath gives Nothing.
        Dim created = Setup.DllReflection("cspSetupRead.dll", "CLSSETUPREAD")
        Assert.Equal("cspSetupRead.clsSetupRead", created.GetType().FullName)
        Assert.Null(Setup.DllReflection("missing.dll", "clsSetupRead"))
    End Sub
End Class
