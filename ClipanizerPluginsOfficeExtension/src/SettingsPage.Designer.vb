<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsPage
    Inherits System.Windows.Forms.UserControl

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
        Me.cbExcel = New System.Windows.Forms.CheckBox()
        Me.cbOfficeObjects = New System.Windows.Forms.CheckBox()
        Me.cbOfficeText = New System.Windows.Forms.CheckBox()
        Me.cbWord = New System.Windows.Forms.CheckBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cbExcel
        '
        Me.cbExcel.AutoSize = True
        Me.cbExcel.Checked = True
        Me.cbExcel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbExcel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbExcel.Location = New System.Drawing.Point(29, 52)
        Me.cbExcel.Name = "cbExcel"
        Me.cbExcel.Size = New System.Drawing.Size(77, 19)
        Me.cbExcel.TabIndex = 22
        Me.cbExcel.Text = "Excel Text"
        Me.cbExcel.UseVisualStyleBackColor = True
        '
        'cbOfficeObjects
        '
        Me.cbOfficeObjects.AutoSize = True
        Me.cbOfficeObjects.Checked = True
        Me.cbOfficeObjects.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbOfficeObjects.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbOfficeObjects.Location = New System.Drawing.Point(29, 102)
        Me.cbOfficeObjects.Name = "cbOfficeObjects"
        Me.cbOfficeObjects.Size = New System.Drawing.Size(101, 19)
        Me.cbOfficeObjects.TabIndex = 21
        Me.cbOfficeObjects.Text = "Office Objects"
        Me.cbOfficeObjects.UseVisualStyleBackColor = True
        '
        'cbOfficeText
        '
        Me.cbOfficeText.AutoSize = True
        Me.cbOfficeText.Checked = True
        Me.cbOfficeText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbOfficeText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbOfficeText.Location = New System.Drawing.Point(29, 77)
        Me.cbOfficeText.Name = "cbOfficeText"
        Me.cbOfficeText.Size = New System.Drawing.Size(259, 19)
        Me.cbOfficeText.TabIndex = 20
        Me.cbOfficeText.Text = "Office Text (all other MS Office applications)"
        Me.cbOfficeText.UseVisualStyleBackColor = True
        '
        'cbWord
        '
        Me.cbWord.AutoSize = True
        Me.cbWord.Checked = True
        Me.cbWord.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbWord.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbWord.Location = New System.Drawing.Point(29, 27)
        Me.cbWord.Name = "cbWord"
        Me.cbWord.Size = New System.Drawing.Size(80, 19)
        Me.cbWord.TabIndex = 19
        Me.cbWord.Text = "Word Text"
        Me.cbWord.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(178, 15)
        Me.lblTitle.TabIndex = 29
        Me.lblTitle.Text = "Capture the following clip types:"
        '
        'SettingsPage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cbExcel)
        Me.Controls.Add(Me.cbOfficeObjects)
        Me.Controls.Add(Me.cbOfficeText)
        Me.Controls.Add(Me.cbWord)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Name = "SettingsPage"
        Me.Size = New System.Drawing.Size(434, 346)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents cbExcel As System.Windows.Forms.CheckBox
    Friend WithEvents cbOfficeObjects As System.Windows.Forms.CheckBox
    Friend WithEvents cbOfficeText As System.Windows.Forms.CheckBox
    Friend WithEvents cbWord As System.Windows.Forms.CheckBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
End Class
