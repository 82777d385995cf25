' Job 9: HTML export.
Public Class ExportTests
  Inherits EditorTest

  Public Sub New()
    ' The shared text holds two keywords, a "<" to escape and a "'" comment, followed by a second
    ' line.
    Editor.Text = "If a < b Then ' check" & vbLf & "c"
  End Sub

  <Fact>
  Public Sub ConvertToHtmlGivesAColouredPage()
    Dim Page As String = Editor.ConvertToHTML()
    Assert.StartsWith("<html>", Page)
    Assert.EndsWith("</html>" & vbCrLf, Page)
    ' #0000FF and #008000 are Blue and Green written as hex, and the lines are joined by CrLf.
    Assert.Contains("<span style=""color: #0000FF"">If</span> a &lt; b <span style=""color: #0000FF"">Then</span> " &
                    "<span style=""color: #008000"">' check</span>" & vbCrLf & "c", Page)
  End Sub

  <Fact>
  Public Sub ACommentMarkerInsideAStringStartsNoComment()
    ' The apostrophe inside the quotes is paired away, so only the second "'" starts the comment.
    Editor.Text = "s = ""it's"" ' note"
    Assert.Contains("s = ""it's"" <span style=""color: #008000"">' note</span>", Editor.ConvertToHTML())
  End Sub

  <Fact>
  Public Sub ConvertToHtmlWithoutHeaderFooterOrColourIsTheEscapedText()
    ' With no header, footer or colour, only the escaping and the CrLf joins remain.
    Assert.Equal("If a &lt; b Then ' check" & vbCrLf & "c", Editor.ConvertToHTML(False, False, False))
  End Sub

  <Fact>
  Public Sub ExportToHtmlWritesThePage()
    Dim Path As String = IO.Path.GetTempFileName()
    Editor.ExportToHtml(Path)
    ' The written file must hold exactly the full page that ConvertToHTML returns.
    Assert.Equal(Editor.ConvertToHTML(), IO.File.ReadAllText(Path))
  End Sub

End Class
