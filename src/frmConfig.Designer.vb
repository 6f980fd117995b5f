<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.fraAddOnPath = New System.Windows.Forms.GroupBox
        Me.cmdSuchen = New System.Windows.Forms.Button
        Me.cmdDefaultFolder = New System.Windows.Forms.Button
        Me.txtInstDirectory = New System.Windows.Forms.TextBox
        Me.fraMSTSConfig = New System.Windows.Forms.GroupBox
        Me.cmdMSTSPath = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraORConfig = New System.Windows.Forms.GroupBox
        Me.cmdORPath = New System.Windows.Forms.Button
        Me.lblAnzeige = New System.Windows.Forms.Label
        Me.fraSprache = New System.Windows.Forms.GroupBox
        Me.optEnglisch = New System.Windows.Forms.RadioButton
        Me.optDeutsch = New System.Windows.Forms.RadioButton
        Me.fraAddOnConfig = New System.Windows.Forms.GroupBox
        Me.cmdInstalliere = New System.Windows.Forms.Button
        Me.cmdLnkProg = New System.Windows.Forms.Button
        Me.cmdLnkDesk = New System.Windows.Forms.Button
        Me.cmdDeInstalliere = New System.Windows.Forms.Button
        Me.txtAusgabe = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraAddOnPath.SuspendLayout()
        Me.fraMSTSConfig.SuspendLayout()
        Me.fraORConfig.SuspendLayout()
        Me.fraSprache.SuspendLayout()
        Me.fraAddOnConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraAddOnPath
        '
        Me.fraAddOnPath.Controls.Add(Me.cmdSuchen)
        Me.fraAddOnPath.Controls.Add(Me.cmdDefaultFolder)
        Me.fraAddOnPath.Controls.Add(Me.txtInstDirectory)
        Me.fraAddOnPath.Location = New System.Drawing.Point(12, 32)
        Me.fraAddOnPath.Name = "fraAddOnPath"
        Me.fraAddOnPath.Size = New System.Drawing.Size(594, 90)
        Me.fraAddOnPath.TabIndex = 5
        Me.fraAddOnPath.TabStop = False
        Me.fraAddOnPath.Text = "Installationsverzeichnis ..."
        '
        'cmdSuchen
        '
        Me.cmdSuchen.Location = New System.Drawing.Point(477, 19)
        Me.cmdSuchen.Name = "cmdSuchen"
        Me.cmdSuchen.Size = New System.Drawing.Size(110, 26)
        Me.cmdSuchen.TabIndex = 7
        Me.cmdSuchen.Text = "Durchsuchen"
        Me.cmdSuchen.UseVisualStyleBackColor = True
        Me.cmdSuchen.Visible = False
        '
        'cmdDefaultFolder
        '
        Me.cmdDefaultFolder.Location = New System.Drawing.Point(6, 19)
        Me.cmdDefaultFolder.Name = "cmdDefaultFolder"
        Me.cmdDefaultFolder.Size = New System.Drawing.Size(110, 26)
        Me.cmdDefaultFolder.TabIndex = 6
        Me.cmdDefaultFolder.Text = "Standard"
        Me.cmdDefaultFolder.UseVisualStyleBackColor = True
        Me.cmdDefaultFolder.Visible = False
        '
        'txtInstDirectory
        '
        Me.txtInstDirectory.Location = New System.Drawing.Point(6, 54)
        Me.txtInstDirectory.Name = "txtInstDirectory"
        Me.txtInstDirectory.ReadOnly = True
        Me.txtInstDirectory.Size = New System.Drawing.Size(581, 20)
        Me.txtInstDirectory.TabIndex = 8
        '
        'fraMSTSConfig
        '
        Me.fraMSTSConfig.Controls.Add(Me.cmdMSTSPath)
        Me.fraMSTSConfig.Location = New System.Drawing.Point(12, 197)
        Me.fraMSTSConfig.Name = "fraMSTSConfig"
        Me.fraMSTSConfig.Size = New System.Drawing.Size(295, 57)
        Me.fraMSTSConfig.TabIndex = 14
        Me.fraMSTSConfig.TabStop = False
        Me.fraMSTSConfig.Text = "Konfiguration MSTS"
        '
        'cmdMSTSPath
        '
        Me.cmdMSTSPath.Location = New System.Drawing.Point(6, 19)
        Me.cmdMSTSPath.Name = "cmdMSTSPath"
        Me.cmdMSTSPath.Size = New System.Drawing.Size(110, 26)
        Me.cmdMSTSPath.TabIndex = 15
        Me.cmdMSTSPath.Text = "Verzeichnis"
        Me.cmdMSTSPath.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(489, 6)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(110, 26)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'fraORConfig
        '
        Me.fraORConfig.Controls.Add(Me.cmdORPath)
        Me.fraORConfig.Location = New System.Drawing.Point(311, 197)
        Me.fraORConfig.Name = "fraORConfig"
        Me.fraORConfig.Size = New System.Drawing.Size(295, 57)
        Me.fraORConfig.TabIndex = 16
        Me.fraORConfig.TabStop = False
        Me.fraORConfig.Text = "Konfiguration Open Rails"
        '
        'cmdORPath
        '
        Me.cmdORPath.Location = New System.Drawing.Point(6, 19)
        Me.cmdORPath.Name = "cmdORPath"
        Me.cmdORPath.Size = New System.Drawing.Size(110, 26)
        Me.cmdORPath.TabIndex = 17
        Me.cmdORPath.Text = "Verzeichnis"
        Me.cmdORPath.UseVisualStyleBackColor = True
        '
        'lblAnzeige
        '
        Me.lblAnzeige.ForeColor = System.Drawing.Color.Red
        Me.lblAnzeige.Location = New System.Drawing.Point(9, 257)
        Me.lblAnzeige.Name = "lblAnzeige"
        Me.lblAnzeige.Size = New System.Drawing.Size(597, 20)
        Me.lblAnzeige.TabIndex = 4
        '
        'fraSprache
        '
        Me.fraSprache.Controls.Add(Me.optEnglisch)
        Me.fraSprache.Controls.Add(Me.optDeutsch)
        Me.fraSprache.Location = New System.Drawing.Point(242, -1)
        Me.fraSprache.Name = "fraSprache"
        Me.fraSprache.Size = New System.Drawing.Size(138, 29)
        Me.fraSprache.TabIndex = 1
        Me.fraSprache.TabStop = False
        '
        'optEnglisch
        '
        Me.optEnglisch.AutoSize = True
        Me.optEnglisch.Location = New System.Drawing.Point(75, 7)
        Me.optEnglisch.Name = "optEnglisch"
        Me.optEnglisch.Size = New System.Drawing.Size(58, 17)
        Me.optEnglisch.TabIndex = 3
        Me.optEnglisch.TabStop = True
        Me.optEnglisch.Text = "english"
        Me.optEnglisch.UseVisualStyleBackColor = True
        '
        'optDeutsch
        '
        Me.optDeutsch.AutoSize = True
        Me.optDeutsch.Checked = True
        Me.optDeutsch.Location = New System.Drawing.Point(6, 7)
        Me.optDeutsch.Name = "optDeutsch"
        Me.optDeutsch.Size = New System.Drawing.Size(63, 17)
        Me.optDeutsch.TabIndex = 2
        Me.optDeutsch.TabStop = True
        Me.optDeutsch.Text = "deutsch"
        Me.optDeutsch.UseVisualStyleBackColor = True
        '
        'fraAddOnConfig
        '
        Me.fraAddOnConfig.Controls.Add(Me.cmdInstalliere)
        Me.fraAddOnConfig.Controls.Add(Me.cmdLnkProg)
        Me.fraAddOnConfig.Controls.Add(Me.cmdLnkDesk)
        Me.fraAddOnConfig.Controls.Add(Me.cmdDeInstalliere)
        Me.fraAddOnConfig.Location = New System.Drawing.Point(12, 130)
        Me.fraAddOnConfig.Name = "fraAddOnConfig"
        Me.fraAddOnConfig.Size = New System.Drawing.Size(594, 59)
        Me.fraAddOnConfig.TabIndex = 9
        Me.fraAddOnConfig.TabStop = False
        Me.fraAddOnConfig.Text = "Konfiguration ..."
        '
        'cmdInstalliere
        '
        Me.cmdInstalliere.Location = New System.Drawing.Point(6, 19)
        Me.cmdInstalliere.Name = "cmdInstalliere"
        Me.cmdInstalliere.Size = New System.Drawing.Size(110, 26)
        Me.cmdInstalliere.TabIndex = 10
        Me.cmdInstalliere.Text = "Erneute Installation"
        Me.cmdInstalliere.UseVisualStyleBackColor = True
        '
        'cmdLnkProg
        '
        Me.cmdLnkProg.Location = New System.Drawing.Point(361, 19)
        Me.cmdLnkProg.Name = "cmdLnkProg"
        Me.cmdLnkProg.Size = New System.Drawing.Size(110, 26)
        Me.cmdLnkProg.TabIndex = 12
        Me.cmdLnkProg.Text = "Startmenulink"
        Me.cmdLnkProg.UseVisualStyleBackColor = True
        '
        'cmdLnkDesk
        '
        Me.cmdLnkDesk.Location = New System.Drawing.Point(477, 19)
        Me.cmdLnkDesk.Name = "cmdLnkDesk"
        Me.cmdLnkDesk.Size = New System.Drawing.Size(110, 26)
        Me.cmdLnkDesk.TabIndex = 13
        Me.cmdLnkDesk.Text = "Desktoplink"
        Me.cmdLnkDesk.UseVisualStyleBackColor = True
        '
        'cmdDeInstalliere
        '
        Me.cmdDeInstalliere.Location = New System.Drawing.Point(122, 19)
        Me.cmdDeInstalliere.Name = "cmdDeInstalliere"
        Me.cmdDeInstalliere.Size = New System.Drawing.Size(110, 26)
        Me.cmdDeInstalliere.TabIndex = 11
        Me.cmdDeInstalliere.Text = "Deinstallation"
        Me.cmdDeInstalliere.UseVisualStyleBackColor = True
        Me.cmdDeInstalliere.Visible = False
        '
        'txtAusgabe
        '
        Me.txtAusgabe.Location = New System.Drawing.Point(12, 280)
        Me.txtAusgabe.Multiline = True
        Me.txtAusgabe.Name = "txtAusgabe"
        Me.txtAusgabe.ReadOnly = True
        Me.txtAusgabe.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAusgabe.Size = New System.Drawing.Size(594, 191)
        Me.txtAusgabe.TabIndex = 18
        '
        'frmConfig
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(618, 483)
        Me.Controls.Add(Me.txtAusgabe)
        Me.Controls.Add(Me.fraAddOnConfig)
        Me.Controls.Add(Me.fraSprache)
        Me.Controls.Add(Me.lblAnzeige)
        Me.Controls.Add(Me.fraORConfig)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.fraMSTSConfig)
        Me.Controls.Add(Me.fraAddOnPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfig"
        Me.fraAddOnPath.ResumeLayout(False)
        Me.fraAddOnPath.PerformLayout()
        Me.fraMSTSConfig.ResumeLayout(False)
        Me.fraORConfig.ResumeLayout(False)
        Me.fraSprache.ResumeLayout(False)
        Me.fraSprache.PerformLayout()
        Me.fraAddOnConfig.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fraAddOnPath As System.Windows.Forms.GroupBox
    Friend WithEvents txtInstDirectory As System.Windows.Forms.TextBox
    Friend WithEvents fraMSTSConfig As System.Windows.Forms.GroupBox
    Friend WithEvents cmdMSTSPath As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdDefaultFolder As System.Windows.Forms.Button
    Friend WithEvents fraORConfig As System.Windows.Forms.GroupBox
    Friend WithEvents cmdORPath As System.Windows.Forms.Button
    Friend WithEvents lblAnzeige As System.Windows.Forms.Label
    Friend WithEvents fraSprache As System.Windows.Forms.GroupBox
    Friend WithEvents optDeutsch As System.Windows.Forms.RadioButton
    Friend WithEvents optEnglisch As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSuchen As System.Windows.Forms.Button
    Friend WithEvents fraAddOnConfig As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDeInstalliere As System.Windows.Forms.Button
    Friend WithEvents cmdLnkDesk As System.Windows.Forms.Button
    Friend WithEvents cmdLnkProg As System.Windows.Forms.Button
    Friend WithEvents cmdInstalliere As System.Windows.Forms.Button
    Friend WithEvents txtAusgabe As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
