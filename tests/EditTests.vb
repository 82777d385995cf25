' Jobs 6-8, 10 and 14: undo, editing and the clipboard, load and save, the find calls.
Public Class EditTests
  Inherits EditorTest

  <Fact>
  Public Sub UndoRestoresTheLastSnapshotOnce()
    ' The first Undo brings back "abc". The second Undo, after SelectedText "X", must leave the X
    ' in place.
    Editor.Text = "abc"
    Editor.AppendText("def")
    Editor.Undo()
    Assert.Equal("abc", Editor.Text.TrimEnd())
    Editor.SelectedText = "X"
    Editor.Undo()
    Assert.Contains("X", Editor.Text)
  End Sub

  <Fact>
  Public Sub ControlZRestoresTheTextBeforeTheLastKey()
    Type("ab")
    ' No box action runs, so only the key events reach the editor, and Ctrl+Z removes the "b"
    ' typed last.
    PressControl(Keys.Z, Sub() Return)
    Assert.Equal("a", Editor.Text.TrimEnd())
  End Sub

  <Fact>
  Public Sub RtfUndoUndoesTheBoxsOwnEdit()
    Editor.Text = "abc"
    Editor.SelectText(3, 0)
    Editor.SelectedText = "X"
    ' rtfUndo relies on the inner box's own undo to take back the X inserted at index 3.
    Editor.rtfUndo()
    Assert.Equal("abc", Editor.Text)
  End Sub

  <Fact>
  Public Sub CutCopyClearAndSetRtfChangeTextAndClipboard()
    Editor.Text = "hello world"
    Editor.SelectText(0, 5)
    Editor.Copy()
    Assert.Equal("hello", Clipboard.GetText())
    Editor.SelectText(5, 6)
    Editor.Cut()
    Assert.Equal({"hello", " world"}, {Editor.Text, Clipboard.GetText()})
    Editor.Clear()
    Assert.Equal("", Editor.Text)
    Using Source As New RichTextBox With {.Text = "new"}
      Editor.SetRTF = Source.Rtf
    End Using
    ' TrimEnd lets the check ignore trailing line breaks after the RTF is set.
    Assert.Equal("new", Editor.Text.TrimEnd())
  End Sub

  <Fact>
  Public Sub SavedTextLoadsBackByPathAndByStream()
    Dim Plain As String = IO.Path.GetTempFileName()
    ' The RTF copy sits beside the plain temp file under an added .rtf extension.
    Dim Rich As String = Plain & ".rtf"
    Editor.Text = "If a" & vbLf & "b"
    Editor.SaveFile(Plain)
    Editor.SaveFile(Rich, RichTextBoxStreamType.RichText)
    Editor.Clear()
    Editor.LoadFile(Plain, RichTextBoxStreamType.PlainText)
    ' Loading clears the undo snapshot, so Ctrl+Z right after it keeps the loaded text.
    PressControl(Keys.Z, Sub() Return)
    Assert.Equal("If a" & vbLf & "b", Editor.Text)
    ' A load without a stream type reads the RTF copy, and only the text is compared.
    Editor.LoadFile(Rich)
    Assert.Equal("If a" & vbLf & "b", Editor.Text.TrimEnd())
    ' The stream overloads are checked by saving into memory, rewinding to position 0 and loading
    ' back.
    Using Data As New IO.MemoryStream
      Editor.SaveFile(Data, RichTextBoxStreamType.PlainText)
      Data.Position = 0
      Editor.LoadFile(Data, RichTextBoxStreamType.PlainText)
    End Using
    Assert.Equal("If a" & vbLf & "b", Editor.Text.TrimEnd())
  End Sub

  <Fact>
  Public Sub FindCallsReturnTheMatchOrMinusOne()
    Editor.Text = "one two One"
    ' In "one two One", case-sensitive "One" is found at 8, and "zzz" gives -1. "two" searched
    ' from 0 gives 4. A case-sensitive "one" searched between 1 and 7 gives -1, because the only
    ' lowercase "one" sits at 0, before the range.
    Assert.Equal({8, -1, 4, -1},
                 {Editor.Find("One", RichTextBoxFinds.MatchCase), Editor.Find("zzz"),
                  Editor.Find("two", 0, RichTextBoxFinds.None), Editor.Find("one", 1, 7, RichTextBoxFinds.MatchCase)})
  End Sub

  <Fact>
  Public Sub SimpleFindStepsToTheNextMatchThenSaysNotFound()
    Dim Captions = AnswerMessages()
    Editor.Text = "ab ab"
    ' In "ab ab", the first call selects 0 and the second steps on to 3. The third finds nothing
    ' and shows the message whose caption is checked.
    Editor.SimpleFindText("ab", RichTextBoxFinds.None)
    Editor.SimpleFindText("ab", RichTextBoxFinds.None)
    Assert.Equal(3, Box.SelectionStart)
    Editor.SimpleFindText("ab", RichTextBoxFinds.None)
    Assert.Equal({"Suche beendet"}, Captions)
  End Sub

  <Fact>
  Public Sub SimpleReplaceKeepsTheClipboardText()
    Clipboard.SetText("keep")
    Editor.Text = "ab ab"
    Editor.SelectText(0, 0)
    ' The replacement must not go through the clipboard, so "keep" survives while the first "ab"
    ' becomes the selected "xyz".
    Editor.SimpleReplaceText("ab", "xyz", RichTextBoxFinds.None)
    Assert.Equal({"xyz ab", "xyz", "keep"}, {Editor.Text, Editor.SelectedText, Clipboard.GetText()})
  End Sub

End Class
