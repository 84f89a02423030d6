Namespace Setup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PostgreSQL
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
        Me.installPostgreSQLBtn = New System.Windows.Forms.Button()
        Me.postgresqlVersionsCB = New System.Windows.Forms.ComboBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.statusLabel = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'installPostgreSQLBtn
        '
        Me.installPostgreSQLBtn.BackColor = System.Drawing.Color.Lime
        Me.installPostgreSQLBtn.FlatAppearance.BorderSize = 0
        Me.installPostgreSQLBtn.Location = New System.Drawing.Point(9, 76)
        Me.installPostgreSQLBtn.Name = "installPostgreSQLBtn"
        Me.installPostgreSQLBtn.Size = New System.Drawing.Size(323, 40)
        Me.installPostgreSQLBtn.TabIndex = 0
        Me.installPostgreSQLBtn.Text = "aktualisieren"
        Me.installPostgreSQLBtn.UseVisualStyleBackColor = False
        '
        'postgresqlVersionsCB
        '
        Me.postgresqlVersionsCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postgresqlVersionsCB.FormattingEnabled = True
        Me.postgresqlVersionsCB.Location = New System.Drawing.Point(130, 10)
        Me.postgresqlVersionsCB.Name = "postgresqlVersionsCB"
        Me.postgresqlVersionsCB.Size = New System.Drawing.Size(202, 21)
        Me.postgresqlVersionsCB.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = Global.My.Resources.Resources.IXTERIA
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(9, 125)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(72, 51)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Neue Version:"
        '
        'closeBtn
        '
        Me.closeBtn.Location = New System.Drawing.Point(196, 125)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(136, 51)
        Me.closeBtn.TabIndex = 4
        Me.closeBtn.Text = "schließen"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'progressBar
        '
        Me.progressBar.Location = New System.Drawing.Point(130, 47)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(202, 24)
        Me.progressBar.TabIndex = 5
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(6, 54)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(40, 13)
        Me.statusLabel.TabIndex = 6
        Me.statusLabel.Text = "Status:"
        '
        'PostgreSQL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(344, 182)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.postgresqlVersionsCB)
        Me.Controls.Add(Me.installPostgreSQLBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PostgreSQL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PostgreSQL Bin-Verzeichnis aktualisieren"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents installPostgreSQLBtn As Button
    Friend WithEvents postgresqlVersionsCB As ComboBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents closeBtn As Button
    Friend WithEvents progressBar As ProgressBar
    Friend WithEvents statusLabel As Label
End Class
End Namespace
