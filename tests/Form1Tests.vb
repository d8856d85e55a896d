''' <summary>
''' Round-trips every setting through the form: an ini with German and numeric boolean texts is
''' written, the loaded controls are checked, each control is changed, and after Save the file is
''' read back. TempIniTest gives each run its own ini file.
''' </summary>
Public Class Form1Tests
    Inherits TempIniTest

    <Fact>
    Public Sub ShowsTheFileAndSavesTheChanges()
        ' "wahr" and "1" must show as ticked, and "0" as unticked.
        WriteIni("[Settings]", "WawiPath=C:\Wawi", "PosPath=D:\Pos", "RepairDotNet=wahr", "ExpertModeEnabled=0", "ShowExpertSettings=1", "CodeBase=abc")
        Using View As New Form1
            View.Show()
            Assert.Equal(GetSystemInfos(), View.txtSystemInfo.Text)
            Assert.Equal("C:\Wawi", View.txtWawiPath.Text)
            Assert.Equal("D:\Pos", View.txtPosPath.Text)
            Assert.True(View.chkRepairDotNet.Checked)
            Assert.False(View.chkExpertModeEnabled.Checked)
            Assert.True(View.chkShowExpertSettings.Checked)
            Assert.Equal("abc", View.txtCodeBase.Text)
            Assert.True(View.grpExpertSettings.Visible)

            View.txtWawiPath.Text = "E:\Wawi"
            View.txtPosPath.Text = "F:\Pos"
            View.chkRepairDotNet.Checked = False
            View.chkExpertModeEnabled.Checked = True
            View.txtCodeBase.Text = "xyz"
            View.chkShowExpertSettings.Checked = False
            Assert.False(View.grpExpertSettings.Visible)
            ' Unticking raised CheckedChanged, which cleared the shared flag before anything was
            ' saved.
            Assert.False(modMain.RepairDotNet)
            View.btnSave.PerformClick()
        End Using
        ' Checked after the form is disposed, so the values come from the file and not from the
        ' controls.
        Assert.Equal("E:\Wawi", MyIni.GetWawiPath())
        Assert.Equal("F:\Pos", MyIni.GetPosPath())
        Assert.False(MyIni.GetRepairDotNet())
        Assert.True(MyIni.GetExpertModeEnabled())
        Assert.False(MyIni.GetShowExpertSettings())
        Assert.Equal("xyz", MyIni.GetCodeBase())
    End Sub
End Class
