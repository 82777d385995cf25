' Wraps a rich text box (RTF) in a user control with a line-number sidebar, syntax coloring, a
' one-level undo snapshot, HTML export and find/replace. A keystroke first reaches RTF_KeyDown,
' which clears PasteFlag and UndoFlag, sets one of them for Ctrl+V or Ctrl+Z, marks the text as
' modified and, for keys without Ctrl, stores the current RTF markup in UndoHistory. RTF_KeyUp
' then moves the previous caret from CurrentPosition into StartPosition and does one of three
' things: restores the snapshot, recolors the range between the two positions through
' ParsePastedText, or recolors only the caret's line through ParseText. ParseText colors a copy of
' the line in the hidden box RTF_Temp and then copies those colors back run by run. Every redraw
' is wrapped in LockUpdate calls, which count nested locks. The line helpers pass the inner box to
' modRTF_Net.
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors

''' <summary>
''' Events from the frame panel, splitter, sidebar and inner box are raised again as the control's
''' own events through the matching On... methods, so a host that handles them on the control sees
''' them wherever the pointer or focus is.
''' </summary>
Public Class talroZa

  Public Sub New()
    MyBase.New()

    'Dieser Aufruf ist für den Windows Forms Designer erforderlich.
    InitializeComponent()

    ' Set control styles to improve painting speed and reduce flickering
    SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or _
             ControlStyles.DoubleBuffer Or ControlStyles.ResizeRedraw, True)
  End Sub

#Region " Textbox Events "

  ''' <summary>
  ''' Each sidebar redraw is placed between LockUpdate(True) and LockUpdate(False). When the False
  ''' call releases the last lock, it also resumes layout and invalidates RTF, so the text and the
  ''' numbers repaint together.
  ''' </summary>
  Private Sub RTF_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.VScroll
    ' Redraw line numbers if vertical scrollbar on Textbox was used
    If m_Sidebar_ShowLineNumbers Then
      LockUpdate(True)
      Me.Panel_LineNumbers.Invalidate()
      LockUpdate(False)
    End If
  End Sub

  Private Sub RTF_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.SelectionChanged
    ' Redraw line numbers when first visible line changes
    Dim VisibleLine As Integer = FirstVisibleLine()
    ' RTF_FirstVisibleLine caches the last first-visible line. The sidebar is repainted only when
    ' that value changes, so moving the caret within the same view does not redraw the numbers.
    If RTF_FirstVisibleLine <> VisibleLine Then
      RTF_FirstVisibleLine = VisibleLine
      If m_Sidebar_ShowLineNumbers Then
        LockUpdate(True)
        Me.Panel_LineNumbers.Invalidate()
        LockUpdate(False)
      End If
    End If
  End Sub

  Private Sub RTF_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.Resize
    ' Redraw line numbers if textbox is resized
    If m_Sidebar_ShowLineNumbers Then
      LockUpdate(True)
      Me.Panel_LineNumbers.Invalidate()
      LockUpdate(False)
    End If
    ' Raises the inner box's Resize as the control's own Resize event.
    Me.OnResize(e)
  End Sub

  Private Sub RTF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RTF.KeyDown
    ' Redraw line numbers if return or backspace is pressed
    Dim KeyPressed As Boolean = False
    ' Both flags are cleared on every key down, so a flag set by an earlier Ctrl+V or Ctrl+Z
    ' cannot steer the KeyUp of this key.
    PasteFlag = False
    UndoFlag = False
    ' In the Ctrl branch, only A, X, V and Z are handled; any other Ctrl combination leaves
    ' Modified unchanged. No undo snapshot is taken in this branch, so Ctrl+Z restores the text
    ' from the last plain key.
    If e.Control = True Then
      Select Case e.KeyCode
        Case Keys.A
          ' Selecting all does not change the text, so Modified keeps its value.
          RTF.Modified = RTF.Modified
        Case Keys.X
          RTF.Modified = True
          KeyPressed = True
        Case Keys.V
          PasteFlag = True
          ' The box pastes at the caret before KeyUp, so the recolored range starts here.
          CurrentPosition = RTF.SelectionStart
          RTF.Modified = True
          KeyPressed = True
        Case Keys.Z
          UndoFlag = True
          RTF.Modified = True
          KeyPressed = True
      End Select
    Else
      Select Case e.KeyCode
        ' Every key in this list leaves Modified as it was, and any key not listed sets it. This
        ' lets navigation, modifier and function keys pass through KeyUp without a recolor.
        Case Keys.Alt, Keys.Apps, Keys.Attn, Keys.BrowserBack, Keys.BrowserFavorites, Keys.BrowserForward, Keys.BrowserHome, Keys.BrowserRefresh, Keys.BrowserSearch, Keys.BrowserStop, Keys.Cancel, Keys.Capital, Keys.CapsLock, Keys.Clear, Keys.Control, Keys.ControlKey, Keys.Crsel, Keys.D0, Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9, Keys.Down, Keys.End, Keys.EraseEof, Keys.Escape, Keys.Execute, Keys.Exsel, Keys.F1, Keys.F10, Keys.F11, Keys.F12, Keys.F13, Keys.F14, Keys.F15, Keys.F16, Keys.F17, Keys.F18, Keys.F19, Keys.F2, Keys.F20, Keys.F21, Keys.F22, Keys.F23, Keys.F24, Keys.F3, Keys.F4, Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9, Keys.FinalMode, Keys.KanaMode, Keys.HangulMode, Keys.HanjaMode, Keys.Help, Keys.Home, Keys.IMEAccept, Keys.IMEConvert, Keys.IMEModeChange, Keys.IMENonconvert, Keys.Insert, Keys.JunjaMode, Keys.KeyCode, Keys.LaunchApplication1, Keys.LaunchApplication2, Keys.LaunchMail, Keys.LButton, Keys.LControlKey, Keys.Left, Keys.LMenu, Keys.LShiftKey, Keys.LWin, Keys.MButton, Keys.MediaNextTrack, Keys.MediaPlayPause, Keys.MediaPreviousTrack, Keys.MediaStop, Keys.Menu, Keys.Modifiers, Keys.Next, Keys.NoName, Keys.None, Keys.NumLock, Keys.Pa1, Keys.Prior, Keys.Pause, Keys.Play, Keys.Print, Keys.Snapshot, Keys.ProcessKey, Keys.RButton, Keys.RControlKey, Keys.Right, Keys.RMenu, Keys.RShiftKey, Keys.RWin, Keys.Scroll, Keys.Select, Keys.SelectMedia, Keys.Shift, Keys.ShiftKey, Keys.Up, Keys.VolumeDown, Keys.VolumeMute, Keys.VolumeUp, Keys.XButton1, Keys.XButton2, Keys.Zoom
          RTF.Modified = RTF.Modified
        Case Else
          RTF.Modified = True
      End Select
      ' At KeyDown the box has not yet applied the key, so the snapshot holds the text from before
      ' this keystroke. Each plain key down overwrites it, so Undo can go back only one key.
      UndoHistory = RTF.Rtf
      UndoHistoryPosition = RTF.SelectionStart
    End If
    If m_Sidebar_ShowLineNumbers Then
      ' Delete, Backspace and Enter can change the number of lines. KeyPressed adds Ctrl+X, Ctrl+V
      ' and Ctrl+Z, which can do the same.
      If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Or e.KeyCode = Keys.Enter Or KeyPressed = True Then
        LockUpdate(True)
        Me.Panel_LineNumbers.Invalidate()
        LockUpdate(False)
      End If
    End If
    ' Raises the key as the control's own KeyDown, after the flags and the snapshot are set.
    Me.OnKeyDown(e)
  End Sub

  Private Sub RTF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RTF.KeyPress
    Me.OnKeyPress(e)
  End Sub

  Private Sub RTF_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RTF.KeyUp
    ' StartPosition keeps the caret from the previous key up (from the key down for Ctrl+V) and
    ' CurrentPosition takes the new one. ParsePastedText recolors the lines between these two.
    StartPosition = CurrentPosition
    CurrentPosition = RTF.SelectionStart
    ' A key is handled here only if coloring is on and the text was marked modified. ParseText
    ' sets Modified back to False, so a later key that changes nothing skips all of this.
    If m_TextEditor_ColorCode Then
      If RTF.Modified Then
        If Not UndoFlag Then
          If Not PasteFlag Then
            ' LineText reads the caret's line, and ParseText writes colors back to that same line,
            ' so the caret must not move before this call.
            ParseText(LineText())
            ' ParseText leaves the caret at the end of the line. Setting it back to
            ' CurrentPosition and resetting the insertion color keeps the next typed character
            ' from taking the color of a keyword or comment.
            RTF.SelectionStart = CurrentPosition
            RTF.SelectionColor = m_TextEditor_NormalTextColor
          Else
            ' The recolor happens only when the clipboard holds no image, file or other non-text
            ' format. PasteFlag is cleared either way, so the next KeyUp takes the single-line
            ' path.
            If IsPastedText() Then ParsePastedText(False)
            PasteFlag = False
          End If
        Else
          ' Ctrl+Z restores the snapshot from the last plain key down instead of using the box's
          ' own undo.
          Undo()
        End If
      End If
    End If
    Me.OnKeyUp(e)
  End Sub

  Private Sub RTF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.TextChanged
    ' This runs only after the host sets TextEditor_FileDraged. It then repeats the KeyUp logic
    ' once for the dropped text.
    If m_TextEditor_FileDraged Then
      StartPosition = CurrentPosition
      CurrentPosition = RTF.SelectionStart
      If m_TextEditor_ColorCode Then
        If RTF.Modified Then
          If Not UndoFlag Then
            If Not PasteFlag Then
              ParseText(LineText())
              RTF.SelectionStart = CurrentPosition
              RTF.SelectionColor = m_TextEditor_NormalTextColor
            Else
              If IsPastedText() Then ParsePastedText(False)
              PasteFlag = False
            End If
          Else
            Undo()
          End If
        End If
      End If
      ' The flag is used once. Later text changes fall through to OnTextChanged without any
      ' recolor.
      m_TextEditor_FileDraged = False
    End If
    Me.OnTextChanged(e)
  End Sub

  ' Repaint Linenumber displayer
  Private Sub Panel_LineNumbers_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_LineNumbers.Paint
    ' Numbering starts at the line now at the top of the box, so the numbers scroll with the text.
    If m_Sidebar_ShowLineNumbers Then DrawLineNumber(e.Graphics, FirstVisibleLine())
  End Sub

  ' Focus Events
  Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
    ' Focusing the control passes focus straight to the inner box, so typing goes to the editor.
    RTF.Focus()
  End Sub

  ''' <summary>
  ''' This handler and the ones below raise mouse events from the frame, splitter, sidebar and inner
  ''' box as the control's own mouse events.
  ''' </summary>
  Private Sub Panel_Frame_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Frame.MouseEnter
    Me.OnMouseEnter(e)
  End Sub

  Private Sub Panel_Frame_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Frame.MouseLeave
    Me.OnMouseLeave(e)
  End Sub

  Private Sub Panel_Frame_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Frame.MouseMove
    Me.OnMouseMove(e)
  End Sub

  Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
    Me.OnMouseMove(e)
  End Sub

  Private Sub Panel_LineNumbers_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_LineNumbers.MouseEnter
    Me.OnMouseEnter(e)
  End Sub

  Private Sub Panel_LineNumbers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_LineNumbers.MouseMove
    Me.OnMouseMove(e)
  End Sub

  Private Sub Panel_LineNumbers_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_LineNumbers.MouseLeave
    Me.OnMouseLeave(e)
  End Sub

  Private Sub RTF_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.MouseEnter
    Me.OnMouseEnter(e)
  End Sub

  Private Sub RTF_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTF.MouseLeave
    Me.OnMouseLeave(e)
  End Sub

  Private Sub RTF_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTF.MouseMove
    Me.OnMouseMove(e)
  End Sub

  ''' <summary>
  ''' RTF.MouseDown is also handled by ContextMenu_Show, which opens or closes the context menu.
  ''' </summary>
  Private Sub RTF_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTF.MouseDown
    Me.OnMouseDown(e)
  End Sub

  Private Sub Panel_Frame_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Frame.MouseDown
    Me.OnMouseDown(e)
  End Sub

  Private Sub Panel_Frame_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Frame.MouseUp
    Me.OnMouseUp(e)
  End Sub

  Private Sub Panel_LineNumbers_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_LineNumbers.MouseDown
    Me.OnMouseDown(e)
  End Sub

  Private Sub Panel_LineNumbers_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_LineNumbers.MouseUp
    Me.OnMouseUp(e)
  End Sub

  Private Sub RTF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTF.MouseUp
    Me.OnMouseUp(e)
  End Sub

  ' OpenURL on clicking
  Private Sub RTF_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RTF.LinkClicked
    ' Runs only when TextEditor_OpenURL is on. The link text is handed to Process.Start, which
    ' opens it with the system's default handler. Links are raised only for text the box detected
    ' as a URL, which requires TextEditor_DetectUrls.
    If m_TextEditor_OpenURL Then Process.Start(e.LinkText)
  End Sub

#End Region

#Region " Variables & Properties "

  ''' <summary>
  ''' The first visible line seen at the last selection change, compared in RTF_SelectionChanged.
  ''' </summary>
  Private RTF_FirstVisibleLine As Integer

  ' RegExp
  Private RegexKeywordList As String
  ' Location after Parsing
  Private CurrentPosition As Integer
  ' Location before Parsing
  Private StartPosition As Integer
  ' Text pasted with ctrl-V
  Private PasteFlag As Boolean
  ' Text Undone with ctrl-z
  Private UndoFlag As Boolean

  '---- Used by the UndoHistory operation, replaces the
  'default Undo capability with one level of its own.
  '----
  Private UndoHistory As String
  ''' <summary>
  ''' Caret position stored with the snapshot. Undo sets it to -1 once the snapshot has been used.
  ''' </summary>
  Private UndoHistoryPosition As Integer

  Private RedoFlag As Boolean
  Private RedoHistory As String
  Private RedoHistoryPosition As Integer

#Region " Line Numbers Sidebar"
  ''' <summary>
  ''' Backing fields of the sidebar. They are pushed to the panel, splitter and brush only through
  ''' the property setters below.
  ''' </summary>
  Private m_Sidebar_ShowLineNumbers As Boolean = True
  Private m_Sidebar_BackGroundColor As System.Drawing.Color = System.Drawing.Color.Gray
  Private m_Sidebar_ForeColor As System.Drawing.Color = System.Drawing.Color.White
  ''' <summary>
  ''' DrawLineNumber paints with this brush, not with the panel's ForeColor, so Sidebar_ForeColor
  ''' must update both.
  ''' </summary>
  Private m_Sidebar_Brush As New SolidBrush(System.Drawing.Color.White)
  Private m_Sidebar_Font As Font = New Font("Verdana", 7)

  <System.ComponentModel.Category("Line Numbering Sidebar"), _
  System.ComponentModel.Description("Gets and sets the visibility of the line number sidebar.")> _
  Public Property Sidebar_ShowLineNumbers() As Boolean
    Get
      Return m_Sidebar_ShowLineNumbers
    End Get
    Set(ByVal Value As Boolean)
      ' Hiding the sidebar also hides the splitter, and all redraws of line numbers are skipped
      ' while this is False.
      m_Sidebar_ShowLineNumbers = Value
      If m_Sidebar_ShowLineNumbers = True Then
        Me.Panel_LineNumbers.Visible = True
        Me.Splitter.Visible = True
      Else
        Me.Panel_LineNumbers.Visible = False
        Me.Splitter.Visible = False
      End If
    End Set
  End Property

  <System.ComponentModel.Category("Line Numbering Sidebar"), _
  System.ComponentModel.Description("Gets and sets the background color of the line number sidebar.")> _
  Public Property Sidebar_BackgroundColor() As System.Drawing.Color
    Get
      Return m_Sidebar_BackGroundColor
    End Get

    Set(ByVal Value As System.Drawing.Color)
      m_Sidebar_BackGroundColor = Value
      Me.Panel_LineNumbers.BackColor = m_Sidebar_BackGroundColor
      ' The splitter gets the same color, so it looks like part of the sidebar.
      Me.Splitter.BackColor = m_Sidebar_BackGroundColor
    End Set
  End Property

  <System.ComponentModel.Category("Line Numbering Sidebar"), _
   System.ComponentModel.Description("Gets and sets the font color of the line number sidebar.")> _
   Public Property Sidebar_ForeColor() As System.Drawing.Color
    Get
      Return m_Sidebar_ForeColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_Sidebar_ForeColor = Value
      Me.Panel_LineNumbers.ForeColor = m_Sidebar_ForeColor
      ' The brush is what DrawLineNumber draws with, so its color must follow the property.
      m_Sidebar_Brush.Color = m_Sidebar_ForeColor
    End Set
  End Property

  <System.ComponentModel.Category("Line Numbering Sidebar"), _
     System.ComponentModel.Description("Gets and sets the font of the line number sidebar.")> _
  Public Property Sidebar_Font() As Font
    Get
      Return m_Sidebar_Font
    End Get
    Set(ByVal Value As Font)
      m_Sidebar_Font = Value
      ' DrawLineNumber takes its font from the panel, so the change shows on the next repaint. Row
      ' height still follows the editor font (RTF.Font.Height), not this font.
      Me.Panel_LineNumbers.Font = m_Sidebar_Font
    End Set
  End Property
#End Region

#Region " Text Editor"

  ' Color for normal text
  Private m_TextEditor_NormalTextColor As System.Drawing.Color = System.Drawing.Color.Black

  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for regular text.")> _
  Public Property TextEditor_NormalTextColor() As System.Drawing.Color
    Get
      Return m_TextEditor_NormalTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_TextEditor_NormalTextColor = Value
      Me.RTF.ForeColor = m_TextEditor_NormalTextColor
      ' RTF_Temp gets the color too. Characters that ParseText leaves uncolored in the copy keep
      ' that box's default color, and that color is copied back into the editor.
      Me.RTF_Temp.ForeColor = m_TextEditor_NormalTextColor
    End Set
  End Property

  ' Color for keywords
  Private m_TextEditor_KeywordTextColor As System.Drawing.Color = System.Drawing.Color.Blue
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for keywords.")> _
  Public Property TextEditor_KeywordTextColor() As System.Drawing.Color
    Get
      Return m_TextEditor_KeywordTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      ' This and the other color setters only store the value. Text that is already colored keeps
      ' the old colors until its lines are parsed again, for example by RecolorCode.
      m_TextEditor_KeywordTextColor = Value
    End Set
  End Property

  ' Color for comments
  Private m_TextEditor_CommentTextColor As System.Drawing.Color = System.Drawing.Color.Green
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for comments.")> _
  Public Property TextEditor_CommentTextColor() As System.Drawing.Color
    Get
      Return m_TextEditor_CommentTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_TextEditor_CommentTextColor = Value
    End Set
  End Property

  ' Font for text
  Private m_TextEditor_Font As System.Drawing.Font = New System.Drawing.Font("Verdana", 8.0!)
  <System.ComponentModel.Category("Text Editor"), _
   System.ComponentModel.Description("Gets and sets the font of the text editor.")> _
   Public Property TextEditor_Font() As Font
    Get
      Return m_TextEditor_Font
    End Get
    Set(ByVal Value As Font)
      m_TextEditor_Font = Value
      Me.RTF.Font = m_TextEditor_Font
      ' The hidden copy box gets the same font as the editor.
      Me.RTF_Temp.Font = m_TextEditor_Font
    End Set
  End Property

  ''' <summary>
  ''' Replaces the control's ContextMenu with the inner box's menu, so a menu assigned to the
  ''' control appears over the text.
  ''' </summary>
  Public Overrides Property ContextMenu() As ContextMenu
    Get
      Return RTF.ContextMenu
    End Get
    Set(ByVal Value As ContextMenu)
      RTF.ContextMenu = Value
    End Set
  End Property

  ' Border Style of Text Editor
  <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("Gets and sets the border style of the text editor.")> _
    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
    Get
      ' The border belongs to the outer frame panel, not to the inner box.
      Return Me.Panel_Frame.BorderStyle
    End Get
    Set(ByVal Value As System.Windows.Forms.BorderStyle)
      Me.Panel_Frame.BorderStyle = Value
    End Set
  End Property

  ' Keyword list
  Private m_TextEditor_KeywordList As String = ""
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the keyword list.")> _
  Public Property TextEditor_KeywordList() As String
    Get
      Return m_TextEditor_KeywordList
    End Get
    Set(ByVal Value As String)
      m_TextEditor_KeywordList = Value
      ' The keyword list is turned into a regex alternation. For example, "if;then;else" with
      ' delimiter ";" becomes "if|then|else", and ParseText uses it as \b(if|then|else)\s*\b. The
      ' delimiter must be set before the list, because changing it later does not rebuild
      ' RegexKeywordList.
      RegexKeywordList = Replace(m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, "|")
    End Set
  End Property

  ' Delimiter for keyword list
  Private m_TextEditor_KeywordDelimiter As String = ""
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the delimiter for the keyword list.")> _
  Public Property TextEditor_KeywordDelimiter() As String
    Get
      Return m_TextEditor_KeywordDelimiter
    End Get
    Set(ByVal Value As String)
      ' Storing the delimiter alone does not rebuild RegexKeywordList; the list must be set again
      ' for the change to apply.
      m_TextEditor_KeywordDelimiter = Value
    End Set
  End Property

  ' Character(s) indicating single line comments
  Private m_TextEditor_CommentCharacter As String = ""
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the character used signify a single line comment.")> _
  Public Property TextEditor_CommentCharacter() As String
    Get
      Return m_TextEditor_CommentCharacter
    End Get
    Set(ByVal Value As String)
      ' ParseText colors text from this marker to the end of the line. An empty marker means
      ' single-line comments are not colored.
      m_TextEditor_CommentCharacter = Value
    End Set
  End Property

  ' Indicates if code should be colored
  Private m_TextEditor_ColorCode As Boolean = True
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the if code should be colored.")> _
  Public Property TextEditor_ColorCode() As Boolean
    Get
      Return m_TextEditor_ColorCode
    End Get
    Set(ByVal Value As Boolean)
      ' KeyUp, TextChanged, Paste, AppendText and RecolorCode check this flag. Turning it off
      ' leaves the colors already present unchanged.
      m_TextEditor_ColorCode = Value
    End Set
  End Property

  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets if URLs should be automatically formated.")> _
  Public Property TextEditor_DetectUrls() As Boolean
    Get
      Return RTF.DetectUrls
    End Get
    Set(ByVal Value As Boolean)
      ' Forwarded to the inner box. LinkClicked only fires for URLs it detects.
      RTF.DetectUrls = Value
    End Set
  End Property

  ''' <summary>
  ''' The control's Text is the inner box's plain text. Setting it neither takes an undo snapshot
  ''' nor recolors the text.
  ''' </summary>
  Public Overrides Property Text() As String
    Get
      Return RTF.Text
    End Get
    Set(ByVal Value As String)
      RTF.Text = Value
    End Set
  End Property

  ''' <summary>
  ''' Replaces the whole content with RTF markup. There is no getter, and no undo snapshot or
  ''' recolor happens.
  ''' </summary>
  Public WriteOnly Property SetRTF() As String
    Set(ByVal Value As String)
      RTF.Rtf = Value
    End Set
  End Property

  Private m_TextEditor_OpenURL As Boolean = False
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets if URLs are opened on clicking.")> _
  Public Property TextEditor_OpenURL() As Boolean
    Get
      Return m_TextEditor_OpenURL
    End Get
    Set(ByVal Value As Boolean)
      m_TextEditor_OpenURL = Value
    End Set
  End Property

  ' Color for operators and operands
  Private m_TextEditor_OperandsTextColor As System.Drawing.Color = System.Drawing.Color.SteelBlue
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for operators & operands.")> _
  Public Property TextEditor_OperatorsOperandsTextColor() As System.Drawing.Color
    Get
      Return m_TextEditor_OperandsTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_TextEditor_OperandsTextColor = Value
    End Set
  End Property

  ' Color for numbers
  Private m_TextEditor_NumbersTextColor As System.Drawing.Color = System.Drawing.Color.Red
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for numbers.")> _
  Public Property TextEditor_NumbersTextColor() As System.Drawing.Color
    Get
      Return m_TextEditor_NumbersTextColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_TextEditor_NumbersTextColor = Value
    End Set
  End Property

  ' If a file is onto the control
  Private m_TextEditor_FileDraged As Boolean = False
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets if an file is Draged onto the control.")> _
  Public Property TextEditor_FileDraged() As Boolean
    Get
      Return m_TextEditor_FileDraged
    End Get
    Set(ByVal Value As Boolean)
      ' A one-time flag that RTF_TextChanged reads and clears.
      m_TextEditor_FileDraged = Value
    End Set
  End Property

  Private m_TextEditor_AboutControl As String = "(read description)"
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("This Control has been created by Bradatro Lanvovo and edited by !Obvivan!. All copyright by Bradatro Lanvovo.")> _
  Public ReadOnly Property About() As String
    Get
      Return m_TextEditor_AboutControl
    End Get
  End Property

  Private m_TextEditor_ContextMenu As ContextMenuStrip
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets & Sets the editors contextmenu.")> _
  Public Property TextEditor_ContextMenu() As ContextMenuStrip
    Get
      Return m_TextEditor_ContextMenu
    End Get
    Set(ByVal Value As ContextMenuStrip)
      m_TextEditor_ContextMenu = Value
      ' The menu is kept in the field and also given to the inner box. ContextMenu_Show positions
      ' the field's menu but shows the box's menu.
      RTF.ContextMenuStrip = Value
    End Set
  End Property

  ' Color for strings
  Private m_TextEditor_StringColor As System.Drawing.Color = System.Drawing.Color.LimeGreen
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets the font color of the text editor for strings.")> _
  Public Property TextEditor_StringColor() As System.Drawing.Color
    Get
      Return m_TextEditor_StringColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      m_TextEditor_StringColor = Value
    End Set
  End Property

  ' ReadOnly Property
  Private m_TextEditor_ReadOnly As Boolean = False
  <System.ComponentModel.Category("Text Editor"), _
    System.ComponentModel.Description("Gets and sets if the control is readonly.")> _
  Public Property TextEditor_ReadOnly() As Boolean
    Get
      Return m_TextEditor_ReadOnly
    End Get
    Set(ByVal Value As Boolean)
      m_TextEditor_ReadOnly = Value
      ' Only the inner box is made read-only. The public edit methods below call the box directly.
      If m_TextEditor_ReadOnly = False Then
        RTF.ReadOnly = False
      Else
        RTF.ReadOnly = True
      End If
    End Set
  End Property

#End Region

#Region " Find / Replace Dialog"
  Private FindStartPosition As Integer  'Used to track where in a document to look
  Private SearchText As String          'Used to keep track of what to search for
#End Region

#End Region

#Region " Public Methods "

  Public Sub LoadFile(ByVal Path As String)
    ' Clearing UndoHistory makes Undo do nothing until a new snapshot is taken. The loaded text is
    ' not recolored; RecolorCode does that.
    RTF.LoadFile(Path)
    UndoHistory = Nothing
  End Sub

  Public Sub LoadFile(ByVal Path As String, ByVal FileType As System.Windows.Forms.RichTextBoxStreamType)
    RTF.LoadFile(Path, FileType)
    UndoHistory = Nothing
  End Sub

  Public Sub LoadFile(ByVal Data As System.IO.Stream, ByVal FileType As System.Windows.Forms.RichTextBoxStreamType)
    RTF.LoadFile(Data, FileType)
    UndoHistory = Nothing
  End Sub

  Public Sub SaveFile(ByVal Path As String)
    ' Writes the inner box's content as it stands, with its current colors.
    RTF.SaveFile(Path)
  End Sub

  Public Sub SaveFile(ByVal Path As String, ByVal FileType As System.Windows.Forms.RichTextBoxStreamType)
    RTF.SaveFile(Path, FileType)
  End Sub

  Public Sub SaveFile(ByVal Data As System.IO.Stream, ByVal FileType As System.Windows.Forms.RichTextBoxStreamType)
    RTF.SaveFile(Data, FileType)
  End Sub

  Public Function ConvertToHTML() As String
    ' Only the plain text is copied into RTF_Temp. The export colors that copy with the current
    ' keyword list, comment marker and colors, so the editor's own coloring is not what gets
    ' exported.
    RTF_Temp.Clear()
    RTF_Temp.Text = RTF.Text
    ' This overload asks for header, footer and coloring all turned on.
    ConvertToHTML = GetExportCode(True, True, True, RTF_Temp, m_TextEditor_KeywordTextColor, m_TextEditor_CommentTextColor, m_TextEditor_NormalTextColor, m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, m_TextEditor_CommentCharacter, m_TextEditor_Font)
  End Function

  Public Function ConvertToHTML(ByVal IncludeHeader As Boolean, ByVal IncludeFooter As Boolean, ByVal ColorCode As Boolean) As String
    RTF_Temp.Clear()
    RTF_Temp.Text = RTF.Text
    ConvertToHTML = GetExportCode(IncludeHeader, IncludeFooter, ColorCode, RTF_Temp, m_TextEditor_KeywordTextColor, m_TextEditor_CommentTextColor, m_TextEditor_NormalTextColor, m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, m_TextEditor_CommentCharacter, m_TextEditor_Font)
  End Function

  ''' <summary>
  ''' Writes the export to Path through ExportCode with coloring on. The two-argument overload lets
  ''' the caller choose whether to color.
  ''' </summary>
  Public Sub ExportToHtml(ByVal Path As String)
    RTF_Temp.Clear()
    RTF_Temp.Text = RTF.Text
    ExportCode(Path, True, RTF_Temp, m_TextEditor_KeywordTextColor, m_TextEditor_CommentTextColor, m_TextEditor_NormalTextColor, m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, m_TextEditor_CommentCharacter, m_TextEditor_Font)
  End Sub

  Public Sub ExportToHtml(ByVal Path As String, ByVal ColorCode As Boolean)
    RTF_Temp.Clear()
    RTF_Temp.Text = RTF.Text
    ExportCode(Path, ColorCode, RTF_Temp, m_TextEditor_KeywordTextColor, m_TextEditor_CommentTextColor, m_TextEditor_NormalTextColor, m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, m_TextEditor_CommentCharacter, m_TextEditor_Font)
  End Sub

  Public Sub Paste()
    ' The snapshot is taken before the paste, so Undo removes the whole pasted block.
    UndoHistory = RTF.Rtf
    UndoHistoryPosition = RTF.SelectionStart
    ' ParsePastedText recolors from here, where the paste begins.
    CurrentPosition = RTF.SelectionStart
    ' When the clipboard also holds HTML, only its text format is pasted, so no HTML formatting
    ' comes into the editor.
    If Clipboard.GetDataObject.GetDataPresent(DataFormats.Html, False) Then
      RTF.Paste(DataFormats.GetFormat(DataFormats.Text))
    Else
      RTF.Paste()
    End If
    If m_TextEditor_ColorCode Then
      ' ParsePastedText(True) takes the paste start from CurrentPosition and the paste end from
      ' the caret, then recolors each line in between.
      If IsPastedText() Then ParsePastedText(True)
    End If
    PasteFlag = False
  End Sub

  ''' <summary>
  ''' Same as Paste(), but in the format the caller gives and without the HTML check.
  ''' </summary>
  Public Sub Paste(ByVal clipFormat As System.Windows.Forms.DataFormats.Format)
    UndoHistory = RTF.Rtf
    UndoHistoryPosition = RTF.SelectionStart
    CurrentPosition = RTF.SelectionStart
    RTF.Paste(clipFormat)
    If m_TextEditor_ColorCode Then
      If IsPastedText() Then ParsePastedText(True)
    End If
    PasteFlag = False
  End Sub

  Public Sub Undo()
    ' UndoHistoryPosition is set to -1 after use, so a second Undo does nothing until a new
    ' snapshot is taken; nor does one before the first snapshot or after LoadFile cleared it.
    If UndoHistoryPosition <> -1 And UndoHistory IsNot Nothing Then
      RTF.Rtf = UndoHistory
      ' The caret goes back to where it was when the snapshot was taken.
      RTF.SelectionStart = UndoHistoryPosition
      If m_Sidebar_ShowLineNumbers Then
        LockUpdate(True)
        Me.Panel_LineNumbers.Invalidate()
        LockUpdate(False)
      End If
      ' UndoFlag is cleared so the Ctrl+Z that led here does not run Undo again on a later key.
      UndoFlag = False
      UndoHistoryPosition = -1
    End If
  End Sub

  ''' <summary>
  ''' rtfRedo and rtfUndo use the inner box's own undo buffer, which is separate from the
  ''' UndoHistory snapshot used by Undo.
  ''' </summary>
  <System.ComponentModel.Description("Replie Last Undone Operation Based On rtf")> _
  Public Sub rtfRedo()

    Call RTF.Redo()
    RTF.Redo()
  End Sub

  <System.ComponentModel.Description("Undo Last Operation Based On rtf")> _
  Sub rtfUndo()
    Call RTF.Undo() : RTF.Undo()
  End Sub

  Public Sub Copy()
    ' Copying changes no text, so no snapshot or redraw is needed.
    RTF.Copy()
  End Sub

  Public Sub Cut()
    ' The snapshot lets Undo bring back the cut text. The cut leaves the remaining colors as they
    ' are; only the line numbers are redrawn.
    UndoHistory = RTF.Rtf
    UndoHistoryPosition = RTF.SelectionStart
    RTF.Cut()
    If m_Sidebar_ShowLineNumbers Then
      LockUpdate(True)
      Me.Panel_LineNumbers.Invalidate()
      LockUpdate(False)
    End If
  End Sub

  Public Sub SelectAll()
    RTF.SelectAll()
  End Sub

  Public Sub SelectText(ByVal start As Integer, ByVal length As Integer)
    ' Selects by zero-based character index and length in the inner box.
    RTF.Select(start, length)
  End Sub

  Public Sub AppendText(ByVal text As String)
    UndoHistory = RTF.Rtf
    UndoHistoryPosition = RTF.SelectionStart
    ' The old text length marks where the appended text will begin. ParsePastedText(True) then
    ' recolors from that line to the caret's line.
    CurrentPosition = RTF.TextLength
    RTF.AppendText(text)
    If m_TextEditor_ColorCode Then
      ParsePastedText(True)
    End If
  End Sub

  Public Sub Clear()
    ' The snapshot lets Undo bring back the whole cleared text.
    UndoHistory = RTF.Rtf
    UndoHistoryPosition = RTF.SelectionStart
    RTF.Clear()
    If m_Sidebar_ShowLineNumbers Then
      LockUpdate(True)
      Me.Panel_LineNumbers.Invalidate()
      LockUpdate(False)
    End If
  End Sub

  Public Function Find(ByVal TextToFind As String) As Integer
    ' The Find overloads return the box's result: the index of the match, or -1 when there is
    ' none.
    Find = RTF.Find(TextToFind)
  End Function

  Public Function Find(ByVal TextToFind As String, ByVal Options As System.Windows.Forms.RichTextBoxFinds) As Integer
    Find = RTF.Find(TextToFind, Options)
  End Function

  Public Function Find(ByVal TextToFind As String, ByVal StartPosition As Integer, ByVal Options As System.Windows.Forms.RichTextBoxFinds) As Integer
    Find = RTF.Find(TextToFind, StartPosition, Options)
  End Function

  Public Function Find(ByVal TextToFind As String, ByVal StartPosition As Integer, ByVal EndPosition As Integer, ByVal Options As System.Windows.Forms.RichTextBoxFinds) As Integer
    Find = RTF.Find(TextToFind, StartPosition, EndPosition, Options)
  End Function

  Public Function FirstVisibleLine() As Integer
    ' This helper and the five below each pass the inner box to the modRTF_Net function of the
    ' same name and return its result.
    FirstVisibleLine = modRTF_Net.FirstVisibleLine(RTF)
  End Function

  Public Function LineCount() As Integer
    LineCount = modRTF_Net.LineCount(RTF)
  End Function

  Public Function LineLength() As Integer
    LineLength = modRTF_Net.LineLength(RTF)
  End Function

  Public Function LineNumber() As Integer
    LineNumber = modRTF_Net.LineNumber(RTF)
  End Function

  Public Function LineStartPosition() As Integer
    LineStartPosition = modRTF_Net.LineStartPosition(RTF)
  End Function

  Public Function LineText() As String
    LineText = modRTF_Net.LineText(RTF)
  End Function

  ''' <summary>
  ''' The position in the target line where GoToLine leaves the caret.
  ''' </summary>
  Public Enum LinePosition As Byte
    LinePosition_End = 0
    LinePosition_Front = 1
  End Enum

  Public Sub GoToLine(ByVal LineNumber As Integer, ByVal LinePosition As LinePosition)
    modRTF_Net.GoToLine(RTF, LineNumber, LinePosition)
  End Sub

  Public Sub GoToLine(ByVal LineNumber As Integer)
    ' With no position given, the caret goes to the end of the line.
    modRTF_Net.GoToLine(RTF, LineNumber, modRTF_Net.LinePosition.LinePosition_End)
  End Sub

  ' Force recolorization of whole document without preserving the RTF attributes
  Public Sub RecolorCode()
    If m_TextEditor_ColorCode Then
      ' This outer lock keeps layout suspended across ParsePastedText's own lock until the caret
      ' has been restored.
      LockUpdate(True)
      Dim SavePos As Integer = RTF.SelectionStart
      ' StartPosition 1 and CurrentPosition at the text length make ParsePastedText(False) walk
      ' the lines from the top of the text to its last line.
      CurrentPosition = Len(RTF.Text)
      StartPosition = 1
      ParsePastedText(False)
      ' ParsePastedText leaves the caret at the end of the text, so the caret saved before the
      ' call is restored.
      RTF.SelectionStart = SavePos
      LockUpdate(False)
    End If
  End Sub

  ' Show Find/Replace Dialog
  Public Sub ShowFindDialog()
    Dim frm As frmFindReplace

    ' A new non-modal dialog is created on each call. OwnerCodeBox connects it to this control.
    frm = New frmFindReplace

    With RTF
      ' With HideSelection off, the found text stays highlighted while focus is in the dialog.
      .HideSelection = False
    End With

    With frm
      .TopMost = True
      .DialogType = frmFindReplace.DialogTypeValue.Find
      .OwnerCodeBox = Me
      .Show()
      .txtFind.Focus()
    End With
  End Sub

  ''' <summary>
  ''' Same as ShowFindDialog, but opens the dialog in Replace mode and focuses its find-what field.
  ''' </summary>
  Public Sub ShowFindReplaceDialog()
    Dim frm As frmFindReplace

    frm = New frmFindReplace

    With RTF
      .HideSelection = False
    End With

    With frm
      .TopMost = True
      .DialogType = frmFindReplace.DialogTypeValue.Replace
      .OwnerCodeBox = Me
      .Show()
      .txtFindWhat.Focus()
    End With
  End Sub

