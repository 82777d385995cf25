Partial Class talroZa
  Inherits System.Windows.Forms.UserControl

  'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  Friend WithEvents Panel_Frame As System.Windows.Forms.Panel
  Friend WithEvents Splitter As System.Windows.Forms.Splitter
  Friend WithEvents Panel_LineNumbers As System.Windows.Forms.Panel
  Friend WithEvents RTF As System.Windows.Forms.RichTextBox
  Friend WithEvents RTF_Temp As System.Windows.Forms.RichTextBox

  ' NOTE: The following procedure is required by the Windows Form Designer
  ' It can be modified using the Windows Form Designer.  
  ' Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.Panel_Frame = New System.Windows.Forms.Panel
    Me.RTF = New System.Windows.Forms.RichTextBox
    Me.Splitter = New System.Windows.Forms.Splitter
    Me.Panel_LineNumbers = New System.Windows.Forms.Panel
    Me.RTF_Temp = New System.Windows.Forms.RichTextBox
    Me.Panel_Frame.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel_Frame
    '
    Me.Panel_Frame.Controls.Add(Me.RTF)
    Me.Panel_Frame.Controls.Add(Me.Splitter)
    Me.Panel_Frame.Controls.Add(Me.Panel_LineNumbers)
    Me.Panel_Frame.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel_Frame.Location = New System.Drawing.Point(0, 0)
    Me.Panel_Frame.Name = "Panel_Frame"
    Me.Panel_Frame.Size = New System.Drawing.Size(150, 150)
    Me.Panel_Frame.TabIndex = 6
    '
    'RTF
    '
    Me.RTF.AcceptsTab = True
    Me.RTF.AutoWordSelection = True
    Me.RTF.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.RTF.Dock = System.Windows.Forms.DockStyle.Fill
    Me.RTF.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RTF.Location = New System.Drawing.Point(34, 0)
    Me.RTF.Name = "RTF"
    Me.RTF.Size = New System.Drawing.Size(116, 150)
    Me.RTF.TabIndex = 0
    Me.RTF.Text = ""
    Me.RTF.WordWrap = False
    '
    'Splitter
    '
    Me.Splitter.BackColor = System.Drawing.SystemColors.AppWorkspace
    Me.Splitter.Location = New System.Drawing.Point(32, 0)
    Me.Splitter.Name = "Splitter"
    Me.Splitter.Size = New System.Drawing.Size(2, 150)
    Me.Splitter.TabIndex = 1
    Me.Splitter.TabStop = False
    '
    'Panel_LineNumbers
    '
    Me.Panel_LineNumbers.BackColor = System.Drawing.Color.Gray
    Me.Panel_LineNumbers.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel_LineNumbers.Font = New System.Drawing.Font("Verdana", 7.0!)
    Me.Panel_LineNumbers.Location = New System.Drawing.Point(0, 0)
    Me.Panel_LineNumbers.Name = "Panel_LineNumbers"
    Me.Panel_LineNumbers.Size = New System.Drawing.Size(32, 150)
    Me.Panel_LineNumbers.TabIndex = 2
    '
    'RTF_Temp
    '
    Me.RTF_Temp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RTF_Temp.Location = New System.Drawing.Point(0, 0)
    Me.RTF_Temp.Name = "RTF_Temp"
    Me.RTF_Temp.Size = New System.Drawing.Size(100, 96)
    Me.RTF_Temp.TabIndex = 7
    Me.RTF_Temp.Text = ""
    Me.RTF_Temp.Visible = False
    '
    'talroZa
    '
    Me.Controls.Add(Me.Panel_Frame)
    Me.Controls.Add(Me.RTF_Temp)
    Me.Name = "talroZa"
    Me.Panel_Frame.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
