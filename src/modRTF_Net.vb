''' <summary>
''' Line information and navigation for a RichTextBox, through its managed calls. Lines count
''' from 0, but GoToLine takes a line number that counts from 1.
''' </summary>
Module modRTF_Net

  Public Enum LinePosition As Byte
    LinePosition_End = 0
    LinePosition_Front = 1
  End Enum

  Public Function FirstVisibleLine(ByVal Box As RichTextBox) As Integer
    ' The line at the box's top, as RichEdit gives it, even when a scroll left it partly above the box.
    FirstVisibleLine = Box.GetLineFromCharIndex(Box.GetCharIndexFromPosition(New Point(1, 1)))
  End Function

  Public Function LineCount(ByVal Box As RichTextBox) As Integer
    LineCount = Box.GetLineFromCharIndex(Box.TextLength) + 1
  End Function

  Public Function LineNumber(ByVal Box As RichTextBox) As Integer
    LineNumber = Box.GetLineFromCharIndex(Box.SelectionStart)
  End Function

  Public Function LineStartPosition(ByVal Box As RichTextBox) As Integer
    LineStartPosition = Box.GetFirstCharIndexFromLine(LineNumber(Box))
  End Function

  Public Function LineLength(ByVal Box As RichTextBox) As Integer
    LineLength = Len(LineText(Box))
  End Function

  Public Function LineText(ByVal Box As RichTextBox) As String
    Dim Lines() As String = Box.Lines
    Dim Number As Integer = LineNumber(Box)
    ' The empty line after a final line break is not in Lines.
    If Number < Lines.Length Then LineText = Lines(Number) Else LineText = ""
  End Function

  Public Sub GoToLine(ByVal Box As RichTextBox, ByVal LineNumber As Integer, ByVal LinePosition As LinePosition)
    Dim Position As Integer = Box.GetFirstCharIndexFromLine(LineNumber - 1)
    Box.SelectionStart = Position
    If LinePosition = LinePosition.LinePosition_End Then Box.SelectionStart = Position + LineLength(Box)
    Box.SelectionLength = 0
  End Sub

End Module
