<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtSystemInfo = New System.Windows.Forms.TextBox()
        Me.lblWawiPath = New System.Windows.Forms.Label()
        Me.txtWawiPath = New System.Windows.Forms.TextBox()
        Me.lblPosPath = New System.Windows.Forms.Label()
        Me.txtPosPath = New System.Windows.Forms.TextBox()
        Me.chkRepairDotNet = New System.Windows.Forms.CheckBox()
        Me.chkShowExpertSettings = New System.Windows.Forms.CheckBox()
        Me.grpExpertSettings = New System.Windows.Forms.GroupBox()
        Me.chkExpertModeEnabled = New System.Windows.Forms.CheckBox()
        Me.lblCodeBase = New System.Windows.Forms.Label()
        Me.txtCodeBase = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnStartAsAdmin = New System.Windows.Forms.Button()
        Me.grpExpertSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSystemInfo
        '
        Me.txtSystemInfo.Location = New System.Drawing.Point(12, 12)
        Me.txtSystemInfo.Multiline = True
        Me.txtSystemInfo.Name = "txtSystemInfo"
        Me.txtSystemInfo.ReadOnly = True
        Me.txtSystemInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSystemInfo.TabStop = False
        Me.txtSystemInfo.Size = New System.Drawing.Size(460, 120)
        Me.txtSystemInfo.TabIndex = 0
        '
        'lblWawiPath
        '
        Me.lblWawiPath.AutoSize = True
        Me.lblWawiPath.Location = New System.Drawing.Point(12, 145)
        Me.lblWawiPath.Name = "lblWawiPath"
        Me.lblWawiPath.Text = "Wawi-Pfad:"
        '
        'txtWawiPath
        '
        Me.txtWawiPath.Location = New System.Drawing.Point(100, 142)
        Me.txtWawiPath.Name = "txtWawiPath"
        Me.txtWawiPath.Size = New System.Drawing.Size(372, 20)
        Me.txtWawiPath.TabIndex = 1
        '
        'lblPosPath
        '
        Me.lblPosPath.AutoSize = True
        Me.lblPosPath.Location = New System.Drawing.Point(12, 171)
        Me.lblPosPath.Name = "lblPosPath"
        Me.lblPosPath.Text = "POS-Pfad:"
        '
        'txtPosPath
        '
        Me.txtPosPath.Location = New System.Drawing.Point(100, 168)
        Me.txtPosPath.Name = "txtPosPath"
        Me.txtPosPath.Size = New System.Drawing.Size(372, 20)
        Me.txtPosPath.TabIndex = 2
        '
        'chkRepairDotNet
        '
        Me.chkRepairDotNet.AutoSize = True
        Me.chkRepairDotNet.Location = New System.Drawing.Point(15, 198)
        Me.chkRepairDotNet.Name = "chkRepairDotNet"
        Me.chkRepairDotNet.TabIndex = 3
        Me.chkRepairDotNet.Text = ".NET reparieren"
        '
        'chkShowExpertSettings
        '
        Me.chkShowExpertSettings.AutoSize = True
        Me.chkShowExpertSettings.Location = New System.Drawing.Point(15, 222)
        Me.chkShowExpertSettings.Name = "chkShowExpertSettings"
        Me.chkShowExpertSettings.TabIndex = 4
        Me.chkShowExpertSettings.Text = "Experteneinstellungen anzeigen"
        '
        'grpExpertSettings
        '
        Me.grpExpertSettings.Controls.Add(Me.chkExpertModeEnabled)
        Me.grpExpertSettings.Controls.Add(Me.lblCodeBase)
        Me.grpExpertSettings.Controls.Add(Me.txtCodeBase)
        Me.grpExpertSettings.Location = New System.Drawing.Point(12, 248)
        Me.grpExpertSettings.Name = "grpExpertSettings"
        Me.grpExpertSettings.Size = New System.Drawing.Size(460, 80)
        Me.grpExpertSettings.TabIndex = 5
        Me.grpExpertSettings.TabStop = False
        Me.grpExpertSettings.Text = "Experteneinstellungen"
        '
        'chkExpertModeEnabled
        '
        Me.chkExpertModeEnabled.AutoSize = True
        Me.chkExpertModeEnabled.Location = New System.Drawing.Point(10, 20)
        Me.chkExpertModeEnabled.Name = "chkExpertModeEnabled"
        Me.chkExpertModeEnabled.TabIndex = 0
        Me.chkExpertModeEnabled.Text = "Expertenmodus"
        '
        'lblCodeBase
        '
        Me.lblCodeBase.AutoSize = True
        Me.lblCodeBase.Location = New System.Drawing.Point(7, 51)
        Me.lblCodeBase.Name = "lblCodeBase"
        Me.lblCodeBase.Text = "CodeBase:"
        '
        'txtCodeBase
        '
        Me.txtCodeBase.Location = New System.Drawing.Point(88, 48)
        Me.txtCodeBase.Name = "txtCodeBase"
        Me.txtCodeBase.Size = New System.Drawing.Size(362, 20)
        Me.txtCodeBase.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 340)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(200, 28)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Einstellungen speichern"
        '
        'btnStartAsAdmin
        '
        Me.btnStartAsAdmin.Location = New System.Drawing.Point(272, 340)
        Me.btnStartAsAdmin.Name = "btnStartAsAdmin"
        Me.btnStartAsAdmin.Size = New System.Drawing.Size(200, 28)
        Me.btnStartAsAdmin.TabIndex = 7
        Me.btnStartAsAdmin.Text = "Als Administrator neu starten"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(484, 380)
        Me.Controls.Add(Me.txtSystemInfo)
        Me.Controls.Add(Me.lblWawiPath)
        Me.Controls.Add(Me.txtWawiPath)
        Me.Controls.Add(Me.lblPosPath)
        Me.Controls.Add(Me.txtPosPath)
        Me.Controls.Add(Me.chkRepairDotNet)
        Me.Controls.Add(Me.chkShowExpertSettings)
        Me.Controls.Add(Me.grpExpertSettings)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnStartAsAdmin)
        Me.Name = "Form1"
        Me.Text = "LSWawiFix"
        Me.grpExpertSettings.ResumeLayout(False)
        Me.grpExpertSettings.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtSystemInfo As System.Windows.Forms.TextBox
    Friend WithEvents lblWawiPath As System.Windows.Forms.Label
    Friend WithEvents txtWawiPath As System.Windows.Forms.TextBox
    Friend WithEvents lblPosPath As System.Windows.Forms.Label
    Friend WithEvents txtPosPath As System.Windows.Forms.TextBox
    Friend WithEvents chkRepairDotNet As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowExpertSettings As System.Windows.Forms.CheckBox
    Friend WithEvents grpExpertSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkExpertModeEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblCodeBase As System.Windows.Forms.Label
    Friend WithEvents txtCodeBase As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnStartAsAdmin As System.Windows.Forms.Button
End Class
