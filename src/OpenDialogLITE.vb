' Shows a modal AutoCAD dialog for picking a drawing file on disk. The file is read into a side
' database without opening it in the editor, and its attached drawings, raster images and
' DWF/PDF/DGN underlays are sorted into a loaded list, an unloaded list and a problem list.
' btn_Load_Click drives the scan: CheckXREFFile classifies each top-level attachment,
' GetNestedXREFParentFile names a nested file's parent when tracking is checked, and
' GetOtherNestedFiles walks attached drawings recursively, with shared counters capping the
' counted entries at five per scan. The save buttons reread the file, let LoadUnloadXREFs apply
' the checked load and unload changes, and save it in place. Opening the drawing goes through the
' Open command, which reads the shared hostPath after the dialog has closed.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices.DwgFilerType
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Forms

''' <summary>
''' All scan state lives in the Shared fields below rather than in the instance. A new dialog opened
''' by XREFDialog therefore still sees hostPath and the counters from the previous one until its own
''' Load resets the counters.
''' </summary>
Public Class OpenDialogLITE
    ''' <summary>
    ''' Full path of the drawing picked in the last Load. It is Shared so the Shared Open command,
    ''' which runs after this dialog has been disposed, can still open it. CheckXREFFile,
    ''' GetNestedXREFParentFile, GetOtherNestedFiles and ConvertPaths also use its folder to resolve
    ''' relative reference paths.
    ''' </summary>
    Public Shared hostPath As String = Nothing
    ''' <summary>
    ''' File name part of hostPath. Graph nodes whose name, stripped of its folder, equals this
    ''' value are treated as the host drawing itself and skipped.
    ''' </summary>
    Public Shared docname As String = Nothing
    ''' <summary>
    ''' Total entries in the three lists after the last Load. It is taken before the
    ''' additional-references notice is appended, so that line is not counted.
    ''' </summary>
    Public Shared XREFCount As Integer = 0
    ''' <summary>
    ''' Entries added during the current scan. Every scan add is guarded by a refcnt &lt; 5 check,
    ''' so it stops at 5. Entries rejected as duplicates by CheckErrorList do not raise it.
    ''' </summary>
    Private Shared refcnt As Integer = 0
    ''' <summary>
    ''' Counts tracked parent lookups and tracked nested entries. Once it is 1,
    ''' GetNestedXREFParentFile returns Nothing at once and GetOtherNestedFiles adds no tracked
    ''' entries, so at most one entry per scan carries a "Parent File" label.
    ''' </summary>
    Private Shared trckcnt As Integer = 0
    ''' <summary>
    ''' Counts references skipped because refcnt had already reached 5. Any nonzero value makes Load
    ''' append the notice line to ErrorList and show LinkLabel1.
    ''' </summary>
    Private Shared addRefs As Integer = 0

    Private Sub OpenDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists start empty, so the label starts with no drawing selected.
        lblDrawing.Text = "Current Selected Drawing: NONE"

    End Sub

    ''' <summary>
    ''' Scans the chosen drawing and fills XrefListLoaded, XrefListUnloaded and ErrorList. Each
    ''' click clears all three lists and resets the counters first, so results from two drawings
    ''' never mix. The picked path is kept in hostPath and docname for the save and open buttons.
    ''' </summary>
    Private Sub btn_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Load.Click

        ' The active document is used only for its Name, to choose the folder the file dialog
        ' starts in.
        Dim mdiActiveDocument As Document = acadApp.DocumentManager.MdiActiveDocument
        ' The counters are reset per click, so the five-entry cap and the single tracked parent
        ' apply to each scan and not to the dialog's lifetime.
        refcnt = 0
        trckcnt = 0
        addRefs = 0
        LinkLabel1.Visible = False

        XREFCount = 0
        XrefListLoaded.Items.Clear()
        XrefListUnloaded.Items.Clear()
        ErrorList.Items.Clear()
        ' For a drawing that has never been saved, Name has no folder, and GetFullPath resolves it
        ' against the process's current directory.
        Dim fpath As String = System.IO.Path.GetFullPath(mdiActiveDocument.Name)
        ' Keeps the trailing backslash. For "C:\p\h.dwg", LastIndexOf gives 4 and indx is 5;
        ' removing everything from index 5 leaves "C:\p\".
        Dim indx As Integer = fpath.LastIndexOf("\") + 1
        Dim directoryPath As String = fpath.Remove(indx, fpath.Length - indx)
        Dim myStream As System.IO.Stream = Nothing
        Dim xrefDb As Database = Nothing
        Dim fileDialog As New OpenFileDialog()

        fileDialog.InitialDirectory = directoryPath
        fileDialog.Filter = "dwg files (*.dwg)|*.dwg"

        fileDialog.FilterIndex = 2
        ' RestoreDirectory puts the process's current directory back after the dialog closes, so
        ' the GetFullPath call above behaves the same on the next click.
        fileDialog.RestoreDirectory = True

        ' Cancelling the file dialog leaves the just-cleared lists empty and hostPath as it was.
        If fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            hostPath = fileDialog.FileName
            docname = System.IO.Path.GetFileName(hostPath)

            ' SafeFileName is the picked name without its folder; it is only shown in the label.
            Dim myFileName As String = fileDialog.SafeFileName
            lblDrawing.Text = "Current Selected Drawing: " & myFileName

            ' The exclusive-open test runs before anything is read. The save buttons later
            ' overwrite this same path, so a file open elsewhere or marked read-only stops the
            ' dialog here.
            If FileInUse(hostPath) = True Then
                MsgBox("Selected file is already open or is read only, cannot proceed further." + ControlChars.Lf + "Please close the file or change the read/write status and try again.")
                ' Closing ends the whole operation; the user must run XREFDialog again.
                Me.Close()
            Else
                Try
                    ' The stream only proves the file can be opened. ReadDwgFile reads the data
                    ' into xrefDb separately, and the Finally block closes the stream.
                    myStream = fileDialog.OpenFile()

                    If (myStream IsNot Nothing) Then
                        ' The two False arguments create an empty database with no default objects
                        ' that is not tied to a document. Reading the file into it therefore does
                        ' not open the drawing in the editor.
                        xrefDb = New Database(False, False)
                        ' FileShare.Read lets other readers share the file during the scan. The
                        ' empty string is the password argument.
                        xrefDb.ReadDwgFile(hostPath, System.IO.FileShare.Read, False, "")
                        Dim tr2 As Transaction = xrefDb.TransactionManager.StartTransaction

                        Using tr2

                            ' The host's xref graph has one node per drawing in its reference
                            ' tree, the host included. That is why the loop below has to skip the
                            ' host by name.
                            Dim oXrfGrf As XrefGraph = xrefDb.GetHostDwgXrefGraph(False)
                            oXrfGrf.InitializeLifetimeService()

                            ' A drawing with no attached drawings can still hold images or
                            ' underlays, so the dictionary scans further down run whether or not
                            ' the graph has nodes.
                            If (oXrfGrf.NumNodes > 0) Then

                                Dim i As Integer

                                For i = 0 To oXrfGrf.NumNodes - 1

                                    Dim oXrfNode As XrefGraphNode = oXrfGrf.GetXrefNode(i)

                                    ' Node names may carry a folder. "sub\a.dwg" gives index 3 and
                                    ' "a.dwg" after Remove(0, 4). A name without a backslash gives
                                    ' -1, so Remove(0, 0) leaves it unchanged.
                                    Dim indx2 As Integer = oXrfNode.Name.LastIndexOf("\")
                                    Dim filename As String = oXrfNode.Name.Remove(0, indx2 + 1)

                                    ' Once five entries exist, each remaining node only raises
                                    ' addRefs, and GetOtherNestedFiles is not called for it. For
                                    ' example, a host with seven found top-level drawings and
                                    ' nothing inside them lists five and ends with addRefs at 2.
                                    If (refcnt < 5) Then
                                        ' The host node is recognised only by its stripped name
                                        ' matching the picked file's name.
                                        If filename <> docname Then
                                            If oXrfNode.IsNested = False Then
                                                Dim refrev As Integer = 0
                                                ' CheckXREFFile returns 0 when an xref block of this
                                                ' name exists and its file is on disk. It returns 1
                                                ' when the block exists but the file is missing, and
                                                ' 2 when no xref block has this name.
                                                refrev = CheckXREFFile(xrefDb, filename)

                                                If refrev = 0 Then
                                                    ' A found drawing goes to the unloaded or loaded
                                                    ' list according to the node's status. Only these
                                                    ' two checkable lists feed LoadUnloadXREFs.
                                                    If oXrfNode.XrefStatus = XrefStatus.Unloaded Then
                                                        XrefListUnloaded.Items.Add(filename)
                                                        refcnt += 1
                                                    Else
                                                        XrefListLoaded.Items.Add(filename)
                                                        refcnt += 1
                                                    End If
                                                ElseIf refrev = 1 Then
                                                    ' CheckErrorList keeps one line per message text, so
                                                    ' the same missing file reached twice is listed and
                                                    ' counted once.
                                                    If CheckErrorList(filename & " (File Not Found)") = False Then
                                                        ErrorList.Items.Add(filename & " (File Not Found)")
                                                        refcnt += 1
                                                    End If

                                                ElseIf refrev = 2 Then
                                                    ' Code 2 means the graph has the node, but the block
                                                    ' table has no xref record with that name.
                                                    If CheckErrorList(filename & " (Unreferenced XREF)") = False Then
                                                        ErrorList.Items.Add(filename & " (Unreferenced XREF)")
                                                        refcnt += 1
                                                    End If
                                                End If
                                            Else
                                                ' A nested node whose file name occurs anywhere in
                                                ' hostPath is not listed, for example the host
                                                ' drawing reached again through a nested chain.
                                                If hostPath.Contains(filename) = False Then

                                                    Dim strg As String = Nothing
                                                    ' The parent lookup happens only with tracking
                                                    ' checked. Tracking changes the entry's label, not
                                                    ' whether the entry appears.
                                                    If chbxTrack.Checked = True Then
                                                        Dim pFile As String = " - [Parent File: Unable to Track ]"
                                                        ' Receives the full node name of the drawing that
                                                        ' attaches this file directly. It receives Nothing
                                                        ' when no parent is found or when a parent was
                                                        ' already reported in this scan.
                                                        Dim parentFile As String = GetNestedXREFParentFile(xrefDb, filename)

                                                        If parentFile <> Nothing Then
                                                            pFile = parentFile
                                                        End If
                                                        ' strg gets a value only when a parent was resolved.
                                                        ' Otherwise it stays Nothing, which & treats as an
                                                        ' empty string, and the entry reads just "name
                                                        ' (Nested Reference)".
                                                        If pFile <> " - [Parent File: Unable to Track ]" Then
                                                            ' For example, parent "sub\site.dwg" and file
                                                            ' "a.dwg" give "a.dwg (Nested Reference) - [Parent
                                                            ' File: sub\site.dwg ]".
                                                            strg = " - [Parent File: " & pFile & " ]"
                                                        End If
                                                    End If

                                                    If CheckErrorList(filename & " (Nested Reference)" & strg) = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference)" & strg)
                                                        refcnt += 1
                                                    End If

                                                End If
                                            End If
                                            ' Runs for every non-host node within the cap, whether
                                            ' top-level or nested and whatever its status. It
                                            ' lists the images, underlays and further drawings
                                            ' found inside that node's file.
                                            GetOtherNestedFiles(xrefDb, i)
                                        End If
                                    Else
                                        addRefs += 1
                                    End If
                                Next
                            End If

                            ' Iterate the DBDictionary
                            Dim sDictionaryName As String
                            ' The named objects dictionary holds one subdictionary per kind of
                            ' external file. Each is looked up only if present, because a drawing
                            ' without images or underlays has no such entry.
                            Dim nod As DBDictionary = CType(tr2.GetObject(xrefDb.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                            sDictionaryName = "ACAD_IMAGE_DICT"

                            If nod.Contains(sDictionaryName) Then
                                Dim dictDics As DBDictionary = CType(tr2.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                ' The entries are image definitions, one per image file rather
                                ' than one per placed image, so an image inserted many times is
                                ' listed once.
                                For Each dictEntry As DBDictionaryEntry In dictDics

                                    ' The cap applies entry by entry here too; each entry skipped
                                    ' raises addRefs.
                                    If refcnt < 5 Then
                                        Dim imageDef As RasterImageDef = CType(tr2.GetObject(dictEntry.Value, OpenMode.ForRead), RasterImageDef)
                                        Dim indx2 As Integer = imageDef.ActiveFileName.LastIndexOf("\")
                                        Dim filename As String = imageDef.ActiveFileName.Remove(0, indx2 + 1)
                                        ' The shown name comes from ActiveFileName, while the
                                        ' existence test uses SourceFileName resolved by
                                        ' ConvertPaths.
                                        Dim fullname As String = ConvertPaths(hostPath, imageDef.SourceFileName)


                                        ' A found image goes to the list matching IsLoaded, so it
                                        ' can be loaded or unloaded from the dialog. A missing
                                        ' image appears only in ErrorList.
                                        If System.IO.File.Exists(fullname) = True Then
                                            If imageDef.IsLoaded Then
                                                XrefListLoaded.Items.Add(filename)
                                                refcnt += 1
                                            Else
                                                XrefListUnloaded.Items.Add(filename)
                                                refcnt += 1
                                            End If
                                        Else
                                            If CheckErrorList(filename & " (File Not Found)") = False Then
                                                ErrorList.Items.Add(filename & " (File Not Found)")
                                                refcnt += 1
                                            End If
                                        End If
                                    Else
                                        addRefs += 1
                                    End If

                                Next
                            End If
                            ' DWF underlays follow the image pattern, with names taken from
                            ' SourceFileName. An unloaded underlay goes to ErrorList instead of
                            ' XrefListUnloaded, since LoadUnloadXREFs can unload underlays but has
                            ' no step that loads them.
                            sDictionaryName = "ACAD_DWFDEFINITIONS"
                            If nod.Contains(sDictionaryName) Then
                                Dim dictDics As DBDictionary = CType(tr2.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                For Each dictEntry As DBDictionaryEntry In dictDics

                                    If refcnt < 5 Then
                                        Dim dwfDef As DwfDefinition = CType(tr2.GetObject(dictEntry.Value, OpenMode.ForRead), DwfDefinition)
                                        Dim indx2 As Integer = dwfDef.SourceFileName.LastIndexOf("\")
                                        Dim filename As String = dwfDef.SourceFileName.Remove(0, indx2 + 1)
                                        Dim fullname As String = ConvertPaths(hostPath, dwfDef.SourceFileName)

                                        If System.IO.File.Exists(fullname) = True Then

                                            If dwfDef.Loaded Then
                                                XrefListLoaded.Items.Add(filename)
                                                refcnt += 1
                                            Else
                                                If CheckErrorList(filename & " (Unloaded - Open DWG to Reload)") = False Then
                                                    ErrorList.Items.Add(filename & " (Unloaded - Open DWG to Reload)")
                                                    refcnt += 1
                                                End If
                                            End If
                                        Else
                                            If CheckErrorList(filename & " (File Not Found)") = False Then
                                                ErrorList.Items.Add(filename & " (File Not Found)")
                                                refcnt += 1
                                            End If
                                        End If
                                    Else
                                        addRefs += 1
                                    End If

                                Next
                            End If

                            ' PDF underlays are handled exactly like the DWF underlays above.
                            sDictionaryName = "ACAD_PDFDEFINITIONS"
                            If nod.Contains(sDictionaryName) Then
                                Dim dictDics As DBDictionary = CType(tr2.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                For Each dictEntry As DBDictionaryEntry In dictDics

                                    If refcnt < 5 Then
                                        Dim pdfDef As PdfDefinition = CType(tr2.GetObject(dictEntry.Value, OpenMode.ForRead), PdfDefinition)
                                        Dim indx2 As Integer = pdfDef.SourceFileName.LastIndexOf("\")
                                        Dim filename As String = pdfDef.SourceFileName.Remove(0, indx2 + 1)
                                        Dim fullname As String = ConvertPaths(hostPath, pdfDef.SourceFileName)

                                        If System.IO.File.Exists(fullname) = True Then

                                            If pdfDef.Loaded Then
                                                XrefListLoaded.Items.Add(filename)
                                                refcnt += 1
                                            Else
                                                If CheckErrorList(filename & " (Unloaded - Open DWG to Reload)") = False Then
                                                    ErrorList.Items.Add(filename & " (Unloaded - Open DWG to Reload)")
                                                    refcnt += 1
                                                End If
                                            End If
                                        Else
                                            If CheckErrorList(filename & " (File Not Found)") = False Then
                                                ErrorList.Items.Add(filename & " (File Not Found)")
                                                refcnt += 1
                                            End If
                                        End If
                                    Else
                                        addRefs += 1
                                    End If

                                Next
                            End If

                            ' DGN underlays are handled exactly like the DWF underlays above.
                            sDictionaryName = "ACAD_DGNDEFINITIONS"

                            If nod.Contains(sDictionaryName) Then
                                Dim dictDics As DBDictionary = CType(tr2.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                For Each dictEntry As DBDictionaryEntry In dictDics

                                    If refcnt < 5 Then
                                        Dim dgnDef As DgnDefinition = CType(tr2.GetObject(dictEntry.Value, OpenMode.ForRead), DgnDefinition)
                                        Dim indx2 As Integer = dgnDef.SourceFileName.LastIndexOf("\")
                                        Dim filename As String = dgnDef.SourceFileName.Remove(0, indx2 + 1)
                                        Dim fullname As String = ConvertPaths(hostPath, dgnDef.SourceFileName)

                                        If System.IO.File.Exists(fullname) = True Then

                                            If dgnDef.Loaded Then
                                                XrefListLoaded.Items.Add(filename)
                                                refcnt += 1
                                            Else
                                                If CheckErrorList(filename & " (Unloaded - Open DWG to Reload)") = False Then
                                                    ErrorList.Items.Add(filename & " (Unloaded - Open DWG to Reload)")
                                                    refcnt += 1
                                                End If
                                            End If
                                        Else
                                            If CheckErrorList(filename & " (File Not Found)") = False Then
                                                ErrorList.Items.Add(filename & " (File Not Found)")
                                                refcnt += 1
                                            End If
                                        End If
                                    Else
                                        addRefs += 1
                                    End If

                                Next
                            End If

                            ' The transaction only read objects; committing ends it before the
                            ' database is disposed in Finally.
                            tr2.Commit()
                            tr2.Dispose()
                        End Using

                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only platform runtime exceptions are caught, such as from reading a damaged
                    ' file. The lists keep whatever was added before the failure.
                    MessageBox.Show("Cannot read file from disk: " + ex.Message + ControlChars.CrLf + ex.StackTrace.ToString)
                Finally
                    ' Check this again, since we're paranoid
                    If (myStream IsNot Nothing) Then
                        myStream.Close()
                    End If
                    ' Disposing the side database releases the file read from hostPath.
                    If (xrefDb IsNot Nothing) Then
                        xrefDb.Dispose()
                    End If
                End Try

                ' This runs after the Finally block, so it also runs after a failed read. An empty
                ' result then resets the label, though hostPath keeps the picked path.
                XREFCount = XrefListLoaded.Items.Count + XrefListUnloaded.Items.Count + ErrorList.Items.Count
                If XREFCount <= 0 Then
                    MsgBox("Selected drawing does not contain any references. Please select a different drawing. ")
                    lblDrawing.Text = "Current Selected Drawing: NONE"
                End If

                ' The notice line is added after XREFCount was taken, so it is never counted. It
                ' is the only ErrorList line added without a CheckErrorList test.
                If addRefs > 0 Then
                    ErrorList.Items.Add("***Drawing contains additional references - Get full version for unlimited references!***")
                    LinkLabel1.Visible = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the checked changes to the file, queues the Open command and closes the dialog.
    ''' SendStringToExecute only queues the text, so the command runs after this modal dialog has
    ''' closed, and Open takes the path from the Shared hostPath. The trailing space in the string
    ''' ends the command name like Enter.
    ''' </summary>
    Private Sub btn_SaveOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveOpen.Click

        If XrefListUnloaded.CheckedItems.Count > 0 Or XrefListLoaded.CheckedItems.Count > 0 Then

            ' The file is read again here because the scan's database was disposed at the end of
            ' Load. FileShare.ReadWrite is passed when opening.
            Dim xrefDb As New Database(False, False)
            xrefDb.ReadDwgFile(hostPath, System.IO.FileShare.ReadWrite, False, "")
            ' True makes LoadUnloadXREFs save the database back over hostPath before returning.
            LoadUnloadXREFs(xrefDb, True)
            xrefDb.Dispose()
            Dim mdiActiveDocument As Document = acadApp.DocumentManager.MdiActiveDocument
            ' The arguments mean activate the document, do not wrap up an inactive document, and
            ' do not echo the command.
            mdiActiveDocument.SendStringToExecute("MELMEVEX_XREFOpenDrawing ", True, False, False)
            Me.Close()
        Else
            MsgBox("Please check an XREF to load or unload... ")
        End If

    End Sub

    ''' <summary>
    ''' Does the same write as btn_SaveOpen_Click but keeps the dialog open. The two checkable lists
    ''' are cleared and the label reset, so the user must Load again to see the new states;
    ''' ErrorList and hostPath are kept.
    ''' </summary>
    Private Sub btn_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If XrefListUnloaded.CheckedItems.Count > 0 Or XrefListLoaded.CheckedItems.Count > 0 Then
            Dim xrefDb As New Database(False, False)
            xrefDb.ReadDwgFile(hostPath, System.IO.FileShare.ReadWrite, False, "")
            LoadUnloadXREFs(xrefDb, True)
            xrefDb.Dispose()
            lblDrawing.Text = "Current Selected Drawing: NONE"
            XrefListLoaded.Items.Clear()
            XrefListUnloaded.Items.Clear()
        Else
            MsgBox("Please check an XREF to load or unload... ")
        End If


    End Sub
    ''' <summary>
    ''' Opens the last loaded drawing without writing anything. If no drawing was loaded, hostPath
    ''' is Nothing, File.Exists returns False and Open prints its does-not-exist message.
    ''' </summary>
    Private Sub btnOpenNoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenNoSave.Click
        Dim mdiActiveDocument As Document = acadApp.DocumentManager.MdiActiveDocument
        mdiActiveDocument.SendStringToExecute("MELMEVEX_XREFOpenDrawing ", True, False, False)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Flips each item's check state in the unloaded list, turning the selection for loading inside
    ''' out.
    ''' </summary>
    Private Sub XR1Inv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR1Inv.Click
        Dim r As Integer

        For r = 0 To XrefListUnloaded.Items.Count - 1

            XrefListUnloaded.SetItemChecked(r, Not XrefListUnloaded.GetItemChecked(r))

        Next
    End Sub

    ''' <summary>
    ''' Setting Sorted to True sorts the items once. Setting it back to False keeps that order but
    ''' lets later additions go to the end instead of into sorted position.
    ''' </summary>
    Private Sub XR1Srt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR1Srt.Click
        XrefListUnloaded.Sorted = True
        XrefListUnloaded.Sorted = False
    End Sub

    ''' <summary>
    ''' Checks every item of the unloaded list, marking all of them for loading.
    ''' </summary>
    Private Sub XR1SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR1SelAll.Click
        Dim k As Short

        For k = 0 To XrefListUnloaded.Items.Count - 1
            XrefListUnloaded.SetItemChecked(k, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every check in the unloaded list.
    ''' </summary>
    Private Sub XR1SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR1SelNon.Click
        Dim k As Short

        For k = 0 To XrefListUnloaded.Items.Count - 1
            XrefListUnloaded.SetItemChecked(k, False)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same sort-once step as XR1Srt_Click, for the loaded list.
    ''' </summary>
    Private Sub XR2Sort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR2Sort.Click
        XrefListLoaded.Sorted = True
        XrefListLoaded.Sorted = False
    End Sub

    ''' <summary>
    ''' Checks every item of the loaded list, marking all of them for unloading.
    ''' </summary>
    Private Sub XR2SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR2SelAll.Click
        Dim k As Short

        For k = 0 To XrefListLoaded.Items.Count - 1
            XrefListLoaded.SetItemChecked(k, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every check in the loaded list.
    ''' </summary>
    Private Sub XR2SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR2SelNon.Click
        Dim k As Short

        For k = 0 To XrefListLoaded.Items.Count - 1
            XrefListLoaded.SetItemChecked(k, False)
        Next
    End Sub
    ''' <summary>
    ''' Flips each item's check state in the loaded list.
    ''' </summary>
    Private Sub XR2Inv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XR2Inv.Click
        Dim r As Integer

        For r = 0 To XrefListLoaded.Items.Count - 1

            XrefListLoaded.SetItemChecked(r, Not XrefListLoaded.GetItemChecked(r))

        Next
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click

        ' Leaving through Cancel writes nothing; any file change happens only in the save buttons.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub
    Private Sub btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Help.Click

        Using helpDialog As New HelpDialogExt

            ' Going through the platform's ShowModalDialog makes the help window modal to the main
            ' application window; Using disposes it when it closes.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(helpDialog)

        End Using

    End Sub

    Private Sub chbxTrack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbxTrack.CheckedChanged
        ' Tracking only affects the labels built during Load. Turning it on while lists are filled
        ' asks the user to load the drawing again; turning it off shows no message.
        If chbxTrack.Checked = True Then
            If XrefListLoaded.Items.Count > 0 Or XrefListUnloaded.Items.Count > 0 Or ErrorList.Items.Count > 0 Then

                MsgBox("Reselect Drawing File to Run Track Changes... ")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns True when the file cannot be opened for writing with FileShare.None, whatever the exception.
    ''' Returns False only after a successful exclusive open and close.
    ''' </summary>
    Private Shared Function FileInUse(ByVal sFile As String) As Boolean
        Try
            ' FileMode.Open also fails for a file that does not exist, which this function then
            ' reports as in use.
            Dim f As System.IO.FileStream = System.IO.File.Open(sFile, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
            f.Close()
            f.Dispose()
            f = Nothing
        Catch
            Return True
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Matches the checked names of both lists against xref block names and image and underlay file
    ''' names in xrefDb. Items checked in XrefListUnloaded are reloaded and items checked in
    ''' XrefListLoaded are unloaded. The changes are committed, saved back to hostPath when save is
    ''' True, and the counts are reported in a message box.
    ''' </summary>
    Private Sub LoadUnloadXREFs(ByVal xrefDb As Database, ByVal save As Boolean)
        Dim xlist As String = Nothing
        Dim ulist As String = Nothing
        ' All changes go through one transaction and are committed together before the save.
        Using xrefTrans As Transaction = xrefDb.TransactionManager.StartTransaction()

            Dim unloadXrefIds, reloadXrefIds As ObjectIdCollection
            unloadXrefIds = New ObjectIdCollection
            reloadXrefIds = New ObjectIdCollection

            Dim oBT As BlockTable = xrefDb.BlockTableId.GetObject(OpenMode.ForWrite)

            ' Each xref block record is compared with every checked item by exact string equality
            ' on its block name. Records matching no checked item are left alone.
            For Each oId As ObjectId In oBT
                Dim oBTR As BlockTableRecord = oId.GetObject(OpenMode.ForWrite)

                If oBTR.IsFromExternalReference Then
                    If XrefListUnloaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListUnloaded.CheckedItems

                            If cItm = oBTR.Name Then
                                reloadXrefIds.Add(oId)

                            End If
                        Next
                    End If
                    If XrefListLoaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListLoaded.CheckedItems

                            If cItm = oBTR.Name Then
                                unloadXrefIds.Add(oId)

                            End If
                        Next
                    End If
                End If
            Next

            ' Ids are collected first and handed over in one ReloadXrefs call and one UnloadXrefs
            ' call. The outer checks only skip a call when nothing was checked or nothing matched.
            If XrefListUnloaded.CheckedItems.Count > 0 Then
                If reloadXrefIds.Count > 0 Then
                    xrefDb.ReloadXrefs(reloadXrefIds)
                End If
            End If

            If XrefListLoaded.CheckedItems.Count > 0 Then
                If unloadXrefIds.Count > 0 Then
                    xrefDb.UnloadXrefs(unloadXrefIds)
                End If
            End If
            ' Iterate the DBDictionary
            Dim sDictionaryName As String
            ' Images can go either way: a name checked in XrefListUnloaded loads the definition,
            ' and one checked in XrefListLoaded unloads it. Names come from ActiveFileName, as in
            ' the scan.
            Dim nod As DBDictionary = CType(xrefTrans.GetObject(xrefDb.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            sDictionaryName = "ACAD_IMAGE_DICT"
            If nod.Contains(sDictionaryName) Then
                Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForWrite), DBDictionary)
                For Each dictEntry As DBDictionaryEntry In dictDics
                    Dim imageDef As RasterImageDef = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForWrite), RasterImageDef)
                    Dim indx2 As Integer = imageDef.ActiveFileName.LastIndexOf("\")
                    Dim filename As String = imageDef.ActiveFileName.Remove(0, indx2 + 1)

                    If XrefListUnloaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListUnloaded.CheckedItems

                            If cItm = filename Then
                                imageDef.Load()

                            End If
                        Next
                    End If

                    If XrefListLoaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListLoaded.CheckedItems

                            If cItm = filename Then
                                imageDef.Unload(False)

                            End If
                        Next
                    End If
                Next


            End If
            ' Underlays are only unloaded, and only when checked in XrefListLoaded, the only
            ' checkable list the scan puts underlays in.
            sDictionaryName = "ACAD_DWFDEFINITIONS"
            If nod.Contains(sDictionaryName) Then
                Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForWrite), DBDictionary)
                For Each dictEntry As DBDictionaryEntry In dictDics
                    Dim dwfDef As DwfDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForWrite), DwfDefinition)
                    Dim indx2 As Integer = dwfDef.ActiveFileName.LastIndexOf("\")
                    Dim filename As String = dwfDef.ActiveFileName.Remove(0, indx2 + 1)
                    If XrefListLoaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListLoaded.CheckedItems

                            If cItm = filename Then
                                ' After the unload, every dependent found through the definition's
                                ' persistent reactors that is a DWF reference is opened for write
                                ' and marked graphics-modified, so it is redrawn without the
                                ' unloaded content.
                                dwfDef.Unload()
                                Dim dependentIds As ObjectIdCollection = dwfDef.GetPersistentReactorIds()
                                For Each dependId As ObjectId In dependentIds
                                    Dim dependObj As DBObject = xrefTrans.GetObject(dependId, OpenMode.ForRead)
                                    If TypeOf dependObj Is DwfReference Then
                                        Dim dwfRef As DwfReference = TryCast(dependObj, DwfReference)
                                        dwfRef.UpgradeOpen()
                                        dwfRef.RecordGraphicsModified(True)
                                    End If
                                Next

                            End If
                        Next
                    End If

                Next
            End If
            ' PDF underlays use the same unload-and-mark-dependents step as the DWF ones.
            sDictionaryName = "ACAD_PDFDEFINITIONS"
            If nod.Contains(sDictionaryName) Then
                Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForWrite), DBDictionary)
                For Each dictEntry As DBDictionaryEntry In dictDics
                    Dim pdfDef As PdfDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForWrite), PdfDefinition)
                    Dim indx2 As Integer = pdfDef.ActiveFileName.LastIndexOf("\")
                    Dim filename As String = pdfDef.ActiveFileName.Remove(0, indx2 + 1)

                    If XrefListLoaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListLoaded.CheckedItems

                            If cItm = filename Then
                                pdfDef.Unload()
                                Dim dependentIds As ObjectIdCollection = pdfDef.GetPersistentReactorIds()
                                For Each dependId As ObjectId In dependentIds
                                    Dim dependObj As DBObject = xrefTrans.GetObject(dependId, OpenMode.ForRead)
                                    If TypeOf dependObj Is PdfReference Then
                                        Dim pdfRef As PdfReference = TryCast(dependObj, PdfReference)
                                        pdfRef.UpgradeOpen()
                                        pdfRef.RecordGraphicsModified(True)
                                    End If
                                Next

                            End If
                        Next
                    End If

                Next
            End If

            ' DGN underlays use the same unload-and-mark-dependents step as the DWF ones.
            sDictionaryName = "ACAD_DGNDEFINITIONS"

            If nod.Contains(sDictionaryName) Then
                Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForWrite), DBDictionary)
                For Each dictEntry As DBDictionaryEntry In dictDics
                    Dim dgnDef As DgnDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForWrite), DgnDefinition)
                    Dim indx2 As Integer = dgnDef.ActiveFileName.LastIndexOf("\")
                    Dim filename As String = dgnDef.ActiveFileName.Remove(0, indx2 + 1)
                    If XrefListLoaded.CheckedItems.Count > 0 Then
                        For Each cItm As String In XrefListLoaded.CheckedItems
                            If cItm = filename Then
                                dgnDef.Unload()
                                Dim dependentIds As ObjectIdCollection = dgnDef.GetPersistentReactorIds()
                                For Each dependId As ObjectId In dependentIds
                                    Dim dependObj As DBObject = xrefTrans.GetObject(dependId, OpenMode.ForRead)
                                    If TypeOf dependObj Is DgnReference Then
                                        Dim dgnRef As DgnReference = TryCast(dependObj, DgnReference)
                                        dgnRef.UpgradeOpen()
                                        dgnRef.RecordGraphicsModified(True)

                                    End If
                                Next
                            End If

                        Next
                    End If

                Next
            End If
            ' Committing before the save makes the saved file contain the changes.
            xrefTrans.Commit()
            If save = True Then
                ' CloseInput(True) reads all remaining data into memory and releases the source
                ' file. SaveAs needs that because it writes over the very path the database was
                ' read from. DwgVersion.Current saves in the current file format.
                xrefDb.CloseInput(True)
                xrefDb.SaveAs(hostPath, Autodesk.AutoCAD.DatabaseServices.DwgVersion.Current)
            End If
            xrefTrans.Dispose()
        End Using


        ' The message counts checked items, not how many matched. One item checked in
        ' XrefListLoaded and two in XrefListUnloaded give ulist = newline + "1 reference unloaded
        ' " and xlist = newline + "2 references loaded ", shown together as ulist + "and " + xlist
        ' + "in " + hostPath.
        If XrefListLoaded.CheckedItems.Count > 0 Then
            If XrefListLoaded.CheckedItems.Count = 1 Then
                ulist = ControlChars.Lf + (XrefListLoaded.CheckedItems.Count).ToString + " reference unloaded "
            Else
                ulist = ControlChars.Lf + (XrefListLoaded.CheckedItems.Count).ToString + " references unloaded "
            End If
        End If

        If XrefListUnloaded.CheckedItems.Count > 0 Then
            If XrefListUnloaded.CheckedItems.Count = 1 Then
                xlist = ControlChars.Lf + (XrefListUnloaded.CheckedItems.Count).ToString + " reference loaded "
            Else
                xlist = ControlChars.Lf + (XrefListUnloaded.CheckedItems.Count).ToString + " references loaded "
            End If
        End If

        ' When only one list had checks, the other string stays Nothing and only one of these two
        ' boxes appears.
        If xlist Is Nothing Then
            MsgBox(ulist + "in " + hostPath)
        End If
        If ulist Is Nothing Then

            MsgBox(xlist + "in " + hostPath)
        End If


        ' Both lists had checks, so a single combined message is shown.
        If xlist IsNot Nothing And ulist IsNot Nothing Then
            MsgBox(ulist + "and " + xlist + "in " + hostPath)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0, 1 or 2 for blockname, as used by btn_Load_Click. If several xref blocks share the
    ''' name, the last one examined decides between 0 and 1. oId.GetObject works through the
    ''' transaction started here, the top one on xrefDb.
    ''' </summary>
    Private Function CheckXREFFile(ByVal xrefDb As Database, blockname As String) As Integer
        Dim errcnt As Integer = 0
        Using xrefTrans As Transaction = xrefDb.TransactionManager.StartTransaction()
            Dim oBT As BlockTable = xrefDb.BlockTableId.GetObject(OpenMode.ForRead)
            Dim findrec As Integer = 0
            For Each oId As ObjectId In oBT
                Dim oBTR As BlockTableRecord = oId.GetObject(OpenMode.ForRead)
                If oBTR.IsFromExternalReference Then
                    If oBTR.Name = blockname Then
                        Dim xfrpath As String = Nothing
                        Dim pathname As String = oBTR.PathName
                        ' Path resolution matches ConvertPaths. For host C:\p\h.dwg, PathName
                        ' "a.dwg" is tested as C:\p\a.dwg, while "D:\x\a.dwg" is tested as is.
                        If pathname.Contains("\") Then
                            If pathname.Contains(".\") Then
                                xfrpath = System.IO.Path.GetDirectoryName(hostPath) & "\" & pathname
                            Else
                                xfrpath = pathname
                            End If
                        Else
                            xfrpath = System.IO.Path.GetDirectoryName(hostPath) & "\" & pathname
                        End If
                        If System.IO.File.Exists(xfrpath) = True Then
                            errcnt = 0
                            findrec += 1
                        Else
                            errcnt = 1
                            findrec += 1
                        End If
                    End If
                End If

            Next
            ' findrec stays 0 only when no xref record carries this name, which gives code 2.
            If findrec <= 0 Then
                errcnt = 2
            End If
        End Using

        Return errcnt
    End Function


    ''' <summary>
    ''' Looks for the drawing that directly attaches nestedBlockName. For each loaded, top-level,
    ''' non-host node of initialDb, it opens that node's file in a new side database and searches
    ''' its top-level nodes for the name. If none matches, it recurses into that file, so the
    ''' returned full node name is the direct parent however deep it sits.
    ''' </summary>
    Private Function GetNestedXREFParentFile(ByVal initialDb As Database, ByVal nestedBlockName As String) As String

        Dim nestedparent As String = Nothing

        ' After one parent has been found in this scan, every further call returns Nothing without
        ' reading any file.
        If trckcnt < 1 Then
            Using xrefTrans As Transaction = initialDb.TransactionManager.StartTransaction()
                Dim oXrfGrf As XrefGraph = initialDb.GetHostDwgXrefGraph(False)
                oXrfGrf.InitializeLifetimeService()

                If oXrfGrf.NumNodes > 0 Then
                    Dim i As Integer

                    For i = 0 To oXrfGrf.NumNodes - 1

                        Dim oXrfNode As XrefGraphNode = oXrfGrf.GetXrefNode(i)
                        Dim indx2 As Integer = oXrfNode.Name.LastIndexOf("\")
                        Dim myFileName As String = oXrfNode.Name.Remove(0, indx2 + 1)

                        If myFileName <> docname Then
                            If oXrfNode.IsNested = False Then
                                ' Unloaded top-level drawings are not opened, so a nested file
                                ' reached only through them gets no parent.
                                If oXrfNode.XrefStatus <> XrefStatus.Unloaded Then
                                    Dim blktblid As ObjectId = initialDb.BlockTableId
                                    Dim oBT As BlockTable = blktblid.GetObject(OpenMode.ForRead)
                                    For Each oId As ObjectId In oBT
                                        Dim oBTR As BlockTableRecord = oId.GetObject(OpenMode.ForRead)
                                        If oBTR.IsFromExternalReference Then
                                            If oBTR.Name = myFileName Then
                                                ' The attached file's path is resolved against the
                                                ' host's folder, even at deeper recursion levels.
                                                Dim xfrpath As String = ConvertPaths(hostPath, oBTR.PathName)

                                                If System.IO.File.Exists(xfrpath) = True Then


                                                    ' Each level reads its own side database and
                                                    ' disposes it below, after any deeper recursion has
                                                    ' returned.
                                                    Dim xfrDb As New Database(False, False)
                                                    xfrDb.ReadDwgFile(xfrpath, System.IO.FileShare.Read, False, "")
                                                    Dim newXrfGrf As XrefGraph = xfrDb.GetHostDwgXrefGraph(False)
                                                    newXrfGrf.InitializeLifetimeService()
                                                    If (newXrfGrf.NumNodes > 0) Then
                                                        Dim found As Integer = 0
                                                        Dim k As Integer = 0
                                                        For k = 0 To newXrfGrf.NumNodes - 1

                                                            Dim newXrfNode As XrefGraphNode = newXrfGrf.GetXrefNode(k)
                                                            Dim indx3 As Integer = newXrfNode.Name.LastIndexOf("\")
                                                            Dim nestedfile As String = newXrfNode.Name.Remove(0, indx3 + 1)

                                                            ' The node for the opened file itself is skipped,
                                                            ' since its stripped name contains the attaching
                                                            ' block's name.
                                                            If nestedfile.Contains(oBTR.Name) = False Then
                                                                If newXrfNode.IsNested = False Then
                                                                    If nestedfile = nestedBlockName Then
                                                                        ' The loop keeps going after a match, so the last
                                                                        ' matching node in the graph supplies the name; each
                                                                        ' match also raises trckcnt.
                                                                        nestedparent = oXrfNode.Name
                                                                        found += 1
                                                                        trckcnt += 1
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        ' Recursion happens only when this file has no
                                                        ' direct match and no parent is known yet from an
                                                        ' earlier node.
                                                        If found = 0 And nestedparent Is Nothing Then
                                                            nestedparent = GetNestedXREFParentFile(xfrDb, nestedBlockName)
                                                        End If
                                                    End If
                                                    xfrDb.Dispose()
                                                End If

                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If

                    Next
                End If
            End Using
        End If
        Return nestedparent
    End Function
    ''' <summary>
    ''' Handles node i of db's graph. It finds the xref block whose name equals the node's full
    ''' Name, opens that block's file in a new side database, and lists each image and underlay in
    ''' it as a nested reference. It then calls itself for every node of that file's graph, so the
    ''' walk follows the whole reference tree, each level opening and disposing its own database.
    ''' </summary>
    Private Sub GetOtherNestedFiles(ByVal db As Database, ByVal i As Integer)
        Using xrefTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim oXrfGrf As XrefGraph = db.GetHostDwgXrefGraph(False)
            oXrfGrf.InitializeLifetimeService()
            If (oXrfGrf.NumNodes > 0) Then
                Dim oXrfNode As XrefGraphNode = oXrfGrf.GetXrefNode(i)
                Dim blktblid As ObjectId = db.BlockTableId
                Dim oBT As BlockTable = blktblid.GetObject(OpenMode.ForRead)
                For Each oId As ObjectId In oBT
                    Dim oBTR As BlockTableRecord = oId.GetObject(OpenMode.ForRead)
                    If oBTR.IsFromExternalReference Then
                        If oBTR.Name = oXrfNode.Name Then
                            ' The path is resolved against the host's folder, not against db's own
                            ' file.
                            Dim xfrpath As String = ConvertPaths(hostPath, oBTR.PathName)
                            If System.IO.File.Exists(xfrpath) = True Then
                                Dim xfrDb As New Database(False, False)
                                xfrDb.ReadDwgFile(xfrpath, System.IO.FileShare.Read, False, "")

                                ' Iterate the DBDictionary
                                Dim sDictionaryName As String
                                Dim nod As DBDictionary = CType(xrefTrans.GetObject(xfrDb.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                                sDictionaryName = "ACAD_IMAGE_DICT"

                                If nod.Contains(sDictionaryName) Then
                                    Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                    For Each dictEntry As DBDictionaryEntry In dictDics

                                        ' Each nested entry counts against the same five-entry
                                        ' cap; entries skipped because of it raise addRefs.
                                        If refcnt < 5 Then
                                            Dim imageDef As RasterImageDef = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForRead), RasterImageDef)
                                            Dim indx2 As Integer = imageDef.SourceFileName.LastIndexOf("\")
                                            Dim filename As String = imageDef.SourceFileName.Remove(0, indx2 + 1)
                                            Dim fullname As String = ConvertPaths(hostPath, imageDef.SourceFileName)

                                            If System.IO.File.Exists(fullname) = True Then


                                                ' Without tracking, the entry reads "name (Nested
                                                ' Reference)". With tracking, it carries the
                                                ' attaching block's name as parent, but only while
                                                ' trckcnt is 0; after any tracked entry exists,
                                                ' further nested files here are neither listed nor
                                                ' counted in addRefs.
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' A missing nested file gets the "Nested Reference -
                                                ' File Not Found" text, with the same tracking rule.
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference - File Not Found)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            addRefs += 1
                                        End If

                                    Next
                                End If
                                ' DWF underlays inside the attached file use the same rules as the
                                ' images above; only file existence matters, not whether the
                                ' underlay is loaded.
                                sDictionaryName = "ACAD_DWFDEFINITIONS"
                                If nod.Contains(sDictionaryName) Then
                                    Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                    For Each dictEntry As DBDictionaryEntry In dictDics

                                        If refcnt < 5 Then
                                            Dim dwfDef As DwfDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForRead), DwfDefinition)
                                            Dim indx2 As Integer = dwfDef.SourceFileName.LastIndexOf("\")
                                            Dim filename As String = dwfDef.SourceFileName.Remove(0, indx2 + 1)
                                            Dim fullname As String = ConvertPaths(hostPath, dwfDef.SourceFileName)

                                            If System.IO.File.Exists(fullname) = True Then
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference - File Not Found)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            addRefs += 1
                                        End If
                                    Next
                                End If
                                ' PDF underlays inside the attached file are handled like the DWF
                                ' ones.
                                sDictionaryName = "ACAD_PDFDEFINITIONS"
                                If nod.Contains(sDictionaryName) Then
                                    Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                    For Each dictEntry As DBDictionaryEntry In dictDics

                                        If refcnt < 5 Then
                                            Dim pdfDef As PdfDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForRead), PdfDefinition)
                                            Dim indx2 As Integer = pdfDef.SourceFileName.LastIndexOf("\")
                                            Dim filename As String = pdfDef.SourceFileName.Remove(0, indx2 + 1)
                                            Dim fullname As String = ConvertPaths(hostPath, pdfDef.SourceFileName)

                                            If System.IO.File.Exists(fullname) = True Then
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference - File Not Found)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            addRefs += 1
                                        End If
                                    Next
                                End If
                                ' DGN underlays inside the attached file are handled like the DWF
                                ' ones.
                                sDictionaryName = "ACAD_DGNDEFINITIONS"

                                If nod.Contains(sDictionaryName) Then
                                    Dim dictDics As DBDictionary = CType(xrefTrans.GetObject(nod.GetAt(sDictionaryName), OpenMode.ForRead), DBDictionary)

                                    For Each dictEntry As DBDictionaryEntry In dictDics

                                        If refcnt < 5 Then
                                            Dim dgnDef As DgnDefinition = CType(xrefTrans.GetObject(dictEntry.Value, OpenMode.ForRead), DgnDefinition)
                                            Dim indx2 As Integer = dgnDef.SourceFileName.LastIndexOf("\")
                                            Dim filename As String = dgnDef.SourceFileName.Remove(0, indx2 + 1)
                                            Dim fullname As String = ConvertPaths(hostPath, dgnDef.SourceFileName)

                                            If System.IO.File.Exists(fullname) = True Then
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If chbxTrack.Checked = False Then
                                                    If CheckErrorList(filename & " (Nested Reference - File Not Found)") = False Then
                                                        ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)")
                                                        refcnt += 1
                                                    End If
                                                Else
                                                    If trckcnt < 1 Then
                                                        If CheckErrorList(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]") = False Then
                                                            ErrorList.Items.Add(filename & " (Nested Reference - File Not Found)" & " - [Parent File: " & oBTR.Name & " ]")
                                                            refcnt += 1
                                                            trckcnt += 1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            addRefs += 1
                                        End If
                                    Next
                                End If


                                ' The recursion visits each node index of the attached file's
                                ' graph. A node with no matching xref block in xfrDb adds nothing
                                ' at that level.
                                Dim oXrfGrf2 As XrefGraph = xfrDb.GetHostDwgXrefGraph(False)
                                oXrfGrf2.InitializeLifetimeService()

                                If (oXrfGrf2.NumNodes > 0) Then
                                    Dim m As Integer
                                    For m = 0 To oXrfGrf2.NumNodes - 1
                                        GetOtherNestedFiles(xfrDb, m)
                                    Next
                                End If

                                ' Disposed only after every deeper call has finished with its own
                                ' databases.
                                xfrDb.Dispose()

                            End If
                        End If
                    End If
                Next
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Resolves a reference path against the folder of mainpath. For a host of C:\p\h.dwg: "a.png"
    ''' gives C:\p\a.png; ".\sub\a.png" or any path containing ".\" gives C:\p\.\sub\a.png, keeping
    ''' its folders; any other path with a backslash is returned unchanged.
    ''' </summary>
    Private Function ConvertPaths(ByVal mainpath As String, ByVal objectpath As String) As String
        ' Paths written with forward slashes count as having no backslash and get the folder
        ' prefixed. Every caller passes the result to File.Exists, so a path that cannot be
        ' resolved is reported as not found.
        Dim mainfilepath As String = Nothing
        If objectpath.Contains("\") Then
            If objectpath.Contains(".\") Then
                mainfilepath = System.IO.Path.GetDirectoryName(mainpath) & "\" & objectpath
            Else
                mainfilepath = objectpath
            End If
        Else
            mainfilepath = System.IO.Path.GetDirectoryName(mainpath) & "\" & objectpath
        End If
        Return mainfilepath
    End Function
    ''' <summary>
    ''' Scans ErrorList item by item and returns True when any item equals strg. The scan calls it
    ''' before adding each error line, so a given message text appears once and a repeat does not
    ''' raise refcnt.
    ''' </summary>
    Private Function CheckErrorList(ByVal strg As String) As Boolean
        Dim bl As Boolean = False
        For Each itm As Object In ErrorList.Items
            If itm = strg Then
                bl = True
            End If
        Next
        Return bl

    End Function


    ''' <summary>
    ''' Opens this dialog. The CAD program shows it modally.
    ''' </summary>
    <CommandMethod("MELMEVEX_XREFDialog", CommandFlags.Session)> _
    Public Shared Sub XREFDialog()
        ' Using disposes the dialog once it closes. The Session flag runs the command in
        ' application context rather than inside one document.
        Using dlg As New OpenDialogLITE
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
        End Using

    End Sub

    ''' <summary>
    ''' Runs in application context because of the Session flag, which lets DocumentCollection.Open
    ''' open a drawing from a command. It runs after the dialog closes, when queued by the open
    ''' buttons.
    ''' </summary>
    <CommandMethod("MELMEVEX_XREFOpenDrawing", CommandFlags.Session)> _
    Public Shared Sub Open()
        Dim docMngr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = acadApp.DocumentManager
        If System.IO.File.Exists(hostPath) Then
            ' False opens the drawing for editing rather than read-only.
            docMngr.Open(hostPath, False)
        Else
            ' When the file is missing, the message goes to the command line of the current active
            ' document.
            docMngr.MdiActiveDocument.Editor.WriteMessage("File " + hostPath + " does not exist, error opening document... ")
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Passing the address to Process.Start opens the page in the default browser. The link is
        ' visible only after a scan that skipped references.
        System.Diagnostics.Process.Start("http://apps.exchange.autodesk.com/ACD/en/Detail/Index?id=appstore.exchange.autodesk.com%3axrefloadstatusextended%3aen")
    End Sub


End Class
