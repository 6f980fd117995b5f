<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHaupt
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHaupt))
        Me.chkAlwaysClose = New System.Windows.Forms.CheckBox()
        Me.fraStart = New System.Windows.Forms.GroupBox()
        Me.cmdMSTSEditorStart = New System.Windows.Forms.Button()
        Me.cmdORStart = New System.Windows.Forms.Button()
        Me.cmdMSTSStart = New System.Windows.Forms.Button()
        Me.chkFensterModus = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraOptions = New System.Windows.Forms.GroupBox()
        Me.imgSignal = New System.Windows.Forms.PictureBox()
        Me.imgRad = New System.Windows.Forms.PictureBox()
        Me.imgSchranke = New System.Windows.Forms.PictureBox()
        Me.imgWinter = New System.Windows.Forms.PictureBox()
        Me.chkSigLightsOff = New System.Windows.Forms.CheckBox()
        Me.chkWheelsToSlow = New System.Windows.Forms.CheckBox()
        Me.chkNoLevelCrossSound = New System.Windows.Forms.CheckBox()
        Me.chkSeasonSound = New System.Windows.Forms.CheckBox()
        Me.lblWarnung = New System.Windows.Forms.Label()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.cmdKonfig = New System.Windows.Forms.Button()
        Me.cmdEnde = New System.Windows.Forms.Button()
        Me.txtEcho = New System.Windows.Forms.TextBox()
        Me.cmdManual = New System.Windows.Forms.Button()
        Me.fraStart.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        CType(Me.imgSignal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgSchranke, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWinter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAlwaysClose
        '
        Me.chkAlwaysClose.AutoSize = True
        Me.chkAlwaysClose.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAlwaysClose.Location = New System.Drawing.Point(308, 5)
        Me.chkAlwaysClose.Name = "chkAlwaysClose"
        Me.chkAlwaysClose.Size = New System.Drawing.Size(131, 17)
        Me.chkAlwaysClose.TabIndex = 1
        Me.chkAlwaysClose.Text = "automatisch schließen"
        Me.chkAlwaysClose.UseVisualStyleBackColor = True
        '
        'fraStart
        '
        Me.fraStart.Controls.Add(Me.cmdMSTSEditorStart)
        Me.fraStart.Controls.Add(Me.cmdORStart)
        Me.fraStart.Controls.Add(Me.cmdMSTSStart)
        Me.fraStart.Controls.Add(Me.chkFensterModus)
        Me.fraStart.Location = New System.Drawing.Point(8, 29)
        Me.fraStart.Name = "fraStart"
        Me.fraStart.Size = New System.Drawing.Size(435, 71)
        Me.fraStart.TabIndex = 2
        Me.fraStart.TabStop = False
        Me.fraStart.Text = "Starte ... mt..."
        '
        'cmdMSTSEditorStart
        '
        Me.cmdMSTSEditorStart.Location = New System.Drawing.Point(26, 18)
        Me.cmdMSTSEditorStart.Name = "cmdMSTSEditorStart"
        Me.cmdMSTSEditorStart.Size = New System.Drawing.Size(126, 26)
        Me.cmdMSTSEditorStart.TabIndex = 3
        Me.cmdMSTSEditorStart.Text = "MSTS Editor"
        Me.ToolTip1.SetToolTip(Me.cmdMSTSEditorStart, "Hallo")
        Me.cmdMSTSEditorStart.UseVisualStyleBackColor = True
        '
        'cmdORStart
        '
        Me.cmdORStart.Location = New System.Drawing.Point(168, 18)
        Me.cmdORStart.Name = "cmdORStart"
        Me.cmdORStart.Size = New System.Drawing.Size(126, 26)
        Me.cmdORStart.TabIndex = 4
        Me.cmdORStart.Text = "Open Rails"
        Me.cmdORStart.UseVisualStyleBackColor = True
        '
        'cmdMSTSStart
        '
        Me.cmdMSTSStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMSTSStart.Location = New System.Drawing.Point(296, 18)
        Me.cmdMSTSStart.Name = "cmdMSTSStart"
        Me.cmdMSTSStart.Size = New System.Drawing.Size(126, 26)
        Me.cmdMSTSStart.TabIndex = 5
        Me.cmdMSTSStart.Text = "MSTS"
        Me.cmdMSTSStart.UseVisualStyleBackColor = True
        '
        'chkFensterModus
        '
        Me.chkFensterModus.AutoSize = True
        Me.chkFensterModus.Location = New System.Drawing.Point(309, 48)
        Me.chkFensterModus.Name = "chkFensterModus"
        Me.chkFensterModus.Size = New System.Drawing.Size(92, 17)
        Me.chkFensterModus.TabIndex = 6
        Me.chkFensterModus.Text = "Fenstermodus"
        Me.chkFensterModus.UseVisualStyleBackColor = True
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.imgSignal)
        Me.fraOptions.Controls.Add(Me.imgRad)
        Me.fraOptions.Controls.Add(Me.imgSchranke)
        Me.fraOptions.Controls.Add(Me.imgWinter)
        Me.fraOptions.Controls.Add(Me.chkSigLightsOff)
        Me.fraOptions.Controls.Add(Me.chkWheelsToSlow)
        Me.fraOptions.Controls.Add(Me.chkNoLevelCrossSound)
        Me.fraOptions.Controls.Add(Me.chkSeasonSound)
        Me.fraOptions.Location = New System.Drawing.Point(8, 105)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(435, 138)
        Me.fraOptions.TabIndex = 7
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Optionen"
        '
        'imgSignal
        '
        Me.imgSignal.Image = My.Resources.Resources.Signal
        Me.imgSignal.Location = New System.Drawing.Point(13, 102)
        Me.imgSignal.Name = "imgSignal"
        Me.imgSignal.Size = New System.Drawing.Size(27, 29)
        Me.imgSignal.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgSignal.TabIndex = 7
        Me.imgSignal.TabStop = False
        '
        'imgRad
        '
        Me.imgRad.Image = My.Resources.Resources.Rad
        Me.imgRad.Location = New System.Drawing.Point(13, 74)
        Me.imgRad.Name = "imgRad"
        Me.imgRad.Size = New System.Drawing.Size(21, 22)
        Me.imgRad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgRad.TabIndex = 6
        Me.imgRad.TabStop = False
        '
        'imgSchranke
        '
        Me.imgSchranke.Image = My.Resources.Resources.Schranke
        Me.imgSchranke.Location = New System.Drawing.Point(7, 46)
        Me.imgSchranke.Name = "imgSchranke"
        Me.imgSchranke.Size = New System.Drawing.Size(37, 22)
        Me.imgSchranke.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgSchranke.TabIndex = 5
        Me.imgSchranke.TabStop = False
        '
        'imgWinter
        '
        Me.imgWinter.Image = My.Resources.Resources.Winter
        Me.imgWinter.Location = New System.Drawing.Point(13, 19)
        Me.imgWinter.Name = "imgWinter"
        Me.imgWinter.Size = New System.Drawing.Size(21, 21)
        Me.imgWinter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWinter.TabIndex = 4
        Me.imgWinter.TabStop = False
        '
        'chkSigLightsOff
        '
        Me.chkSigLightsOff.AutoSize = True
        Me.chkSigLightsOff.Location = New System.Drawing.Point(53, 107)
        Me.chkSigLightsOff.Name = "chkSigLightsOff"
        Me.chkSigLightsOff.Size = New System.Drawing.Size(103, 17)
        Me.chkSigLightsOff.TabIndex = 11
        Me.chkSigLightsOff.Text = "Signallichter aus"
        Me.chkSigLightsOff.UseVisualStyleBackColor = True
        '
        'chkWheelsToSlow
        '
        Me.chkWheelsToSlow.AutoSize = True
        Me.chkWheelsToSlow.Location = New System.Drawing.Point(53, 78)
        Me.chkWheelsToSlow.Name = "chkWheelsToSlow"
        Me.chkWheelsToSlow.Size = New System.Drawing.Size(241, 17)
        Me.chkWheelsToSlow.TabIndex = 10
        Me.chkWheelsToSlow.Text = "Langsam drehende Dampflokräder korrigieren"
        Me.chkWheelsToSlow.UseVisualStyleBackColor = True
        '
        'chkNoLevelCrossSound
        '
        Me.chkNoLevelCrossSound.AutoSize = True
        Me.chkNoLevelCrossSound.Location = New System.Drawing.Point(53, 50)
        Me.chkNoLevelCrossSound.Name = "chkNoLevelCrossSound"
        Me.chkNoLevelCrossSound.Size = New System.Drawing.Size(135, 17)
        Me.chkNoLevelCrossSound.TabIndex = 9
        Me.chkNoLevelCrossSound.Text = "Bahnübergänge stumm"
        Me.chkNoLevelCrossSound.UseVisualStyleBackColor = True
        '
        'chkSeasonSound
        '
        Me.chkSeasonSound.AutoSize = True
        Me.chkSeasonSound.Location = New System.Drawing.Point(53, 22)
        Me.chkSeasonSound.Name = "chkSeasonSound"
        Me.chkSeasonSound.Size = New System.Drawing.Size(84, 17)
        Me.chkSeasonSound.TabIndex = 8
        Me.chkSeasonSound.Text = "Winter Atmo"
        Me.chkSeasonSound.UseVisualStyleBackColor = True
        '
        'lblWarnung
        '
        Me.lblWarnung.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblWarnung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarnung.ForeColor = System.Drawing.Color.Red
        Me.lblWarnung.Location = New System.Drawing.Point(8, 4)
        Me.lblWarnung.Name = "lblWarnung"
        Me.lblWarnung.Size = New System.Drawing.Size(294, 17)
        Me.lblWarnung.TabIndex = 0
        Me.lblWarnung.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCopyRight
        '
        Me.lblCopyRight.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblCopyRight.Location = New System.Drawing.Point(140, 293)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(171, 20)
        Me.lblCopyRight.TabIndex = 13
        Me.lblCopyRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdKonfig
        '
        Me.cmdKonfig.Location = New System.Drawing.Point(8, 254)
        Me.cmdKonfig.Name = "cmdKonfig"
        Me.cmdKonfig.Size = New System.Drawing.Size(126, 26)
        Me.cmdKonfig.TabIndex = 12
        Me.cmdKonfig.Text = "Einstellungen"
        Me.cmdKonfig.UseVisualStyleBackColor = True
        '
        'cmdEnde
        '
        Me.cmdEnde.Location = New System.Drawing.Point(317, 254)
        Me.cmdEnde.Name = "cmdEnde"
        Me.cmdEnde.Size = New System.Drawing.Size(126, 26)
        Me.cmdEnde.TabIndex = 14
        Me.cmdEnde.Text = "Ende"
        Me.cmdEnde.UseVisualStyleBackColor = True
        '
        'txtEcho
        '
        Me.txtEcho.Location = New System.Drawing.Point(8, 330)
        Me.txtEcho.Multiline = True
        Me.txtEcho.Name = "txtEcho"
        Me.txtEcho.Size = New System.Drawing.Size(435, 95)
        Me.txtEcho.TabIndex = 15
        '
        'cmdManual
        '
        Me.cmdManual.Location = New System.Drawing.Point(162, 254)
        Me.cmdManual.Name = "cmdManual"
        Me.cmdManual.Size = New System.Drawing.Size(126, 26)
        Me.cmdManual.TabIndex = 16
        Me.cmdManual.Text = "Manual"
        Me.cmdManual.UseVisualStyleBackColor = True
        '
        'frmHaupt
        '
        Me.AcceptButton = Me.cmdMSTSStart
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 319)
        Me.Controls.Add(Me.cmdManual)
        Me.Controls.Add(Me.txtEcho)
        Me.Controls.Add(Me.cmdEnde)
        Me.Controls.Add(Me.cmdKonfig)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.lblWarnung)
        Me.Controls.Add(Me.fraOptions)
        Me.Controls.Add(Me.fraStart)
        Me.Controls.Add(Me.chkAlwaysClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHaupt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmHaupt"
        Me.fraStart.ResumeLayout(False)
        Me.fraStart.PerformLayout()
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        CType(Me.imgSignal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgSchranke, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWinter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAlwaysClose As System.Windows.Forms.CheckBox
    Friend WithEvents fraStart As System.Windows.Forms.GroupBox
    Friend WithEvents chkFensterModus As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkSeasonSound As System.Windows.Forms.CheckBox
    Friend WithEvents chkSigLightsOff As System.Windows.Forms.CheckBox
    Friend WithEvents chkWheelsToSlow As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoLevelCrossSound As System.Windows.Forms.CheckBox
    Friend WithEvents lblWarnung As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents cmdMSTSEditorStart As System.Windows.Forms.Button
    Friend WithEvents cmdORStart As System.Windows.Forms.Button
    Friend WithEvents cmdMSTSStart As System.Windows.Forms.Button
    Friend WithEvents cmdKonfig As System.Windows.Forms.Button
    Friend WithEvents cmdEnde As System.Windows.Forms.Button
    Friend WithEvents txtEcho As System.Windows.Forms.TextBox
    Friend WithEvents imgSchranke As System.Windows.Forms.PictureBox
    Friend WithEvents imgWinter As System.Windows.Forms.PictureBox
    Friend WithEvents imgRad As System.Windows.Forms.PictureBox
    Friend WithEvents imgSignal As System.Windows.Forms.PictureBox
    Friend WithEvents cmdManual As System.Windows.Forms.Button
End Class
