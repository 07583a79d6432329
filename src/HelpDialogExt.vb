''' <summary>
''' Help for OpenDialogLITE: a read-only text on how to use the dialog, and a button that closes it.
''' </summary>
Public Class HelpDialogExt

    ''' <summary>
    ''' Runs on the form's Load event, so the help text is set in code when the form first loads,
    ''' replacing whatever the designer put in txtHelp.
    ''' </summary>
    Private Sub HelpDialogExt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each string is one line of the box, and the empty strings leave blank lines between
        ' sections. HelpTests looks for the words "five references" from the last line, so keep
        ' them if that line is reworded.
        txtHelp.Lines = New String() {
            "Select Drawing File to Open... picks the drawing whose references are to be changed. A drawing that is already open or read only cannot be selected.",
            "",
            "Currently Unloaded References lists the xrefs and images that are unloaded: check the ones to load.",
            "Currently Loaded References lists the loaded xrefs, images and DWF, PDF and DGN underlays: check the ones to unload.",
            "References Not Available for Loading/Unloading lists the references whose file is not found, the nested references, and the unloaded underlays, which can only be reloaded with the drawing open.",
            "",
            "Each list's toolbar sorts it, checks all, clears all and inverts the checks.",
            "Track Nested References names the parent file of a nested reference; reselect the drawing after changing it.",
            "",
            "Save Only loads and unloads the checked references and saves the drawing.",
            "Save and Open does the same, then opens the drawing.",
            "Open Without Saving opens the drawing as it is.",
            "Cancel closes this dialog without changes.",
            "",
            "This Lite version lists at most five references for each drawing."}
    End Sub

End Class
