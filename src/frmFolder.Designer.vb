<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFolder
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFolder))
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.lblWarnung = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.drvLaufwerkListBox = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text1.Location = New System.Drawing.Point(3, 3)
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.Size = New System.Drawing.Size(574, 20)
        Me.Text1.TabIndex = 0
        '
        'lblWarnung
        '
        Me.lblWarnung.AutoSize = True
        Me.lblWarnung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarnung.ForeColor = System.Drawing.Color.Green
        Me.lblWarnung.Location = New System.Drawing.Point(181, 30)
        Me.lblWarnung.Name = "lblWarnung"
        Me.lblWarnung.Size = New System.Drawing.Size(45, 13)
        Me.lblWarnung.TabIndex = 2
        Me.lblWarnung.Text = "Label1"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(451, 448)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(126, 26)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(319, 448)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(126, 26)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Abbruch"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Dir1
        '
        Me.Dir1.FormattingEnabled = True
        Me.Dir1.IntegralHeight = False
        Me.Dir1.Location = New System.Drawing.Point(3, 56)
        Me.Dir1.Name = "Dir1"
        Me.Dir1.Size = New System.Drawing.Size(574, 375)
        Me.Dir1.TabIndex = 3
        '
        'drvLaufwerkListBox
        '
        Me.drvLaufwerkListBox.FormattingEnabled = True
        Me.drvLaufwerkListBox.Location = New System.Drawing.Point(3, 26)
        Me.drvLaufwerkListBox.Name = "drvLaufwerkListBox"
        Me.drvLaufwerkListBox.Size = New System.Drawing.Size(175, 21)
        Me.drvLaufwerkListBox.TabIndex = 1
        '
        'frmFolder
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 486)
        Me.Controls.Add(Me.drvLaufwerkListBox)
        Me.Controls.Add(Me.Dir1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblWarnung)
        Me.Controls.Add(Me.Text1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(587, 511)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(587, 511)
        Me.Name = "frmFolder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wähle ein Verzeichnis..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents lblWarnung As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Friend WithEvents drvLaufwerkListBox As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
End Class