#End Region

#Region " Unused properties/methods "

  ''' <summary>
  ''' This property and the three below are hidden from the property grid. Their setters ignore the
  ''' value; the TextEditor_ and Sidebar_ properties are the ones that set fonts and colors.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Overrides Property Font() As Font
    Get
      Return MyBase.Font
    End Get
    Set(ByVal Value As Font)
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overrides Property ForeColor() As System.Drawing.Color
    Get
      Return MyBase.ForeColor
    End Get

    Set(ByVal Value As System.Drawing.Color)
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overrides Property BackColor() As System.Drawing.Color
    Get
      Return MyBase.BackColor
    End Get

    Set(ByVal Value As System.Drawing.Color)
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overrides Property BackgroundImage() As System.Drawing.Image
    Get
      Return MyBase.BackgroundImage
    End Get

    Set(ByVal Value As System.Drawing.Image)
    End Set
  End Property

  ''' <summary>
  ''' Setting SelectedText replaces the selection in the inner box without an undo snapshot or a
  ''' recolor.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Property SelectedText() As String
    Get
      Return RTF.SelectedText
    End Get

    Set(ByVal Value As String)
      RTF.SelectedText = Value
    End Set
  End Property

  ''' <summary>
  ''' Like SelectedText, but reads and writes the selection as RTF markup.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Property SelectedRTF() As String
    Get
      Return RTF.SelectedRtf
    End Get

    Set(ByVal Value As String)
      RTF.SelectedRtf = Value
    End Set
  End Property

  ''' <summary>
  ''' DrawLineNumber counts lines through this property.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Property Lines() As String()
    Get
      Return RTF.Lines
    End Get

    Set(ByVal Value As String())
      RTF.Lines = Value
    End Set
  End Property

