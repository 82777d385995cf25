' Base of the tests: a talroZa on a shown form, as a host puts it, coloured for "If;Then" with "'"
' comments, and the ways a user reaches its inner box (keys, right-click).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class EditorTest
  Implements IDisposable

  Protected ReadOnly HostForm As New Form With {.Size = New Size(400, 200)}
  Protected ReadOnly Editor As New talroZa With {.Dock = DockStyle.Fill}
  Private ReadOnly Clock As New Timer With {.Interval = 50}

  Protected Sub New()
    HostForm.Controls.Add(Editor)
    HostForm.Show()
    Application.DoEvents()
    Editor.TextEditor_KeywordDelimiter = ";"
    Editor.TextEditor_KeywordList = "If;Then"
    Editor.TextEditor_CommentCharacter = "'"
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Clock.Dispose()
    For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList()
      OpenForm.Close()
    Next
  End Sub

  Protected Shared Function InnerBox(ByVal Control As talroZa) As RichTextBox
    Return Control.Controls.Find("RTF", True)(0)
  End Function

  Protected Function Box() As RichTextBox
    Return InnerBox(Editor)
  End Function

  ' The color of one character; the last character of the text reads wrongly under Mono.
  Protected Function ColorAt(ByVal Index As Integer) As Integer
    Box.Select(Index, 1)
    Return Box.SelectionColor.ToArgb()
  End Function

  Protected Shared Sub Send(ByVal Target As Control, ByVal Msg As Integer, ByVal WParam As Integer, Optional ByVal LParam As Integer = 0)
    Dim WndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    WndProc.Invoke(Target, New Object() {Message.Create(Target.Handle, Msg, New IntPtr(WParam), New IntPtr(LParam))})
  End Sub

  ' Types the text into the box key by key: key down, character, key up.
  Protected Sub Type(ByVal Text As String)
    For Each Character As Char In Text
      Dim KeyCode As Integer = AscW(Char.ToUpper(Character))
      Send(Box, &H100, KeyCode)
      Send(Box, &H102, AscW(Character))
      Send(Box, &H101, KeyCode)
    Next
  End Sub

  ' Raises the key down and key up of Ctrl with the key on the box, around what the box does itself.
  Protected Sub PressControl(ByVal Key As Keys, ByVal BoxAction As Action)
    Dim Raise = Sub(Name As String) GetType(Control).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box, New Object() {New KeyEventArgs(Keys.Control Or Key)})
    Raise("OnKeyDown")
    BoxAction()
    Raise("OnKeyUp")
  End Sub

  Protected Shared Sub RightClick(ByVal Target As Control)
    Send(Target, &H204, 2, (10 << 16) Or 10)
    Send(Target, &H205, 0, (10 << 16) Or 10)
    Application.DoEvents()
  End Sub

  ' Closes every message box that opens from now on, and lists their captions.
  Protected Function AnswerMessages() As List(Of String)
    Dim Captions As New List(Of String)
    AddHandler Clock.Tick, Sub()
                             For Each Shown As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) F.Modal).ToList()
                               Captions.Add(Shown.Text)
                               Shown.Close()
                             Next
                           End Sub
    Clock.Start()
    Return Captions
  End Function

End Class
