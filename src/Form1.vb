''' <summary>
''' Settings window that fills its controls from MyIni when it loads, lets the user edit them, and
''' writes every value back through MyIni only when Save is clicked. On load the stored RepairDotNet
''' value is read first and the command-line switches are applied after it, so "/nodotnet" (matched
''' in any letter case) wins over the file, and the checkbox then shows the result. While the form
''' is open, the checkbox keeps the shared RepairDotNet in step, and the expert group's visibility
''' follows its checkbox.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Read before the arguments are parsed, so that a switch can override the file value.
        RepairDotNet = MyIni.GetRepairDotNet()
        For Each Argument As String In My.Application.CommandLineArgs
            Select Case Argument.ToLower
                Case "/silent" : silent = True
                Case "/nodotnet" : RepairDotNet = False
            End Select
        Next

        txtSystemInfo.Text = GetSystemInfos()
        txtWawiPath.Text = MyIni.GetWawiPath()
        txtPosPath.Text = MyIni.GetPosPath()
        ' Setting Checked raises CheckedChanged, which writes the same value back to RepairDotNet.
        chkRepairDotNet.Checked = RepairDotNet
        chkShowExpertSettings.Checked = MyIni.GetShowExpertSettings()
        chkExpertModeEnabled.Checked = MyIni.GetExpertModeEnabled()
        txtCodeBase.Text = MyIni.GetCodeBase()
        grpExpertSettings.Visible = chkShowExpertSettings.Checked
        ' Left disabled when the process already runs elevated.
        btnStartAsAdmin.Enabled = Not isElevated()
    End Sub

    Private Sub chkRepairDotNet_CheckedChanged(sender As Object, e As EventArgs) Handles chkRepairDotNet.CheckedChanged
        RepairDotNet = chkRepairDotNet.Checked
    End Sub

    Private Sub chkShowExpertSettings_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowExpertSettings.CheckedChanged
        grpExpertSettings.Visible = chkShowExpertSettings.Checked
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        MyIni.SetWawiPath(txtWawiPath.Text)
        MyIni.SetPosPath(txtPosPath.Text)
        ' Saves the checkbox state, so Save after a "/nodotnet" start stores False unless the box
        ' was ticked again.
        MyIni.SetRepairDotNet(chkRepairDotNet.Checked)
        MyIni.SetShowExpertSettings(chkShowExpertSettings.Checked)
        MyIni.SetExpertModeEnabled(chkExpertModeEnabled.Checked)
        MyIni.SetCodeBase(txtCodeBase.Text)
    End Sub

    Private Sub btnStartAsAdmin_Click(sender As Object, e As EventArgs) Handles btnStartAsAdmin.Click
        StartAsAdmin()
    End Sub
End Class
