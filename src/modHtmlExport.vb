Imports System.Text.RegularExpressions

''' <summary>
''' HTML export of the editor's text: keywords and comments in their colours, the rest in the
''' normal colour, inside a pre block that keeps line breaks and spaces.
''' </summary>
Module modHtmlExport

  ''' <summary>
  ''' Each line of Box.Lines is split at its first comment marker that stands outside double quotes.
  ''' Keywords in the code part get keyword spans, and the comment gets one comment span. With
  ''' ColorCode on, all of it sits inside one normal-colour span. IncludeHeader and IncludeFooter
  ''' act independently, so a header without the footer leaves the pre and body elements open.
  ''' </summary>
  Public Function GetExportCode(ByVal IncludeHeader As Boolean, ByVal IncludeFooter As Boolean, ByVal ColorCode As Boolean, ByVal Box As RichTextBox, ByVal KeywordColor As Color, ByVal CommentColor As Color, ByVal NormalColor As Color, ByVal KeywordList As String, ByVal KeywordDelimiter As String, ByVal CommentCharacter As String, ByVal Font As Font) As String
    Dim Html As New System.Text.StringBuilder
    Dim Keywords As New List(Of String)
    ' Split leaves empty entries for a doubled or trailing delimiter, and these are skipped. Each
    ' keyword is escaped so that characters such as "." or "+" match literally.
    For Each Keyword As String In Split(KeywordList, KeywordDelimiter)
      If Keyword <> "" Then Keywords.Add(Regex.Escape(Keyword))
    Next
    ' The \b boundaries match whole words only, so "If" is coloured in "If a" but not in "Iffy".
    ' The match is case-sensitive, so "if" stays plain. When the list is empty this pattern is
    ' never used, because of the Keywords.Count check further down.
    Dim KeywordPattern As String = "\b(" & Join(Keywords.ToArray(), "|") & ")\b"

    If IncludeHeader Then
      Html.Append("<html>" & vbCrLf & "<head><meta charset=""utf-8""></head>" & vbCrLf & "<body>" & vbCrLf)
      Html.Append("<pre style=""font-family: '" & Font.FontFamily.Name & "'; font-size: " & Font.SizeInPoints & "pt"">")
    End If
    ' This span sets the normal colour, and the keyword and comment spans nest inside it until the
    ' single closing tag after the loop.
    If ColorCode Then Html.Append(ColorSpan(NormalColor))
    Dim Lines() As String = Box.Lines
    For Number As Integer = 0 To Lines.Length - 1
      ' The CrLf goes between lines and never after the last one, and the pre element keeps it as
      ' a real break.
      If Number > 0 Then Html.Append(vbCrLf)
      Dim Code As String = Lines(Number)
      Dim Comment As String = ""
      Dim CommentStart As Integer = 0
      ' The first marker outside double quotes, the rule ParseText uses: the quotes before it pair up.
      Dim Marker As Match = Regex.Match(Code, "^(?:""[^""]*""|[^""])*?" & Regex.Escape(CommentCharacter))
      ' Marker.Length is where the marker ends, so subtracting its length and adding 1 gives the
      ' 1-based start that Mid needs. For s = "it's" ' note, the quote pair hides the apostrophe,
      ' the match is 12 characters, and CommentStart is 12. A marker after an unpaired quote never
      ' matches. An empty CommentCharacter or ColorCode off leaves CommentStart at 0, so the whole
      ' line counts as code.
      If ColorCode And CommentCharacter <> "" And Marker.Success Then CommentStart = Marker.Length - Len(CommentCharacter) + 1
      If CommentStart > 0 Then
        Comment = Mid(Code, CommentStart)
        Code = Left(Code, CommentStart - 1)
      End If
      ' Done marks where the written text ends. The gap before each match is escaped plainly, then
      ' the match is wrapped in a span. For "If a < b Then ", the matches sit at 0 and 9, giving "
      ' a &lt; b " between the two spans and " " after them.
      If ColorCode And Keywords.Count > 0 Then
        Dim Done As Integer = 0
        For Each Keyword As Match In Regex.Matches(Code, KeywordPattern)
          Html.Append(HtmlText(Code.Substring(Done, Keyword.Index - Done)))
          Html.Append(ColorSpan(KeywordColor) & HtmlText(Keyword.Value) & "</span>")
          Done = Keyword.Index + Keyword.Length
        Next
        Html.Append(HtmlText(Code.Substring(Done)))
      Else
        Html.Append(HtmlText(Code))
      End If
      ' The comment text is not scanned for keywords, so a keyword inside a comment keeps the
      ' comment colour.
      If Comment <> "" Then Html.Append(ColorSpan(CommentColor) & HtmlText(Comment) & "</span>")
    Next
    If ColorCode Then Html.Append("</span>")
    If IncludeFooter Then Html.Append("</pre>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
    GetExportCode = Html.ToString()
  End Function

  ''' <summary>
  ''' The file always gets the full page with header and footer, and an existing file is
  ''' overwritten. WriteAllText without an encoding writes UTF-8, which matches the page's meta
  ''' charset.
  ''' </summary>
  Public Sub ExportCode(ByVal Path As String, ByVal ColorCode As Boolean, ByVal Box As RichTextBox, ByVal KeywordColor As Color, ByVal CommentColor As Color, ByVal NormalColor As Color, ByVal KeywordList As String, ByVal KeywordDelimiter As String, ByVal CommentCharacter As String, ByVal Font As Font)
    System.IO.File.WriteAllText(Path, GetExportCode(True, True, ColorCode, Box, KeywordColor, CommentColor, NormalColor, KeywordList, KeywordDelimiter, CommentCharacter, Font))
  End Sub

  Private Function ColorSpan(ByVal SpanColor As Color) As String
    ' Each channel is written as two hex digits and alpha is dropped. Color.Blue gives #0000FF and
    ' Color.Green, being (0,128,0), gives #008000.
    ColorSpan = String.Format("<span style=""color: #{0:X2}{1:X2}{2:X2}"">", SpanColor.R, SpanColor.G, SpanColor.B)
  End Function

  Private Function HtmlText(ByVal Text As String) As String
    ' The ampersand is replaced first, so the entities that the later replacements produce are not
    ' escaped a second time.
    HtmlText = Replace(Replace(Replace(Text, "&", "&amp;"), "<", "&lt;"), ">", "&gt;")
  End Function

End Module
