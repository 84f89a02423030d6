<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.proxyBtn = New System.Windows.Forms.Button()
        Me.postgreSQLBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'proxyBtn
        '
        Me.proxyBtn.Location = New System.Drawing.Point(12, 12)
        Me.proxyBtn.Name = "proxyBtn"
        Me.proxyBtn.Size = New System.Drawing.Size(260, 40)
        Me.proxyBtn.TabIndex = 0
        Me.proxyBtn.Text = "Proxy-Einstellungen"
        Me.proxyBtn.UseVisualStyleBackColor = True
        '
        'postgreSQLBtn
        '
        Me.postgreSQLBtn.Location = New System.Drawing.Point(12, 58)
        Me.postgreSQLBtn.Name = "postgreSQLBtn"
        Me.postgreSQLBtn.Size = New System.Drawing.Size(260, 40)
        Me.postgreSQLBtn.TabIndex = 1
        Me.postgreSQLBtn.Text = "PostgreSQL Bin-Verzeichnis aktualisieren"
        Me.postgreSQLBtn.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(284, 110)
        Me.Controls.Add(Me.postgreSQLBtn)
        Me.Controls.Add(Me.proxyBtn)
        Me.Name = "MainForm"
        Me.Text = "IXTERIA Setup"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents proxyBtn As System.Windows.Forms.Button
    Friend WithEvents postgreSQLBtn As System.Windows.Forms.Button
End Class
