Imports BelneLio
Imports Xunit

''' <summary>The plug-in as the stand-in CAD program runs it: typed commands and the real dialog.</summary>
Public Class StartTests
    Private ReadOnly folder As String = User.NewFolder()

    ''' <summary>Runs the stand-in CAD program with the plug-in loaded, typing the commands given.</summary>
    Friend Shared Function Host(ParamArray commands As String()) As String
        ' Console output and input are swapped for a string writer and for a reader holding the
        ' commands one per line, so Program.Main reads them as if typed and its prompts can be
        ' compared as text. Finally puts the originals back even if Main throws, so later tests
        ' keep the real console.
        Dim output As New IO.StringWriter
        Dim standardOut As IO.TextWriter = Console.Out
        Dim standardIn As IO.TextReader = Console.In
        Console.SetOut(output)
        Console.SetIn(New IO.StringReader(String.Join(vbLf, commands) & vbLf))
        Try
            ' Main gets the path of the assembly that holds OpenDialogLITE, which is the plug-in
            ' it loads.
            Program.Main({GetType(OpenDialogLITE).Assembly.Location})
        Finally
            Console.SetOut(standardOut)
            Console.SetIn(standardIn)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>house.dwg, with one unloaded xref, roof.</summary>
    Private Function HouseDrawing() As String
        ' roof.dwg is written empty first, so the xref line in house.dwg names a file that exists
        ' in the same folder.
        User.Drawing(folder, "roof.dwg")
        Return User.Drawing(folder, "house.dwg", "XREF|roof|roof.dwg|Unloaded")
    End Function

    ''' <summary>Selects the drawing in the dialog, then clicks the named button.</summary>
    Private Shared Sub SelectsThenClicks(user As User, drawing As String, button As String)
        ' These steps are only queued here. The User's timer runs them once Host shows the forms,
        ' so they must be queued before Host runs, in this order: Load opens the file dialog,
        ' Picks answers it, then the first unloaded xref is checked and the button clicked.
        user.Does(Of OpenDialogLITE)(Sub(d) User.Part(d, "btn_Load").PerformClick())
        user.Picks(drawing)
        user.Does(Of OpenDialogLITE)(
            Sub(d)
                User.Part(d, "XrefListUnloaded").SetItemChecked(0, True)
                User.Part(d, button).PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub StartCommandOpensTheDialogAndCancelClosesIt()
        Dim label As String = Nothing
        Using user As New User
            user.Does(Of OpenDialogLITE)(
                Sub(d)
                    label = User.Part(d, "lblDrawing").Text
                    User.Part(d, "btn_Cancel").PerformClick()
                End Sub)
            ' One command yields two prompts, so a prompt is printed again once the input runs
            ' out.
            Assert.Equal("Command: Command: ", Host("melmevex_xrefdialog"))
            ' A Pending count of zero shows that every queued step ran.
            Assert.Equal(0, user.Pending)
        End Using
        Assert.Equal("Current Selected Drawing: NONE", label)
    End Sub

    <Fact>
    Public Sub SaveAndOpenSavesThenOpensTheDrawing()
        Dim drawing As String = HouseDrawing()
        Using user As New User
            SelectsThenClicks(user, drawing, "btn_SaveOpen")
            ' This answers the message box that reports the loaded reference.
            user.Answers()
            Dim output As String = Host("MELMEVEX_XREFDialog")
            Assert.Equal({vbLf & "1 reference loaded in " & drawing}, user.Messages)
            ' The output's CRLF line endings are turned into LF before comparing.
            Assert.EndsWith("Drawing now open: " & drawing & vbLf & "Command: ", output.Replace(vbCrLf, vbLf))
        End Using
        ' The file is read after the User is disposed: saving changed the xref's status to Loaded.
        Assert.Equal({"XREF|roof|roof.dwg|Loaded"}, IO.File.ReadAllLines(drawing))
    End Sub

    <Fact>
    Public Sub OpenWithoutSavingOpensTheDrawingUnchanged()
        Dim drawing As String = HouseDrawing()
        Using user As New User
            SelectsThenClicks(user, drawing, "btnOpenNoSave")
            Assert.Contains("Drawing now open: " & drawing, Host("MELMEVEX_XREFDialog"))
            Assert.Empty(user.Messages)
        End Using
        Assert.Equal({"XREF|roof|roof.dwg|Unloaded"}, IO.File.ReadAllLines(drawing))
    End Sub

    <Fact>
    Public Sub OpenCommandWithNoDrawingSelectedSaysSo()
        ' hostPath is Shared and carries over between tests. Cleared, it gives an empty name,
        ' hence the double space in the expected text.
        OpenDialogLITE.hostPath = Nothing
        Assert.Equal("Command: File  does not exist, error opening document... Command: ", Host("MELMEVEX_XREFOpenDrawing"))
    End Sub

    <Fact>
    Public Sub DrawingAlreadyOpenIsRefused()
        Dim drawing As String = User.Drawing(folder, "open.dwg", "XREF|roof|roof.dwg|Unloaded")
        ' The file that the user picks is the same as hostPath, and that leads to the refusal
        ' message asserted below.
        OpenDialogLITE.hostPath = drawing
        Using user As New User
            user.Does(Of OpenDialogLITE)(Sub(d) User.Part(d, "btn_Load").PerformClick())
            user.Picks(drawing)
            user.Answers()
            ' The open command runs before the dialog command. Only the messages are checked, not
            ' the output.
            Host("MELMEVEX_XREFOpenDrawing", "MELMEVEX_XREFDialog")
            Assert.Equal({"Selected file is already open or is read only, cannot proceed further." & vbLf & "Please close the file or change the read/write status and try again."}, user.Messages)
            Assert.Equal(0, user.Pending)
        End Using
    End Sub
End Class
