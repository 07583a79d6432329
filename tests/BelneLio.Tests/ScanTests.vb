Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The dialog's scan of a drawing, its lists and its Save Only, driven as a user does.</summary>
Public Class ScanTests
    ''' <summary>
    ''' xUnit builds a new ScanTests for each test, so each test gets its own folder and its
    ''' drawings can't clash with another test's.
    ''' </summary>
    Private ReadOnly folder As String = User.NewFolder()

    ''' <summary>
    ''' host.dwg: site (loaded, itself referencing deep_nest), roof (unloaded), gone (missing) and a
    ''' loaded image.
    ''' </summary>
    Private Function SiteDrawing() As String
        ' site.dwg holds one loaded xref, so deep_nest becomes a nested reference of host, reached
        ' only through site.
        User.Drawing(folder, "site.dwg", "XREF|deep_nest|deep_nest.dwg|Loaded")
        ' These files exist, so the loaded references to them resolve, and they reference nothing
        ' further; gone.dwg is never made, so gone is not found.
        User.Drawing(folder, "deep_nest.dwg")
        User.Drawing(folder, "roof.dwg")
        User.Drawing(folder, "logo.png")
        ' The blank line is skipped in the scan and is dropped when Save Only writes the drawing
        ' back, as SaveOnlyLoadsAndUnloadsTheCheckedReferences checks.
        Return User.Drawing(folder, "host.dwg", "XREF|site|site.dwg|Loaded", "XREF|roof|roof.dwg|Unloaded", "XREF|gone|gone.dwg|Loaded", "", "IMAGE|logo|logo.png|Loaded")
    End Function

    ''' <summary>Selects a drawing in the dialog, answering as many message boxes as given.</summary>
    Private Shared Function Selects(dlg As BelneLio.OpenDialogLITE, drawing As String, Optional messages As Integer = 0) As List(Of String)
        Using user As New User
            ' The pick and the answers are given before the click that asks for them.
            user.Picks(drawing)
            For m As Integer = 1 To messages
                user.Answers()
            Next
            User.Part(dlg, "btn_Load").PerformClick()
            ' Every queued pick and answer was used, so the count passed as messages must equal
            ' the message boxes this selection shows.
            Assert.Equal(0, user.Pending)
            Return user.Messages
        End Using
    End Function

    <Fact>
    Public Sub ScanListsEachReferenceByItsState()
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            ' An empty result means the scan of host.dwg showed no message box.
            Assert.Empty(Selects(dlg, SiteDrawing()))
            Assert.Equal("Current Selected Drawing: host.dwg", User.Part(dlg, "lblDrawing").Text)
            ' Xrefs are listed by block name, the image by the file name of its path.
            Assert.Equal({"site", "logo.png"}, User.Entries(dlg, "XrefListLoaded"))
            Assert.Equal({"roof"}, User.Entries(dlg, "XrefListUnloaded"))
            ' gone comes first; deep_nest is only reached once site's own file is read.
            Assert.Equal({"gone (File Not Found)", "deep_nest (Nested Reference)"}, User.Entries(dlg, "ErrorList"))

            ' A second selection replaces the lists: an unloaded PDF underlay can't be loaded here.
            User.Drawing(folder, "plan.pdf")
            ' plan.pdf exists but is unloaded, so it goes to the error list; model.dwf is never
            ' made, so it is not found though marked Loaded, and it is listed first although the
            ' PDF line comes first.
            Assert.Empty(Selects(dlg, User.Drawing(folder, "sheet.dwg", "PDF|plan|plan.pdf|Unloaded", "DWF|model|model.dwf|Loaded")))
            Assert.Empty(User.Entries(dlg, "XrefListLoaded"))
            Assert.Empty(User.Entries(dlg, "XrefListUnloaded"))
            Assert.Equal({"model.dwf (File Not Found)", "plan.pdf (Unloaded - Open DWG to Reload)"}, User.Entries(dlg, "ErrorList"))

            ' Relative paths keep their folders: ..\roof.dwg and ..\img\logo.png from a drawing in sheets.
            User.Drawing(IO.Directory.CreateDirectory(IO.Path.Combine(folder, "img")).FullName, "logo.png")
            Dim sheets As String = IO.Directory.CreateDirectory(IO.Path.Combine(folder, "sheets")).FullName
            Assert.Empty(Selects(dlg, User.Drawing(sheets, "plan.dwg", "XREF|roof|..\roof.dwg|Unloaded", "IMAGE|logo|..\img\logo.png|Loaded")))
            ' logo.png resolves through ..\img from the sheets folder, so it is loaded and the
            ' error list stays empty.
            Assert.Equal({"logo.png"}, User.Entries(dlg, "XrefListLoaded"))
            Assert.Equal({"roof"}, User.Entries(dlg, "XrefListUnloaded"))
            Assert.Empty(User.Entries(dlg, "ErrorList"))
        End Using
    End Sub

    <Fact>
    Public Sub ScanListsFiveEntriesAndTellsOfTheRest()
        For Each name As String In {"a", "b", "c", "d", "e", "f"}
            User.Drawing(folder, name & ".png")
        Next
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            Selects(dlg, User.Drawing(folder, "many.dwg", Array.ConvertAll({"a", "b", "c", "d", "e", "f"}, Function(n) "IMAGE|" & n & "|" & n & ".png|Loaded")))
            ' Only the first five are listed; f is left out.
            Assert.Equal({"a.png", "b.png", "c.png", "d.png", "e.png"}, User.Entries(dlg, "XrefListLoaded"))
            ' The sixth reference shows as a notice in the error list, not by name, and LinkLabel1
            ' becomes visible.
            Assert.Equal({"***Drawing contains additional references - Get full version for unlimited references!***"}, User.Entries(dlg, "ErrorList"))
            Assert.True(CType(User.Part(dlg, "LinkLabel1"), Control).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TrackNestedReferencesNamesTheParent()
        Dim host As String = SiteDrawing()
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            Selects(dlg, host)
            ' Tracking takes effect at the next selection, which the dialog asks for.
            Using user As New User
                user.Answers()
                ' Checking the box shows one message box, which the answer queued above dismisses.
                User.Part(dlg, "chbxTrack").Checked = True
                Assert.Equal({"Reselect Drawing File to Run Track Changes... "}, user.Messages)
            End Using
            Selects(dlg, host)
            ' After reselecting, the nested entry names site, the loaded xref whose file
            ' references deep_nest.
            Assert.Equal({"gone (File Not Found)", "deep_nest (Nested Reference) - [Parent File: site ]"}, User.Entries(dlg, "ErrorList"))
            ' A loaded reference after the parent, that doesn't hold the nested one, keeps the parent found.
            Selects(dlg, User.Drawing(folder, "two.dwg", "XREF|site|site.dwg|Loaded", "XREF|roof|roof.dwg|Loaded"))
            Assert.Equal({"deep_nest (Nested Reference) - [Parent File: site ]"}, User.Entries(dlg, "ErrorList"))
        End Using
    End Sub

    <Fact>
    Public Sub SaveOnlyLoadsAndUnloadsTheCheckedReferences()
        Dim host As String = SiteDrawing()
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            Selects(dlg, host)
            ' Checks roof to load, and site and logo.png to unload.
            User.Part(dlg, "XrefListUnloaded").SetItemChecked(0, True)
            User.Part(dlg, "XrefListLoaded").SetItemChecked(0, True)
            User.Part(dlg, "XrefListLoaded").SetItemChecked(1, True)
            Using user As New User
                user.Answers()
                User.Part(dlg, "btnSave").PerformClick()
                ' Two unloaded (site, logo) and one loaded (roof) are reported in a single message
                ' box, with the drawing's path.
                Assert.Equal({vbLf & "2 references unloaded and " & vbLf & "1 reference loaded in " & host}, user.Messages)
            End Using
            ' gone is written back unchanged, and the blank line of host.dwg is not written.
            Assert.Equal({"XREF|site|site.dwg|Unloaded", "XREF|roof|roof.dwg|Loaded", "XREF|gone|gone.dwg|Loaded", "IMAGE|logo|logo.png|Unloaded"}, IO.File.ReadAllLines(host))
            ' Save Only resets the dialog: both lists are emptied and the label goes back to NONE.
            Assert.Empty(User.Entries(dlg, "XrefListLoaded"))
            Assert.Empty(User.Entries(dlg, "XrefListUnloaded"))
            Assert.Equal("Current Selected Drawing: NONE", User.Part(dlg, "lblDrawing").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListToolsSortCheckClearAndInvert()
        User.Drawing(folder, "zeta.dwg")
        User.Drawing(folder, "alpha.dwg")
        User.Drawing(folder, "z.png")
        User.Drawing(folder, "a.png")
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            Selects(dlg, User.Drawing(folder, "tools.dwg", "XREF|zeta|zeta.dwg|Unloaded", "XREF|alpha|alpha.dwg|Unloaded", "IMAGE|z|z.png|Loaded", "IMAGE|a|a.png|Loaded"))
            ' Each row names a list, then its sort, check-all, clear-all and invert buttons.
            For Each tools As String() In {New String() {"XrefListUnloaded", "XR1Srt", "XR1SelAll", "XR1SelNon", "XR1Inv"}, New String() {"XrefListLoaded", "XR2Sort", "XR2SelAll", "XR2SelNon", "XR2Inv"}}
                Dim list As String = tools(0)
                ' Both lists start in line order, zeta before alpha and z.png before a.png, so
                ' sorting brings the second entry to the top.
                Dim first As String = User.Entries(dlg, list)(1)
                User.Part(dlg, tools(1)).PerformClick()
                Assert.Equal(first, User.Entries(dlg, list)(0))
                User.Part(dlg, tools(2)).PerformClick()
                ' A leading * in Entries marks a checked item.
                Assert.All(User.Entries(dlg, list), Sub(entry) Assert.StartsWith("*", entry))
                User.Part(dlg, tools(3)).PerformClick()
                Assert.All(User.Entries(dlg, list), Sub(entry) Assert.DoesNotContain("*", entry))
                ' With only the first item checked, invert leaves the first unchecked and the
                ' second checked, as the next two asserts require.
                User.Part(dlg, list).SetItemChecked(0, True)
                User.Part(dlg, tools(4)).PerformClick()
                Assert.Equal({User.Entries(dlg, list)(0), "*" & User.Entries(dlg, list)(1).TrimStart("*"c)}, User.Entries(dlg, list))
                Assert.DoesNotContain("*", User.Entries(dlg, list)(0))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ErrorPathsAreReportedToTheUser()
        Using dlg As New BelneLio.OpenDialogLITE
            dlg.Show()
            ' A drawing with no lines: the single message box says there is nothing to list.
            Assert.Equal({"Selected drawing does not contain any references. Please select a different drawing. "}, Selects(dlg, User.Drawing(folder, "empty.dwg"), 1))

            ' The line is not a reference line, so the drawing can't be read; two message boxes
            ' follow and no drawing stays selected.
            Dim messages As List(Of String) = Selects(dlg, User.Drawing(folder, "notes.dwg", "just some notes"), 2)
            Assert.StartsWith("Cannot read file from disk: ", messages(0))
            Assert.Equal("Current Selected Drawing: NONE", User.Part(dlg, "lblDrawing").Text)

            Using user As New User
                user.Answers()
                ' Save Only with no drawing selected and nothing checked.
                User.Part(dlg, "btnSave").PerformClick()
                Assert.Equal({"Please check an XREF to load or unload... "}, user.Messages)
            End Using

            ' Immutable, as the tests run as root, who may write to a file that is only read-only.
            Dim readOnlyDrawing As String = User.Drawing(folder, "readonly.dwg", "XREF|roof|roof.dwg|Unloaded")
            ' The flag is set before the selection, whose single message box is the
            ' already-open-or-read-only notice.
            Process.Start("chattr", "+i " & readOnlyDrawing).WaitForExit()
            Try
                Assert.Equal({"Selected file is already open or is read only, cannot proceed further." & vbLf & "Please close the file or change the read/write status and try again."}, Selects(dlg, readOnlyDrawing, 1))
            Finally
                ' Cleared in Finally, so a failed assertion leaves no immutable file behind in the
                ' folder.
                Process.Start("chattr", "-i " & readOnlyDrawing).WaitForExit()
            End Try
        End Using
    End Sub
End Class
