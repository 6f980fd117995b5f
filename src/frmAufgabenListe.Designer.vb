<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAufgabenListe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAufgabenListe))
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.txtBriefing = New System.Windows.Forms.TextBox()
        Me.lblSeason = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.lstAufgabenListe = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(140, 12)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(226, 26)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Aufgabe mit Open Rails starten"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'txtBriefing
        '
        Me.txtBriefing.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBriefing.Location = New System.Drawing.Point(12, 232)
        Me.txtBriefing.Multiline = True
        Me.txtBriefing.Name = "txtBriefing"
        Me.txtBriefing.ReadOnly = True
        Me.txtBriefing.Size = New System.Drawing.Size(488, 281)
        Me.txtBriefing.TabIndex = 4
        '
        'lblSeason
        '
        Me.lblSeason.AutoSize = True
        Me.lblSeason.Location = New System.Drawing.Point(10, 213)
        Me.lblSeason.Name = "lblSeason"
        Me.lblSeason.Size = New System.Drawing.Size(53, 13)
        Me.lblSeason.TabIndex = 2
        Me.lblSeason.Text = "lblSeason"
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(69, 213)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(62, 13)
        Me.lblStartTime.TabIndex = 3
        Me.lblStartTime.Text = "lblStartTime"
        '
        'lstAufgabenListe
        '
        Me.lstAufgabenListe.FormattingEnabled = True
        Me.lstAufgabenListe.Location = New System.Drawing.Point(12, 45)
        Me.lstAufgabenListe.Name = "lstAufgabenListe"
        Me.lstAufgabenListe.Size = New System.Drawing.Size(487, 160)
        Me.lstAufgabenListe.TabIndex = 0
        '
        'frmAufgabenListe
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(512, 526)
        Me.Controls.Add(Me.lstAufgabenListe)
        Me.Controls.Add(Me.lblStartTime)
        Me.Controls.Add(Me.lblSeason)
        Me.Controls.Add(Me.txtBriefing)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAufgabenListe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAufgabenListe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents txtBriefing As System.Windows.Forms.TextBox
    Friend WithEvents lblSeason As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lstAufgabenListe As System.Windows.Forms.ListBox
End Class
