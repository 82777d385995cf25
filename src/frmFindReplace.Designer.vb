<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindReplace
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer 'Wird vom Windows Form-Designer benötigt.

    Friend WithEvents Panel_Replace As System.Windows.Forms.Panel
    Friend WithEvents GroupBox_ReplaceDirection As System.Windows.Forms.GroupBox
    Friend WithEvents optReplaceUp As System.Windows.Forms.RadioButton
    Friend WithEvents optReplaceDown As System.Windows.Forms.RadioButton
    Friend WithEvents chkReplaceMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents txtFindWhat As System.Windows.Forms.TextBox
    Friend WithEvents lblFindWhat As System.Windows.Forms.Label
    Friend WithEvents cmdCancelReplace As System.Windows.Forms.Button
    Friend WithEvents cmdReplaceAll As System.Windows.Forms.Button
    Friend WithEvents cmdReplace As System.Windows.Forms.Button
    Friend WithEvents cmdReplaceFind As System.Windows.Forms.Button
    Friend WithEvents Panel_Find As System.Windows.Forms.Panel
    Friend WithEvents cmdFind As System.Windows.Forms.Button
    Friend WithEvents cmdCancelFind As System.Windows.Forms.Button
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents chkFindMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox_FindDirection As System.Windows.Forms.GroupBox
    Friend WithEvents optUp As System.Windows.Forms.RadioButton
    Friend WithEvents optDown As System.Windows.Forms.RadioButton
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel_Find = New System.Windows.Forms.Panel
        Me.GroupBox_FindDirection = New System.Windows.Forms.GroupBox
        Me.optDown = New System.Windows.Forms.RadioButton
        Me.optUp = New System.Windows.Forms.RadioButton
        Me.chkFindMatchCase = New System.Windows.Forms.CheckBox
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.lblFind = New System.Windows.Forms.Label
        Me.cmdCancelFind = New System.Windows.Forms.Button
        Me.cmdFind = New System.Windows.Forms.Button
        Me.Panel_Replace = New System.Windows.Forms.Panel
        Me.GroupBox_ReplaceDirection = New System.Windows.Forms.GroupBox
        Me.optReplaceUp = New System.Windows.Forms.RadioButton
        Me.optReplaceDown = New System.Windows.Forms.RadioButton
        Me.chkReplaceMatchCase = New System.Windows.Forms.CheckBox
        Me.txtReplace = New System.Windows.Forms.TextBox
        Me.lblReplace = New System.Windows.Forms.Label
        Me.txtFindWhat = New System.Windows.Forms.TextBox
        Me.lblFindWhat = New System.Windows.Forms.Label
        Me.cmdCancelReplace = New System.Windows.Forms.Button
        Me.cmdReplaceAll = New System.Windows.Forms.Button
        Me.cmdReplace = New System.Windows.Forms.Button
        Me.cmdReplaceFind = New System.Windows.Forms.Button
        Me.Panel_Find.SuspendLayout()
        Me.GroupBox_FindDirection.SuspendLayout()
        Me.Panel_Replace.SuspendLayout()
        Me.GroupBox_ReplaceDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Find
        '
        Me.Panel_Find.Controls.Add(Me.GroupBox_FindDirection)
        Me.Panel_Find.Controls.Add(Me.chkFindMatchCase)
        Me.Panel_Find.Controls.Add(Me.txtFind)
        Me.Panel_Find.Controls.Add(Me.lblFind)
        Me.Panel_Find.Controls.Add(Me.cmdCancelFind)
        Me.Panel_Find.Controls.Add(Me.cmdFind)
        Me.Panel_Find.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Find.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Find.Name = "Panel_Find"
        Me.Panel_Find.Size = New System.Drawing.Size(362, 134)
        Me.Panel_Find.TabIndex = 0
        '
        'GroupBox_FindDirection
        '
        Me.GroupBox_FindDirection.Controls.Add(Me.optDown)
        Me.GroupBox_FindDirection.Controls.Add(Me.optUp)
        Me.GroupBox_FindDirection.Location = New System.Drawing.Point(111, 40)
        Me.GroupBox_FindDirection.Name = "GroupBox_FindDirection"
        Me.GroupBox_FindDirection.Size = New System.Drawing.Size(153, 48)
        Me.GroupBox_FindDirection.TabIndex = 7
        Me.GroupBox_FindDirection.TabStop = False
        Me.GroupBox_FindDirection.Text = "Richtung"
        '
        'optDown
        '
        Me.optDown.Checked = True
        Me.optDown.Location = New System.Drawing.Point(81, 16)
        Me.optDown.Name = "optDown"
        Me.optDown.Size = New System.Drawing.Size(66, 24)
        Me.optDown.TabIndex = 1
        Me.optDown.TabStop = True
        Me.optDown.Text = "A&bwärts"
        '
        'optUp
        '
        Me.optUp.Location = New System.Drawing.Point(6, 16)
        Me.optUp.Name = "optUp"
        Me.optUp.Size = New System.Drawing.Size(69, 24)
        Me.optUp.TabIndex = 0
        Me.optUp.Text = "A&ufwärts"
        '
        'chkFindMatchCase
        '
        Me.chkFindMatchCase.Location = New System.Drawing.Point(16, 64)
        Me.chkFindMatchCase.Name = "chkFindMatchCase"
        Me.chkFindMatchCase.Size = New System.Drawing.Size(104, 24)
        Me.chkFindMatchCase.TabIndex = 4
        Me.chkFindMatchCase.Text = "An&passen"
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(88, 8)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(176, 20)
        Me.txtFind.TabIndex = 3
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.Location = New System.Drawing.Point(16, 11)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(45, 13)
        Me.lblFind.TabIndex = 2
        Me.lblFind.Text = "Finden: "
        '
        'cmdCancelFind
        '
        Me.cmdCancelFind.Location = New System.Drawing.Point(272, 40)
        Me.cmdCancelFind.Name = "cmdCancelFind"
        Me.cmdCancelFind.Size = New System.Drawing.Size(78, 23)
        Me.cmdCancelFind.TabIndex = 1
        Me.cmdCancelFind.Text = "Abbrechen"
        '
        'cmdFind
        '
        Me.cmdFind.Enabled = False
        Me.cmdFind.Location = New System.Drawing.Point(272, 8)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(78, 23)
        Me.cmdFind.TabIndex = 0
        Me.cmdFind.Text = "&Nächstes"
        '
        'Panel_Replace
        '
        Me.Panel_Replace.Controls.Add(Me.GroupBox_ReplaceDirection)
        Me.Panel_Replace.Controls.Add(Me.chkReplaceMatchCase)
        Me.Panel_Replace.Controls.Add(Me.txtReplace)
        Me.Panel_Replace.Controls.Add(Me.lblReplace)
        Me.Panel_Replace.Controls.Add(Me.txtFindWhat)
        Me.Panel_Replace.Controls.Add(Me.lblFindWhat)
        Me.Panel_Replace.Controls.Add(Me.cmdCancelReplace)
        Me.Panel_Replace.Controls.Add(Me.cmdReplaceAll)
        Me.Panel_Replace.Controls.Add(Me.cmdReplace)
        Me.Panel_Replace.Controls.Add(Me.cmdReplaceFind)
        Me.Panel_Replace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Replace.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Replace.Name = "Panel_Replace"
        Me.Panel_Replace.Size = New System.Drawing.Size(362, 134)
        Me.Panel_Replace.TabIndex = 4
        Me.Panel_Replace.Visible = False
        '
        'GroupBox_ReplaceDirection
        '
        Me.GroupBox_ReplaceDirection.Controls.Add(Me.optReplaceUp)
        Me.GroupBox_ReplaceDirection.Controls.Add(Me.optReplaceDown)
        Me.GroupBox_ReplaceDirection.Location = New System.Drawing.Point(111, 72)
        Me.GroupBox_ReplaceDirection.Name = "GroupBox_ReplaceDirection"
        Me.GroupBox_ReplaceDirection.Size = New System.Drawing.Size(153, 48)
        Me.GroupBox_ReplaceDirection.TabIndex = 12
        Me.GroupBox_ReplaceDirection.TabStop = False
        Me.GroupBox_ReplaceDirection.Text = "Richtung"
        '
        'optReplaceUp
        '
        Me.optReplaceUp.AutoSize = True
        Me.optReplaceUp.Location = New System.Drawing.Point(6, 20)
        Me.optReplaceUp.Name = "optReplaceUp"
        Me.optReplaceUp.Size = New System.Drawing.Size(66, 17)
        Me.optReplaceUp.TabIndex = 2
        Me.optReplaceUp.TabStop = True
        Me.optReplaceUp.Text = "A&ufwärts"
        Me.optReplaceUp.UseVisualStyleBackColor = True
        '
        'optReplaceDown
        '
        Me.optReplaceDown.Checked = True
        Me.optReplaceDown.Location = New System.Drawing.Point(83, 16)
        Me.optReplaceDown.Name = "optReplaceDown"
        Me.optReplaceDown.Size = New System.Drawing.Size(64, 24)
        Me.optReplaceDown.TabIndex = 1
        Me.optReplaceDown.TabStop = True
        Me.optReplaceDown.Text = "A&bwärts"
        '
        'chkReplaceMatchCase
        '
        Me.chkReplaceMatchCase.Location = New System.Drawing.Point(16, 95)
        Me.chkReplaceMatchCase.Name = "chkReplaceMatchCase"
        Me.chkReplaceMatchCase.Size = New System.Drawing.Size(89, 24)
        Me.chkReplaceMatchCase.TabIndex = 7
        Me.chkReplaceMatchCase.Text = "An&passen"
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(94, 37)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(170, 20)
        Me.txtReplace.TabIndex = 6
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(16, 40)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(67, 13)
        Me.lblReplace.TabIndex = 6
        Me.lblReplace.Text = "Er&sätzen mit:"
        '
        'txtFindWhat
        '
        Me.txtFindWhat.Location = New System.Drawing.Point(94, 11)
        Me.txtFindWhat.Name = "txtFindWhat"
        Me.txtFindWhat.Size = New System.Drawing.Size(170, 20)
        Me.txtFindWhat.TabIndex = 5
        '
        'lblFindWhat
        '
        Me.lblFindWhat.AutoSize = True
        Me.lblFindWhat.Location = New System.Drawing.Point(16, 11)
        Me.lblFindWhat.Name = "lblFindWhat"
        Me.lblFindWhat.Size = New System.Drawing.Size(42, 13)
        Me.lblFindWhat.TabIndex = 4
        Me.lblFindWhat.Text = "&Finden:"
        '
        'cmdCancelReplace
        '
        Me.cmdCancelReplace.Location = New System.Drawing.Point(272, 95)
        Me.cmdCancelReplace.Name = "cmdCancelReplace"
        Me.cmdCancelReplace.Size = New System.Drawing.Size(78, 23)
        Me.cmdCancelReplace.TabIndex = 11
        Me.cmdCancelReplace.Text = "Abbrechen"
        '
        'cmdReplaceAll
        '
        Me.cmdReplaceAll.Enabled = False
        Me.cmdReplaceAll.Location = New System.Drawing.Point(272, 66)
        Me.cmdReplaceAll.Name = "cmdReplaceAll"
        Me.cmdReplaceAll.Size = New System.Drawing.Size(78, 23)
        Me.cmdReplaceAll.TabIndex = 10
        Me.cmdReplaceAll.Text = "&Alle ersätzen"
        '
        'cmdReplace
        '
        Me.cmdReplace.Enabled = False
        Me.cmdReplace.Location = New System.Drawing.Point(272, 37)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(78, 23)
        Me.cmdReplace.TabIndex = 9
        Me.cmdReplace.Text = "&Ersätzen"
        '
        'cmdReplaceFind
        '
        Me.cmdReplaceFind.Enabled = False
        Me.cmdReplaceFind.Location = New System.Drawing.Point(272, 8)
        Me.cmdReplaceFind.Name = "cmdReplaceFind"
        Me.cmdReplaceFind.Size = New System.Drawing.Size(78, 23)
        Me.cmdReplaceFind.TabIndex = 8
        Me.cmdReplaceFind.Text = "&Nächstes"
        '
        'frmFindReplace
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 134)
        Me.Controls.Add(Me.Panel_Replace)
        Me.Controls.Add(Me.Panel_Find)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFindReplace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Finden"
        Me.Panel_Find.ResumeLayout(False)
        Me.Panel_Find.PerformLayout()
        Me.GroupBox_FindDirection.ResumeLayout(False)
        Me.Panel_Replace.ResumeLayout(False)
        Me.Panel_Replace.PerformLayout()
        Me.GroupBox_ReplaceDirection.ResumeLayout(False)
        Me.GroupBox_ReplaceDirection.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
