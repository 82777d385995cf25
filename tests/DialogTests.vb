' Jobs 12 and 13: the find dialog and the find/replace dialog, driven through their buttons.
Public Class DialogTests
  Inherits EditorTest

  ''' <summary>
  ''' Holds whichever find dialog Open found, so Item searches its controls.
  ''' </summary>
  Private Dialog As Form

  Private Function Item(Of T As Control)(ByVal Name As String) As T
    ' The search is by name through nested controls, and the first hit is returned as T.
    Return Dialog.Controls.Find(Name, True)(0)
  End Function

  Private Sub Open(ByVal Text As String, ByVal Caret As Integer, ByVal Replace As Boolean)
    Editor.Text = Text
    Editor.SelectText(Caret, 0)
    If Replace Then Editor.ShowFindReplaceDialog() Else Editor.ShowFindDialog()
    ' Single fails the test unless exactly one find dialog is open.
    Dialog = Application.OpenForms.OfType(Of frmFindReplace)().Single()
  End Sub

  Private Function Selection() As Integer()
    Return {Box.SelectionStart, Box.SelectionLength}
  End Function

  <Fact>
  Public Sub FindNextDownwardStartsAtTheCaretThenStepsPastTheMatch()
    ' In "foo bar foo" with the caret at 0, the first click selects the match at 0. The second
    ' click starts past it and finds 8.
    Open("foo bar foo", 0, False)
    Item(Of TextBox)("txtFind").Text = "foo"
    Item(Of Button)("cmdFind").PerformClick()
    Assert.Equal({0, 3}, Selection())
    Item(Of Button)("cmdFind").PerformClick()
    Assert.Equal({8, 3}, Selection())
  End Sub

  <Fact>
  Public Sub FindNextUpwardFindsTheNearestMatchBeforeTheCaretThenSaysNotFound()
    Dim Captions = AnswerMessages()
    ' The caret at 11, the end of "foo bar foo", searches upward to 8, then to 0. The third click
    ' finds nothing, and its message box is closed by AnswerMessages with its caption recorded.
    ' The selection stays at {0, 3}.
    Open("foo bar foo", 11, False)
    Item(Of TextBox)("txtFind").Text = "foo"
    Item(Of RadioButton)("optUp").Checked = True
    Item(Of Button)("cmdFind").PerformClick()
    Assert.Equal({8, 3}, Selection())
    Item(Of Button)("cmdFind").PerformClick()
    Item(Of Button)("cmdFind").PerformClick()
    Assert.Equal({0, 3}, Selection())
    Assert.Equal({"Suche beendet"}, Captions)
  End Sub

  <Fact>
  Public Sub MatchCasePassesOverOtherCase()
    ' With match case on, "Foo" skips the "foo" at 0 and selects index 4.
    Open("foo Foo", 0, False)
    Item(Of TextBox)("txtFind").Text = "Foo"
    Item(Of CheckBox)("chkFindMatchCase").Checked = True
    Item(Of Button)("cmdFind").PerformClick()
    Assert.Equal({4, 3}, Selection())
  End Sub

  <Fact>
  Public Sub FindButtonsWaitForASearchTextAndCancelCloses()
    Open("foo", 0, False)
    ' The find button stays disabled until the search box has text.
    Assert.False(Item(Of Button)("cmdFind").Enabled)
    Item(Of TextBox)("txtFind").Text = "f"
    Assert.True(Item(Of Button)("cmdFind").Enabled)
    Item(Of Button)("cmdCancelFind").PerformClick()
    Assert.True(Dialog.IsDisposed)
  End Sub

  <Fact>
  Public Sub ReplaceDialogFindsReplacesAndReplacesAll()
    Open("foo bar Foo", 0, True)
    Item(Of TextBox)("txtFindWhat").Text = "foo"
    Item(Of TextBox)("txtReplace").Text = "baz"
    ' The find step selects the "foo" at 0, and Replace swaps it for "baz", leaving the selection
    ' on the replacement.
    Item(Of Button)("cmdReplaceFind").PerformClick()
    Item(Of Button)("cmdReplace").PerformClick()
    Assert.Equal("baz bar Foo", Editor.Text)
    Assert.Equal({0, 3}, Selection())
    Item(Of CheckBox)("chkReplaceMatchCase").Checked = True
    ' With match case on, no "foo" is left in "baz bar Foo", so nothing changes. With match case
    ' off, "Foo" is replaced.
    Item(Of Button)("cmdReplaceAll").PerformClick()
    Assert.Equal("baz bar Foo", Editor.Text)
    Item(Of CheckBox)("chkReplaceMatchCase").Checked = False
    Item(Of Button)("cmdReplaceAll").PerformClick()
    Assert.Equal("baz bar baz", Editor.Text)
    Item(Of Button)("cmdCancelReplace").PerformClick()
    Assert.True(Dialog.IsDisposed)
  End Sub

End Class
