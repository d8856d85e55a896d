<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test rewrites the shared modMain.iniFilePath, so the assembly attribute above runs the
''' tests one at a time.
''' </summary>
Public Class MyIniTests
    Inherits TempIniTest

    <Fact>
    Public Sub PathIsSavedReadBackAndOverwrittenBesideOtherKeys()
        MyIni.SetWawiPath("C:\Wawi")
        Assert.Equal("C:\Wawi", MyIni.GetWawiPath())

        ' The [settings] header and the "posPATH = " key differ in letter case and spacing, and
        ' the same key also sits in [Other].
        WriteIni("[Other]", "PosPath=elsewhere", "", "[settings]", "posPATH = D:\Old", "CodeBase=abc", "", "[Last]", "x=1")
        MyIni.SetPosPath("D:\Neu")
        MyIni.SetWawiPath("C:\Wawi")
        Assert.Equal("D:\Neu", MyIni.GetPosPath())
        Assert.Equal("abc", MyIni.GetCodeBase())
        Assert.Equal("C:\Wawi", MyIni.GetWawiPath())
        ' The matched key is rewritten with its canonical name, the missing WawiPath is added at
        ' the end of [settings] before the blank line, and the other sections stay untouched.
        Assert.Equal({"[Other]", "PosPath=elsewhere", "", "[settings]", "PosPath=D:\Neu", "CodeBase=abc", "WawiPath=C:\Wawi", "", "[Last]", "x=1"},
                     System.IO.File.ReadAllLines(System.IO.Path.Combine(Folder, "LSWawiFix.ini")))
    End Sub

    <Fact>
    Public Sub MissingValuesGiveDefaultsAndBoolTextsFollowToBool()
        ' With no file, RepairDotNet defaults to True, the two expert flags to False and CodeBase
        ' to "".
        Assert.True(MyIni.GetRepairDotNet())
        Assert.False(MyIni.GetExpertModeEnabled())
        Assert.False(MyIni.GetShowExpertSettings())
        Assert.Equal("", MyIni.GetCodeBase())

        WriteIni("[Settings]", "ExpertModeEnabled=wahr", "ShowExpertSettings=1")
        Assert.True(MyIni.GetRepairDotNet())
        Assert.True(MyIni.GetExpertModeEnabled())
        Assert.True(MyIni.GetShowExpertSettings())

        WriteIni("[Settings]", "RepairDotNet=FALSCH", "ExpertModeEnabled=0", "ShowExpertSettings=ja")
        Assert.False(MyIni.GetRepairDotNet())
        ' Passing True does not override the stored "0", and "ja" also reads as False.
        Assert.False(MyIni.GetExpertModeEnabled(True))
        Assert.False(MyIni.GetShowExpertSettings(True))

        WriteIni("[Settings]", "RepairDotNet=")
        ' An empty value reads as False, not as the True given when the key is missing.
        Assert.False(MyIni.GetRepairDotNet())
    End Sub
End Class
