' The host's part: a form with one talroZa, coloured for Visual Basic, with a menu to find,
' replace and export. Start it with the name of a file to open.
Module Program

  Sub Main(ByVal Args() As String)
    Dim Editor As New talroZa.talroZa With {.Dock = DockStyle.Fill}
    Editor.TextEditor_KeywordDelimiter = ";"
    Editor.TextEditor_KeywordList = "Dim;As;If;Then;Else;End;Sub;Function;Return;For;Each;Next;New;Public;Private;Module;Class"
    Editor.TextEditor_CommentCharacter = "'"

    Dim FileName As String = ""
    If Args.Length > 0 Then FileName = Args(0)

    Dim Menu As New ContextMenuStrip
    Menu.Items.Add("Find", Nothing, Sub() Editor.ShowFindDialog())
    Menu.Items.Add("Replace", Nothing, Sub() Editor.ShowFindReplaceDialog())
    Menu.Items.Add("Export to HTML", Nothing, Sub() Editor.ExportToHtml(If(FileName = "", "talroZa", FileName) & ".html"))
    Editor.TextEditor_ContextMenu = Menu

    Dim Host As New Form With {.Text = "talroZa", .Size = New Size(640, 480)}
    Host.Controls.Add(Editor)
    AddHandler Host.Load, Sub()
                            If FileName = "" Then Exit Sub
                            Editor.LoadFile(FileName, RichTextBoxStreamType.PlainText)
                            Editor.RecolorCode()
                          End Sub
    Application.Run(Host)
  End Sub

End Module
