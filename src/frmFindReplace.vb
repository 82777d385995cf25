''' <summary>
''' A find-and-replace dialog that works on the text box handed in through OwnerCodeBox, which must
''' be set before any button is used because every handler reads m_CodeBox. Setting DialogType shows
''' either the find or the replace panel and sizes the form to fit it. Both panels' search buttons
''' go to FindTextDownward or FindTextUpward, which search for SearchText and show a hit by
''' selecting it. Replace then overwrites whatever is currently selected, so a search normally comes
''' first, and each replacement ends with RecolorCode.
''' </summary>
Public Class frmFindReplace
    Inherits System.Windows.Forms.Form

#Region " Vars "
    Friend Enum DialogTypeValue
        Find
        Replace
    End Enum
#End Region

    Private FindStartPosition As Integer
    ''' <summary>
    ''' Holds the text of whichever search box changed last. The two boxes share this field, so the
    ''' searches need not know which panel is showing.
    ''' </summary>
    Private SearchText As String
    Private m_CodeBox As talroZa
    Private m_DialogType As DialogTypeValue = DialogTypeValue.Find
    Friend Overloads Property DialogType() As DialogTypeValue
        Get
            Return m_DialogType
        End Get
        Set(ByVal Value As DialogTypeValue)
            m_DialogType = Value
            ' Each assignment reapplies the caption, size and visible panel at once.
            UpdateForm()
        End Set
    End Property
    Public WriteOnly Property OwnerCodeBox() As talroZa
        Set(ByVal Value As talroZa)
            m_CodeBox = Value
            ' These assignments fire the TextChanged handlers, which set SearchText and the search
            ' buttons. txtFindWhat is filled last, so SearchText ends up holding the selected
            ' text.
            txtFind.Text = m_CodeBox.RTF.SelectedText
            txtFindWhat.Text = m_CodeBox.RTF.SelectedText
        End Set
    End Property
    Private Sub UpdateForm()
        If m_DialogType = DialogTypeValue.Find Then
            ' The replace layout is 32 pixels taller, to fit the extra replacement field.
            Me.Size = New Size(368, 128)
            Me.Text = "Finden"
            Panel_Replace.Visible = False
            Panel_Find.Visible = True
        Else
            Me.Size = New Size(368, 160)
            Me.Text = "Ersätzen"
            Panel_Replace.Visible = True
            Panel_Find.Visible = False
        End If
    End Sub
    Private Sub FindTextDownward()
        ' SelectionStart is 0-based and InStr is 1-based, so +1 starts at the end of the selection,
        ' or at the caret when nothing is selected. A match selected at index 4 with length 3 is
        ' skipped, and the search begins at position 8.
        FindStartPosition = m_CodeBox.RTF.SelectionStart + m_CodeBox.RTF.SelectionLength + 1
        ' With 10 characters of text and the caret at the end, the start is 11. That is past the
        ' text, so the search reports no match at once.
        If FindStartPosition > m_CodeBox.RTF.Text.Length Then
            MessageBox.Show("Keine Einträge für """ & SearchText & """ gefunden!", "Suche beendet", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim I As Integer
        ' The match-case box on the visible panel decides: Binary compares case-sensitively and
        ' Text does not.
        If (chkFindMatchCase.Checked And m_DialogType = DialogTypeValue.Find) Or (chkReplaceMatchCase.Checked And m_DialogType = DialogTypeValue.Replace) Then
            I = InStr(FindStartPosition, m_CodeBox.RTF.Text, SearchText, CompareMethod.Binary)
        Else
            I = InStr(FindStartPosition, m_CodeBox.RTF.Text, SearchText, CompareMethod.Text)
        End If
        ' InStr returns 0 when nothing is found, and any other value counts as true. A hit at
        ' 1-based 8 is selected from index 7.
        If I Then
            m_CodeBox.RTF.Select(I - 1, SearchText.Length)
        Else
            MessageBox.Show("Keine Einträge für """ & SearchText & """ gefunden!", "Suche beendet", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub FindTextUpward()
        ' InStrRev finds only a match that ends at or before this 1-based start, the character just
        ' before the caret or selection, so the match already selected is not found again.
        FindStartPosition = m_CodeBox.RTF.SelectionStart
        ' InStrRev does not accept a start of 0, so a selection at index 0 ends the search here.
        If FindStartPosition < 1 Then
            MessageBox.Show("Keine Einträge für """ & SearchText & """ gefunden!", "Suche beendet", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim I As Integer
        If (chkFindMatchCase.Checked And m_DialogType = DialogTypeValue.Find) Or (chkReplaceMatchCase.Checked And m_DialogType = DialogTypeValue.Replace) Then
            I = InStrRev(m_CodeBox.RTF.Text, SearchText, FindStartPosition, CompareMethod.Binary)
        Else
            I = InStrRev(m_CodeBox.RTF.Text, SearchText, FindStartPosition, CompareMethod.Text)
        End If
        If I Then
            m_CodeBox.RTF.Select(I - 1, SearchText.Length)
        Else
            MessageBox.Show("Keine Einträge für """ & SearchText & """ gefunden!", "Suche beendet", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        ' The direction option picks the search: downward from after the selection, upward from
        ' before it.
        If optDown.Checked Then
            FindTextDownward()
        Else
            FindTextUpward()
        End If
    End Sub
    Private Sub cmdCancelFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelFind.Click
        Me.Close()
    End Sub
    Private Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        ' The search button stays disabled while the box is empty, so a search never runs with an
        ' empty SearchText.
        cmdFind.Enabled = txtFind.Text <> ""
        SearchText = txtFind.Text
    End Sub
    Private Sub txtFindWhat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFindWhat.TextChanged
        cmdReplaceFind.Enabled = txtFindWhat.Text <> ""
        SearchText = txtFindWhat.Text
    End Sub

    Private Sub cmdReplaceFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceFind.Click
        If optReplaceDown.Checked Then
            FindTextDownward()
        Else
            FindTextUpward()
        End If
    End Sub
    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        ' Assigning SelectedText moves the caret behind the inserted text, so the old start is
        ' kept. Replacing "abc" at index 4 with "xy" re-selects indices 4 to 5, and a following
        ' downward search then starts at 1-based 7.
        Dim SavePos As Integer = m_CodeBox.RTF.SelectionStart
        m_CodeBox.RTF.SelectedText = txtReplace.Text
        m_CodeBox.RecolorCode()
        m_CodeBox.RTF.Select(SavePos, txtReplace.Text.Length)
    End Sub
    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        Dim SavePos As Integer = m_CodeBox.RTF.SelectionStart
        ' Replace with no start or count changes every occurrence in the whole text, using the
        ' replace panel's match-case setting. After the text is reassigned, the caret is put back
        ' at its old index.
        m_CodeBox.RTF.Text = Replace(m_CodeBox.RTF.Text, txtFindWhat.Text, txtReplace.Text, , , IIf(chkReplaceMatchCase.Checked, CompareMethod.Binary, CompareMethod.Text))
        m_CodeBox.RecolorCode()
        m_CodeBox.RTF.SelectionStart = SavePos
    End Sub
    Private Sub cmdCancelReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelReplace.Click
        Me.Close()
    End Sub
    Private Sub txtReplace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReplace.TextChanged
        ' Both replace buttons stay disabled until replacement text is entered.
        cmdReplace.Enabled = txtReplace.Text <> ""
        cmdReplaceAll.Enabled = cmdReplace.Enabled
    End Sub
End Class
