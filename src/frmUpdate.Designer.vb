<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdate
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
        Me.cmdDWahl = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtTabelle = New System.Windows.Forms.TextBox
        Me.txtBereich = New System.Windows.Forms.TextBox
        Me.txtDatei = New System.Windows.Forms.TextBox
        Me.cmdAktualisieren = New System.Windows.Forms.Button
        Me.cmdSchließen = New System.Windows.Forms.Button
        Me.odDatei = New System.Windows.Forms.OpenFileDialog
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdExcel = New System.Windows.Forms.Button
        Me.lbDatei = New System.Windows.Forms.Label
        Me.lbTabelle = New System.Windows.Forms.Label
        Me.lbBereich = New System.Windows.Forms.Label
        Me.cmdInfo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdDWahl
        '
        Me.cmdDWahl.Location = New System.Drawing.Point(306, 52)
        Me.cmdDWahl.Name = "cmdDWahl"
        Me.cmdDWahl.Size = New System.Drawing.Size(24, 20)
        Me.cmdDWahl.TabIndex = 13
        Me.cmdDWahl.Text = "..."
        Me.cmdDWahl.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(356, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'txtTabelle
        '
        Me.txtTabelle.Location = New System.Drawing.Point(22, 105)
        Me.txtTabelle.Name = "txtTabelle"
        Me.txtTabelle.Size = New System.Drawing.Size(284, 20)
        Me.txtTabelle.TabIndex = 10
        '
        'txtBereich
        '
        Me.txtBereich.Location = New System.Drawing.Point(22, 158)
        Me.txtBereich.Name = "txtBereich"
        Me.txtBereich.Size = New System.Drawing.Size(284, 20)
        Me.txtBereich.TabIndex = 11
        '
        'txtDatei
        '
        Me.txtDatei.Location = New System.Drawing.Point(22, 52)
        Me.txtDatei.Name = "txtDatei"
        Me.txtDatei.Size = New System.Drawing.Size(284, 20)
        Me.txtDatei.TabIndex = 9
        '
        'cmdAktualisieren
        '
        Me.cmdAktualisieren.Location = New System.Drawing.Point(359, 105)
        Me.cmdAktualisieren.Name = "cmdAktualisieren"
        Me.cmdAktualisieren.Size = New System.Drawing.Size(88, 31)
        Me.cmdAktualisieren.TabIndex = 7
        Me.cmdAktualisieren.Text = "aktualisieren"
        Me.cmdAktualisieren.UseVisualStyleBackColor = True
        '
        'cmdSchließen
        '
        Me.cmdSchließen.Location = New System.Drawing.Point(359, 52)
        Me.cmdSchließen.Name = "cmdSchließen"
        Me.cmdSchließen.Size = New System.Drawing.Size(88, 31)
        Me.cmdSchließen.TabIndex = 6
        Me.cmdSchließen.Text = "Schließen"
        Me.cmdSchließen.UseVisualStyleBackColor = True
        '
        'odDatei
        '
        Me.odDatei.FileName = "OpenFileDialog1"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(359, 158)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(88, 31)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Speichern"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Location = New System.Drawing.Point(306, 105)
        Me.cmdExcel.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(24, 20)
        Me.cmdExcel.TabIndex = 14
        Me.cmdExcel.Text = "..."
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'lbDatei
        '
        Me.lbDatei.AutoSize = True
        Me.lbDatei.Location = New System.Drawing.Point(19, 35)
        Me.lbDatei.Name = "lbDatei"
        Me.lbDatei.Size = New System.Drawing.Size(39, 13)
        Me.lbDatei.TabIndex = 15
        Me.lbDatei.Text = "Label2"
        '
        'lbTabelle
        '
        Me.lbTabelle.AutoSize = True
        Me.lbTabelle.Location = New System.Drawing.Point(19, 88)
        Me.lbTabelle.Name = "lbTabelle"
        Me.lbTabelle.Size = New System.Drawing.Size(39, 13)
        Me.lbTabelle.TabIndex = 15
        Me.lbTabelle.Text = "Label2"
        '
        'lbBereich
        '
        Me.lbBereich.AutoSize = True
        Me.lbBereich.Location = New System.Drawing.Point(19, 141)
        Me.lbBereich.Name = "lbBereich"
        Me.lbBereich.Size = New System.Drawing.Size(39, 13)
        Me.lbBereich.TabIndex = 15
        Me.lbBereich.Text = "Label2"
        '
        'cmdInfo
        '
        Me.cmdInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInfo.Location = New System.Drawing.Point(407, 9)
        Me.cmdInfo.Name = "cmdInfo"
        Me.cmdInfo.Size = New System.Drawing.Size(39, 20)
        Me.cmdInfo.TabIndex = 16
        Me.cmdInfo.Text = "Info"
        Me.cmdInfo.UseVisualStyleBackColor = True
        '
        'frmUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 211)
        Me.Controls.Add(Me.cmdInfo)
        Me.Controls.Add(Me.lbBereich)
        Me.Controls.Add(Me.lbTabelle)
        Me.Controls.Add(Me.lbDatei)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.cmdDWahl)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTabelle)
        Me.Controls.Add(Me.txtBereich)
        Me.Controls.Add(Me.txtDatei)
        Me.Controls.Add(Me.cmdAktualisieren)
        Me.Controls.Add(Me.cmdSchließen)
        Me.Controls.Add(Me.cmdSave)
        Me.Name = "frmUpdate"
        Me.ShowIcon = False
        Me.Text = "Diagrammdaten festlegen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDWahl As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTabelle As System.Windows.Forms.TextBox
    Friend WithEvents txtBereich As System.Windows.Forms.TextBox
    Friend WithEvents txtDatei As System.Windows.Forms.TextBox
    Friend WithEvents cmdAktualisieren As System.Windows.Forms.Button
    Friend WithEvents cmdSchließen As System.Windows.Forms.Button
    Friend WithEvents odDatei As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExcel As System.Windows.Forms.Button
    Friend WithEvents lbDatei As System.Windows.Forms.Label
    Friend WithEvents lbTabelle As System.Windows.Forms.Label
    Friend WithEvents lbBereich As System.Windows.Forms.Label
    Friend WithEvents cmdInfo As System.Windows.Forms.Button
End Class
