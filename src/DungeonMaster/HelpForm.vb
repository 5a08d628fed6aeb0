' Shows one of several rich-text help pages: each toolbar button handler passes a page name to
' ShowHelp, which loads the matching RTF resource, sets the window caption to that name and checks
' the toolbar button whose text matches it. Names are matched without regard to case, and an
' unrecognised name keeps the current page text but still changes the caption.
Namespace DungeonMaster
Public Class HelpForm

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        ShowHelp("About")
    End Sub
    Public Sub ShowHelp(ByVal name As String)
        Select Case name.ToUpper
            Case "ABOUT" : HelpText.Rtf = My.Resources.About
            Case "GETTING STARTED" : HelpText.Rtf = My.Resources.Getting_Started
            Case "EDITING NOTES" : HelpText.Rtf = My.Resources.Editing_Notes
            Case "MAP EDITING" : HelpText.Rtf = My.Resources.Map_Editing
        End Select
        Me.Text = name

        ' A button is checked only when its Text equals the page name, so a button captioned
        ' differently from the name its handler passes will never appear checked.
        For Each Item As ToolStripItem In Toolbar.Items
            If TypeOf Item Is ToolStripButton Then CType(Item, ToolStripButton).Checked = (Item.Text.ToUpper = name.ToUpper)
        Next Item

    End Sub
    Private Sub btnGettingStarted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGettingStarted.Click
        ShowHelp("Getting Started")
    End Sub

    Private Sub btnEditingNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditingNotes.Click
        ShowHelp("Editing Notes")
    End Sub

    Private Sub btnMapEditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMapEditing.Click
        ShowHelp("Map Editing")
    End Sub
End Class
End Namespace
