' Jobs 1, 11, 15-17 and 19: line calls, the sidebar, marking, read-only, the context menu, events.
Public Class EditorTests
  Inherits EditorTest

  <Fact>
  Public Sub LineCallsDescribeTheCaretLine()
    Editor.Text = "one" & vbLf & "second" & vbLf & "three"
    Assert.Equal(3, Editor.LineCount)
    Editor.GoToLine(2)
    Assert.Equal({10, 1, 4, 6}, {Box.SelectionStart, Editor.LineNumber, Editor.LineStartPosition, Editor.LineLength})
    Assert.Equal("second", Editor.LineText)
    Editor.GoToLine(2, talroZa.LinePosition.LinePosition_Front)
    Assert.Equal(4, Box.SelectionStart)
  End Sub

  <Fact>
  Public Sub SidebarIsRedrawnWhenTheCaretFindsTheFirstVisibleLineMoved()
    Dim Sidebar As Control = Editor.Controls.Find("Panel_LineNumbers", True)(0)
    Dim Redrawn As Integer = 0
    AddHandler Sidebar.Invalidated, Sub() Redrawn += 1
    Editor.Text = String.Join(vbLf, Enumerable.Range(1, 50))
    Editor.GoToLine(41)
    Application.DoEvents()
    Assert.True(Editor.FirstVisibleLine > 20)
    For Notch As Integer = 1 To 50
      Send(Box, &H20A, 120 << 16)
    Next
    Application.DoEvents()
    Assert.Equal(0, Editor.FirstVisibleLine)
    ' The count is reset so that only the redraw caused by the following caret move is counted.
    Redrawn = 0
    Editor.SelectText(0, 0)
    Assert.True(Redrawn > 0)
  End Sub

  <Fact>
  Public Sub FirstVisibleLineIsTheLineAtTheTopOfTheScrolledBox()
    Editor.Text = String.Join(vbLf, Enumerable.Range(1, 50))
    Send(Box, &H20A, -120 << 16) ' a notch down: the top line stands a pixel or two above the box
    Application.DoEvents()
    Dim Top As Integer = Box.GetPositionFromCharIndex(Box.GetFirstCharIndexFromLine(Editor.FirstVisibleLine)).Y
    ' After one notch down, the first visible line may stand partly above the box, so its top lies
    ' between 1 - Font.Height and 0.
    Assert.InRange(Top, 1 - Box.Font.Height, 0)
  End Sub

  <Fact>
  Public Sub MarkSyntaxGivesTheSelectionItsBackColor()
    Editor.Text = "hello world"
    Editor.SelectText(0, 5)
    Editor.usr_MarkSyntax(Color.Yellow)
    ' The back colour is read inside the marked span, at indexes 1 and 2 of "hello".
    Box.Select(1, 2)
    Assert.Equal(Color.Yellow.ToArgb(), Box.SelectionBackColor.ToArgb())
  End Sub

  <Fact>
  Public Sub ReadOnlyEditorTakesNoTyping()
    Editor.TextEditor_ReadOnly = True
    Type("x")
    Assert.Equal("", Editor.Text)
  End Sub

  ' The menu given before the control loads, as TextEditor_ContextMenu or as its ContextMenuStrip.
  <Theory>
  <InlineData(True)>
  <InlineData(False)>
  Public Sub ContextMenuOpensOnRightClickInTheText(ByVal AsEditorMenu As Boolean)
    Dim Menu As New ContextMenuStrip
    Menu.Items.Add("Find")
    ' A separate editor receives the menu before its form is shown, which tests the hand-over at
    ' load time. The right-click is sent to its inner box.
    Dim Other As New talroZa With {.Dock = DockStyle.Fill}
    If AsEditorMenu Then Other.TextEditor_ContextMenu = Menu Else Other.ContextMenuStrip = Menu
    Dim OtherForm As New Form
    OtherForm.Controls.Add(Other)
    OtherForm.Show()
    RightClick(InnerBox(Other))
    Assert.True(Menu.Visible)
  End Sub

  <Fact>
  Public Sub KeysTextAndFocusOfTheInnerBoxReachTheHost()
    Dim Seen As New List(Of String)
    AddHandler Editor.KeyDown, Sub() Seen.Add("KeyDown")
    AddHandler Editor.KeyPress, Sub() Seen.Add("KeyPress")
    AddHandler Editor.KeyUp, Sub() Seen.Add("KeyUp")
    AddHandler Editor.TextChanged, Sub() Seen.Add("TextChanged")
    Type("a")
    ' Distinct and OrderBy compare the set of raised events, not their firing order. Alphabetical
    ' order happens to give this list.
    Assert.Equal({"KeyDown", "KeyPress", "KeyUp", "TextChanged"}, Seen.Distinct().OrderBy(Function(Name) Name))
    ' Focusing the editor must pass the focus on to its inner box.
    Editor.Focus()
    Assert.True(Box.Focused)
  End Sub

End Class
