<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFortschritt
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
        Me.pbFortschritt = New System.Windows.Forms.ProgressBar
        Me.lbFortschritt = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pbFortschritt
        '
        Me.pbFortschritt.Location = New System.Drawing.Point(12, 46)
        Me.pbFortschritt.Name = "pbFortschritt"
        Me.pbFortschritt.Size = New System.Drawing.Size(260, 23)
        Me.pbFortschritt.TabIndex = 0
        '
        'lbFortschritt
        '
        Me.lbFortschritt.AutoSize = True
        Me.lbFortschritt.Location = New System.Drawing.Point(12, 21)
        Me.lbFortschritt.Name = "lbFortschritt"
        Me.lbFortschritt.Size = New System.Drawing.Size(39, 13)
        Me.lbFortschritt.TabIndex = 1
        Me.lbFortschritt.Text = "Label1"
        '
        'frmFortschritt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 101)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbFortschritt)
        Me.Controls.Add(Me.pbFortschritt)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFortschritt"
        Me.ShowIcon = False
        Me.Text = "frmFortschritt"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbFortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents lbFortschritt As System.Windows.Forms.Label
End Class