#End Region

#Region " Private Methods "

  ' Number of LockUpdate(True) calls not yet balanced by LockUpdate(False).
  Private LockCount As Integer

  ''' <summary>
  ''' True holds back the layout of the editor while the code recolors, False lets it go on. The
  ''' calls nest: the text box is redrawn once, when the last lock is released.
  ''' </summary>
  Private Sub LockUpdate(ByVal Lock As Boolean)
    If Lock Then
      LockCount += 1
      ' Only the first of several nested locks suspends layout.
      If LockCount = 1 Then Me.SuspendLayout()
    ElseIf LockCount > 0 Then
      LockCount -= 1
      If LockCount = 0 Then
        Me.ResumeLayout()
        RTF.Invalidate()
      End If
    End If
  End Sub

  ''' <summary>
  ''' LineNumber is the 0-based first visible line. Example: first visible 10 with 25 lines draws 11
  ''' to 25, then blank rows up to 35. Each row is as high as a line of the text box, and drawing stops
  ''' once a row would start within 15 pixels of the panel bottom.
  ''' </summary>
  Private Sub DrawLineNumber(ByVal g As System.Drawing.Graphics, ByVal LineNumber As Integer)
    Dim yPos As Integer = 1
    Dim LineCount As Integer

    ' Set LineNumber and LineCount to count from 1 instead of 0
    LineCount = LineNumber + Me.Lines.Length
    LineNumber += 1

    ' Clear sidebar
    g.Clear(m_Sidebar_BackGroundColor)

    ' Draw LineNumber sidebar
    Do Until LineNumber > LineCount
      If LineNumber <= Me.Lines.Length Then
        g.DrawString(LineNumber.ToString, Me.Panel_LineNumbers.Font, m_Sidebar_Brush, 3, yPos)
      Else
        ' Rows past the last line get an empty string, so numbering stops at the document's last
        ' line.
        g.DrawString("", Me.Panel_LineNumbers.Font, m_Sidebar_Brush, 3, yPos)
      End If
      LineNumber += 1
      yPos += RTF.Font.Height
      If yPos > Me.Panel_LineNumbers.DisplayRectangle.Height - 15 Then Exit Do
    Loop

  End Sub

  ''' <summary>
  ''' Colors one line: builds a colored copy in RTF_Temp, then gives the current line of the editor
  ''' the copy's colors.
  ''' </summary>
  Private Sub ParseText(ByVal Text As String)
    Dim Pattern As String
    Dim MatchExpr As Match
    Dim Match As Boolean
    Dim StringDeclaration As Boolean
    Dim IsString As Boolean
    Dim Pos As Integer

    Dim t As Integer = 0
    Dim s As String = ""

    Match = False
    ' Matches whole keywords. The \s* also takes spaces that are followed by another word. For
    ' example, with keyword "if", the text "if x" matches "if " (3 characters), while "if("
    ' matches only "if".
    Pattern = "\b(" & RegexKeywordList & ")\s*\b"
    ' The copy is rebuilt from the line text on each call, so it has no colors left over from
    ' earlier calls.
    RTF_Temp.Clear()
    RTF_Temp.Text = Text & " "
    LockUpdate(True)

    With RTF_Temp
      ' The match list is rebuilt in every pass, but the copy's text never changes here, only its
      ' colors, so the indices stay valid.
      For Pos = 0 To Regex.Matches(.Text, Pattern, RegexOptions.Multiline).Count - 1
        MatchExpr = Regex.Matches(.Text, Pattern, RegexOptions.Multiline).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_KeywordTextColor
        Match = True
      Next

      ' Operators are the single characters = | / < > !, and numbers are matched one digit at a
      ' time. For "x=12", "=" gets the operator color and "1" and "2" each get the number color.
      Dim OperatorPattern As String = "=|\||/|<|>|!"
      Dim NumberPattern As String = "1|2|3|4|5|6|7|8|9|0"

      For Pos = 0 To Regex.Matches(.Text, OperatorPattern, RegexOptions.Multiline).Count - 1
        MatchExpr = Regex.Matches(.Text, OperatorPattern, RegexOptions.Multiline).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_OperandsTextColor
        Match = True
      Next
      For Pos = 0 To Regex.Matches(.Text, NumberPattern, RegexOptions.Multiline).Count - 1
        MatchExpr = Regex.Matches(.Text, NumberPattern, RegexOptions.Multiline).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_NumbersTextColor
        Match = True
      Next
    End With

    ' The passes run in order: keywords, operators, numbers, strings, =begin/=end blocks, @
    ' comments, then marker comments, and each later pass paints over earlier ones. This pattern
    ' spans from the first quote to the last: in a "b" + "c", the whole of "b" + "c", including
    ' the +, takes the string color.
    Pattern = """+.*"""
    With RTF_Temp
      For Pos = 0 To Regex.Matches(.Text, Pattern, RegexOptions.Singleline).Count - 1
        MatchExpr = Regex.Matches(.Text, Pattern, RegexOptions.Singleline).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_StringColor
        Match = True
        ' StringDeclaration switches the marker search below from a simple search to a character
        ' walk that skips quoted text. The block and @ passes set it as well.
        StringDeclaration = True
      Next
    End With

    ' Search and color multiline comments (from "=begin" to "=end")
    Pattern = "=begin.*=end"
    With RTF_Temp
      For Pos = 0 To Regex.Matches(.Text, Pattern, RegexOptions.Singleline).Count - 1
        MatchExpr = Regex.Matches(.Text, Pattern, RegexOptions.Singleline).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_CommentTextColor
        Match = True
        StringDeclaration = True
      Next
    End With

    ' Search and color single line comment when @ is before the comment
    Pattern = "@.*"
    With RTF_Temp
      For Pos = _
            0 To Regex.Matches(.Text, Pattern, RegexOptions.RightToLeft).Count - 1
        MatchExpr = Regex.Matches(.Text, Pattern, RegexOptions.RightToLeft).Item(Pos)
        .Select(MatchExpr.Index, MatchExpr.Length)
        .SelectionColor = m_TextEditor_CommentTextColor
        Match = True
        StringDeclaration = True
      Next
    End With

    ' Search and color for single line comments (e.g. "'")
    Pos = InStr(RTF_Temp.Text, m_TextEditor_CommentCharacter)
    ' InStr finds an empty marker at 1, but without a marker there are no comments.
    If Pos > 0 And m_TextEditor_CommentCharacter <> "" Then
      ' Set color for every comment of a line when comment-marker found
      If Not StringDeclaration Then
        ' No string or block was seen, so everything from the first marker to the end is colored
        ' as a comment. For example, with marker "'" in x = 1 ' note, InStr returns 7 and the
        ' color starts at index 6.
        Dim StringLenght As Integer = Len(RTF_Temp.Text)
        RTF_Temp.Select(Pos - 1, StringLenght)
        RTF_Temp.SelectionColor = m_TextEditor_CommentTextColor
        Match = True
      Else
        StringDeclaration = False
        IsString = False
        ' Walks the characters and toggles IsString at each double quote. A marker found outside
        ' quotes colors from there to the end. For example, with marker "//" in a = "x//y" // z,
        ' the first // is skipped and the second one starts the comment.
        For t = 1 To Len(RTF_Temp.Text)
          s = Mid$(RTF_Temp.Text, t, 1)
          If s = Chr(34) Then
            IsString = Not IsString
          ElseIf s & Mid(RTF_Temp.Text, t + 1, Len(m_TextEditor_CommentCharacter) - 1) = m_TextEditor_CommentCharacter Then
            If Not IsString Then
              ' t is 1-based (from Mid), so t-1 is the zero-based start in the box.
              RTF_Temp.Select(t - 1, Len(RTF_Temp.Text))
              RTF_Temp.SelectionColor = m_TextEditor_CommentTextColor
              Match = True
            End If
          End If
        Next t
      End If
    End If

    With RTF_Temp
      ' Match is False only when no pass colored anything. In that case the whole copy is reset to
      ' the normal color.
      If Not Match Then
        ' Set everything to Textcolor if none found
        .SelectAll()
        .SelectionColor = m_TextEditor_NormalTextColor
      End If
    End With
    ' Colors the caret's current line in the editor like the copy, run by run. Callers must pass the
    ' text of that same line. Pasting the copy's RTF over the line mixes up the runs in Mono's
    ' RichTextBox; the space added to the copy keeps its last character from standing alone at the
    ' end, where Mono reads the color of the character before it.
    Pos = LineStartPosition
    t = 0
    ' Example: Text "if x" with keyword "if". The copy "if x " has "if " in the keyword color, so
    ' the first run is 3 characters long and is set at Pos+0. "x" keeps the copy's default color
    ' and is set at Pos+3 as a run of 1. Runs stop at Len(Text), so the added space is never
    ' copied back.
    Do While t < Len(Text)
      RTF_Temp.Select(t, 1)
      Dim RunColor As Color = RTF_Temp.SelectionColor
      Dim RunLength As Integer = 1
      Do While t + RunLength < Len(Text)
        RTF_Temp.Select(t + RunLength, 1)
        If RTF_Temp.SelectionColor <> RunColor Then Exit Do
        RunLength += 1
      Loop
      RTF.Select(Pos + t, RunLength)
      RTF.SelectionColor = RunColor
      t += RunLength
    Loop
    ' Leaves the caret at the end of the line with nothing selected. Callers then move it to where
    ' they need it.
    RTF.Select(Pos + t, 0)

    LockUpdate(False)
    ' The line now counts as handled, so the next KeyUp recolors only after another edit.
    RTF.Modified = False
  End Sub

  Public Function IsPastedText() As Boolean
    ' Returns False when the clipboard offers any of these image, file, audio or other non-text
    ' formats, and True otherwise. Paste, KeyUp and TextChanged recolor only when it is True.
    If Clipboard.GetDataObject.GetDataPresent(DataFormats.Bitmap, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Dib, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Dif, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.EnhancedMetafile, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.FileDrop, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.MetafilePict, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Palette, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.PenData, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Riff, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Serializable, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.SymbolicLink, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.Tiff, False) Or _
    Clipboard.GetDataObject.GetDataPresent(DataFormats.WaveAudio, False) Then
      IsPastedText = False
    Else
      IsPastedText = True
    End If
  End Function

  ''' <summary>
  ''' Recolors every line from the line of StartPosition to the line of CurrentPosition. With True,
  ''' StartPosition first takes CurrentPosition, where the caller's paste or append began, and
  ''' CurrentPosition the caret; with False, the caller's values are used. A progress bar is shown
  ''' at the bottom during the work and removed at the end.
  ''' </summary>
  Public Sub ParsePastedText(ByVal UpdatePositionVariables As Boolean)
    Dim NewLines As Integer
    Dim OldLines As Integer
    ' The progress bar is docked at the bottom and painted by Refresh before the work starts, so
    ' it is visible during long recolors.
    Dim bwProgress As ProgressBarControl = New ProgressBarControl()
    bwProgress.Height = 15
    bwProgress.EditValue = 0
    bwProgress.Dock = DockStyle.Bottom
    bwProgress.Properties.LookAndFeel.UseDefaultLookAndFeel = True
    bwProgress.Properties.ShowTitle = True
    Me.Controls.Add(bwProgress)
    Me.Refresh()
    LockUpdate(True)
    If UpdatePositionVariables = True Then
      StartPosition = CurrentPosition
      CurrentPosition = RTF.SelectionStart
    End If

    ' The start position is visited first, so LineNumber can read the first line of the range.
    RTF.SelectionStart = StartPosition

    bwProgress.Properties.Maximum = LineCount() - modRTF_Net.LineNumber(RTF)

    OldLines = modRTF_Net.LineNumber(RTF)
    RTF.SelectionStart = CurrentPosition

    NewLines = modRTF_Net.LineNumber(RTF)
    ' Several lines are covered. The loop runs from OldLines to NewLines inclusive, so OldLines 3
    ' and NewLines 7 give five ParseText calls, each on the line where GoToLine left the caret.
    If NewLines > OldLines Then
      Dim CurrentLine As Integer
      For CurrentLine = OldLines To NewLines
        modRTF_Net.GoToLine(RTF, CurrentLine + 1, modRTF_Net.LinePosition.LinePosition_End)
        ' StartPosition is overwritten with each line's caret position. After this loop it no
        ' longer holds the start of the range.
        StartPosition = RTF.SelectionStart
        ParseText(modRTF_Net.LineText(RTF))
        RTF.SelectionStart = StartPosition
        RTF.SelectionColor = m_TextEditor_NormalTextColor
        If Me.Controls.Contains(bwProgress) = True Then
          bwProgress.EditValue += 1
          Me.Refresh()
        End If
      Next CurrentLine
      RTF.SelectionStart = CurrentPosition
    Else
      ' The range lies on one line, so only the caret's current line is parsed.
      ParseText(modRTF_Net.LineText(RTF))
      RTF.SelectionStart = CurrentPosition
      RTF.SelectionColor = m_TextEditor_NormalTextColor
    End If
    LockUpdate(False)
    ' The bar is removed and disposed once all lines are colored.
    Me.Controls.Remove(bwProgress)
    bwProgress.Dispose()
  End Sub

#End Region

  Private Sub ContextMenu_Show(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTF.MouseDown
    ' Any error in this handler, such as no menu having been assigned, jumps to Fehler and is
    ' ignored.
    On Error GoTo Fehler

    Me.talroZa_MouseDown(Me.RTF, e)

    ' The stored menu is moved to the mouse position, which is given in the inner box's
    ' coordinates.
    m_TextEditor_ContextMenu.Top = e.Y
    m_TextEditor_ContextMenu.Left = e.X

    ' The right button opens the box's menu, and the left or middle button closes it.
    If e.Button = Windows.Forms.MouseButtons.Right Then RTF.ContextMenuStrip.Show()
    If e.Button = Windows.Forms.MouseButtons.Left Then RTF.ContextMenuStrip.Close()
    If e.Button = Windows.Forms.MouseButtons.Middle Then RTF.ContextMenuStrip.Close()
Fehler:
  End Sub

  Private Sub talroZa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error GoTo Fehler
    ' Copies the control's ContextMenuStrip to the inner box at load; a menu assigned after load
    ' is not copied, and without one the menu given as TextEditor_ContextMenu stays.
    If Me.ContextMenuStrip IsNot Nothing Then RTF.ContextMenuStrip = Me.ContextMenuStrip

Fehler:
  End Sub

  Private Sub talroZa_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

  End Sub

  Public Sub usr_MarkSyntax(ByVal cColor As Color)
    ' Gives the selection a back color and marks it protected, so the box blocks edits to it.
    RTF.SelectionBackColor = cColor
    RTF.SelectionProtected = True
  End Sub

  Public Sub SimpleFindText(ByVal sText As String, ByVal options As RichTextBoxFinds)
    ' The search starts right after the current selection, so repeated calls step from match to
    ' match. For example, a selection at 10 with length 4 makes the next search start at 14.
    RTF.SelectionStart = RTF.SelectionStart + RTF.SelectionLength

    ' Find returns -1 when nothing is found. RichEdit selects what it finds, Mono's RichTextBox does
    ' not, so the match is selected here.
    Dim nFound As Integer = RTF.Find(sText, RTF.SelectionStart, options)
    ' When nothing is found, a message is shown and the selection collapses to a caret.
    If nFound < 0 Then
      MsgBox("Keine Einträge für """ & sText & """ gefunden!", MsgBoxStyle.Information, "Suche beendet")
      RTF.SelectionLength = 0
    Else
      ' The match is selected by its index and the length of the search text.
      RTF.Select(nFound, sText.Length)
    End If

    ' Gives focus back to the box so the selection shows.
    RTF.Select()
  End Sub

  Public Sub SimpleReplaceText(ByVal sText As String, ByVal sReplaceText As String, ByVal options As RichTextBoxFinds)
    Dim sCurClipText As String
    Dim nCurSearchPos As Integer

    ' As in SimpleFindText, the search starts after the current selection.
    RTF.SelectionStart = RTF.SelectionStart + RTF.SelectionLength

    Dim nFound As Integer = RTF.Find(sText, RTF.SelectionStart, options)
    If nFound < 0 Then
      MsgBox("Keine Einträge für """ & sText & """ gefunden!", MsgBoxStyle.Information, "Suche beendet")
      RTF.SelectionLength = 0
    Else
      RTF.Select(nFound, sText.Length)
      ' The replacement goes through the clipboard, so the clipboard's text is saved first and put
      ' back afterwards. A clipboard that held no text is cleared.
      sCurClipText = System.Windows.Forms.Clipboard.GetText
      nCurSearchPos = RTF.SelectionStart

      ' Clipboard.SetText rejects an empty string, so an empty replacement deletes the selection
      ' directly. The same rule is why the old text is put back only when it is not empty.
      If sReplaceText <> "" Then
        System.Windows.Forms.Clipboard.SetText(sReplaceText)
        ' Pastes directly into the inner box, not through this control's Paste, so no undo
        ' snapshot or recolor happens.
        RTF.Paste()
      Else
        RTF.SelectedText = ""
      End If

      If sCurClipText <> "" Then
        System.Windows.Forms.Clipboard.SetText(sCurClipText)
      Else
        System.Windows.Forms.Clipboard.Clear()
      End If
      ' Selects the inserted text, so the next call starts searching right after it.
      RTF.SelectionStart = nCurSearchPos
      RTF.SelectionLength = sReplaceText.Length
    End If

    RTF.Select()
  End Sub

End Class
