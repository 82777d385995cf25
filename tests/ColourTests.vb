' Jobs 2-5 and 18: colouring while typing, RecolorCode, Paste, AppendText and a dropped file.
Public Class ColourTests
  Inherits EditorTest

  ''' <summary>
  ''' Colours are compared as ARGB integers because Color equality also compares names, and a named
  ''' colour would not equal the unnamed colour read back from the box.
  ''' </summary>
  Private ReadOnly Keyword As Integer = Color.Blue.ToArgb()
  Private ReadOnly Normal As Integer = Color.Black.ToArgb()

  <Fact>
  Public Sub TypingColoursKeywordsOfTheCaretLine()
    Type("If x Then")
    ' In "If x Then", index 0 and 1 are "If", 3 is "x" and 5 starts "Then". Only the typed caret
    ' line is checked.
    Assert.Equal({Keyword, Keyword, Normal, Keyword}, {ColorAt(0), ColorAt(1), ColorAt(3), ColorAt(5)})
  End Sub

  <Fact>
  Public Sub TypingLeavesTextUncolouredWithColorCodeOff()
    Editor.TextEditor_ColorCode = False
    Type("If x")
    Assert.Equal(Normal, ColorAt(0))
  End Sub

  <Fact>
  Public Sub TypingWithoutACommentMarkerColoursNoComment()
    ' With no marker set, the colouring must not treat any text as a comment.
    Editor.TextEditor_CommentCharacter = ""
    Type("x = a")
    Assert.Equal(Normal, ColorAt(0))
  End Sub

  <Fact>
  Public Sub RecolorCodeColoursEveryLine()
    Editor.Text = "If a" & vbLf & "b = 1 ' c" & vbLf & "If"
    Editor.RecolorCode()
    ' In "If a", "b = 1 ' c", "If", the checked indexes land on the "=" at 7, the "1" at 9, the
    ' marker at 11 and the last "If" at 15.
    Assert.Equal({Keyword, Color.SteelBlue.ToArgb(), Color.Red.ToArgb(), Color.Green.ToArgb(), Keyword},
                 {ColorAt(0), ColorAt(7), ColorAt(9), ColorAt(11), ColorAt(15)})
  End Sub

  ' Each pass of the colouring: operators, digits, strings, =begin..=end, @ and marker comments.
  <Theory>
  <InlineData("a | b", 2, "SteelBlue")>
  <InlineData("a / b", 2, "SteelBlue")>
  <InlineData("a ! b", 2, "SteelBlue")>
  <InlineData("x7 = a", 1, "Red")>
  <InlineData("x = ""If"" + a", 5, "LimeGreen")>
  <InlineData("=begin If =end a", 7, "Green")>
  <InlineData("x = 1 @ note", 6, "Green")>
  <InlineData("s = ""a"" / 2 // c", 8, "SteelBlue")>
  <InlineData("s = ""a"" / 2 // c", 12, "Green")>
  Public Sub EachPassColoursItsPart(ByVal Text As String, ByVal Index As Integer, ByVal ColorName As String)
    ' With "//" as the marker, a single slash is an operator while a doubled one starts a comment.
    ' In the last two cases, index 8 is the lone "/" and index 12 starts "// c".
    Editor.TextEditor_CommentCharacter = "//"
    ' The trailing "end" line keeps every checked index off the text's last character, which
    ' EditorTest notes can read wrongly.
    Editor.Text = Text & vbLf & "end"
    Editor.RecolorCode()
    Assert.Equal(Color.FromName(ColorName).ToArgb(), ColorAt(Index))
  End Sub

  ' The host moves the caret to the start after the last recolouring, then the lines are pasted there.
  Private Sub MoveTheCaretAboveTheLastRecolouring(ByVal Clip As String)
    Editor.Text = "x" & vbLf & "a long last line"
    Editor.RecolorCode()
    Editor.SelectText(0, 0)
    Clipboard.SetText(Clip)
  End Sub

  <Fact>
  Public Sub PasteColoursThePastedLines()
    ' Pasting at the caret puts the new lines ahead of the existing text, and the "=" of "b = 1"
    ' lands at index 7.
    MoveTheCaretAboveTheLastRecolouring("If a" & vbLf & "b = 1" & vbLf)
    Editor.Paste()
    Assert.Equal("If a" & vbLf & "b = 1" & vbLf & "x" & vbLf & "a long last line", Editor.Text)
    Assert.Equal({Keyword, Color.SteelBlue.ToArgb()}, {ColorAt(0), ColorAt(7)})
  End Sub

  <Fact>
  Public Sub ControlVColoursThePastedLinesOnKeyUp()
    MoveTheCaretAboveTheLastRecolouring("If a" & vbLf & "b" & vbLf)
    ' Ctrl+V is raised around Box.Paste, so the colour must come from the key handling of the
    ' inner box and not from Editor.Paste.
    PressControl(Keys.V, Sub() Box.Paste())
    Assert.Equal(Keyword, ColorAt(0))
  End Sub

  <Fact>
  Public Sub AppendTextColoursTheAppendedLines()
    Editor.Text = "a long first line"
    Editor.RecolorCode()
    ' The earlier RecolorCode on a longer text precedes the cleared box. In "a", "If b = 1", "c",
    ' "If" starts at 2 and "=" sits at 7.
    Editor.Text = ""
    Editor.AppendText("a" & vbLf & "If b = 1" & vbLf & "c")
    Assert.Equal({Keyword, Color.SteelBlue.ToArgb()}, {ColorAt(2), ColorAt(7)})
  End Sub

  <Fact>
  Public Sub ADroppedFileIsColouredOnceOnTheNextTextChange()
    ' Setting the dragged flag and then changing the text must colour the new text and reset the
    ' flag to False.
    Editor.TextEditor_FileDraged = True
    Editor.SelectedText = "If a"
    Assert.Equal(Keyword, ColorAt(0))
    Assert.False(Editor.TextEditor_FileDraged)
  End Sub

End Class
