' Stand-in for the CAD program's managed API (Autodesk.AutoCAD.DatabaseServices), only as the
' plug-in calls it. A stand-in drawing is plain text, one object a line, fields split by "|":
'   XREF|<block name>|<path as written>|Loaded      (or Unloaded)
'   IMAGE|<name>|<path as written>|Loaded           (DWF, PDF and DGN alike)
' Blank lines are skipped; any other line makes ReadDwgFile throw.
Imports System.IO

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    Public Enum DwgVersion
        Current
    End Enum

    Public Enum XrefStatus
        Resolved
        Unloaded
        FileNotFound
    End Enum

    Public Structure ObjectId
        Friend Target As DBObject

        ''' <summary>
        ''' Returns the object at once, with no transaction and whatever the mode; the CAD program
        ''' needs an active transaction here and opens the object in the given mode.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Target
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits ObjectModel.Collection(Of ObjectId)
    End Class

    Public Class DBObject
        ' The line this object was read from: its kind, name, path as written and state.
        Friend Kind, ItemName, ItemPath As String
        Friend IsOn As Boolean
        Friend ReadOnly Reactors As New ObjectIdCollection

        Friend ReadOnly Property Id As ObjectId
            Get
                Return New ObjectId With {.Target = Me}
            End Get
        End Property

        Public Function GetPersistentReactorIds() As ObjectIdCollection
            Return Reactors
        End Function

        ' Objects are always writable here, and there is no display to regenerate.
        Public Sub UpgradeOpen()
        End Sub

        Public Sub RecordGraphicsModified(graphicsModified As Boolean)
        End Sub
    End Class

    Public Class BlockTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend ReadOnly Records As New List(Of ObjectId)

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Records.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockTableRecord
        Inherits DBObject

        ''' <summary>
        ''' Fixed True in this stub, where every record is an xref; a real block table also holds
        ''' model space, paper space and ordinary blocks, for which this is False.
        ''' </summary>
        Public ReadOnly Property IsFromExternalReference As Boolean = True

        Public ReadOnly Property Name As String
            Get
                Return ItemName
            End Get
        End Property

        Public ReadOnly Property PathName As String
            Get
                Return ItemPath
            End Get
        End Property
    End Class

    Public Structure DBDictionaryEntry
        Friend Key As String
        Public Value As ObjectId
    End Structure

    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)

        Friend ReadOnly Entries As New List(Of DBDictionaryEntry)

        Public Function Contains(entryName As String) As Boolean
            Return Entries.Exists(Function(e) e.Key = entryName)
        End Function

        Public Function GetAt(entryName As String) As ObjectId
            ' A missing name gives an empty ObjectId here, whose Target is Nothing, while the CAD
            ' program's GetAt throws for a key that is not in the dictionary.
            Return Entries.Find(Function(e) e.Key = entryName).Value
        End Function

        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return Entries.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>An image or underlay definition: both give the path as written.</summary>
    Public MustInherit Class FileDefinition
        Inherits DBObject

        Public ReadOnly Property SourceFileName As String
            Get
                Return ItemPath
            End Get
        End Property

        Public ReadOnly Property ActiveFileName As String
            Get
                Return ItemPath
            End Get
        End Property
    End Class

    Public Class RasterImageDef
        Inherits FileDefinition

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return IsOn
            End Get
        End Property

        Public Sub Load()
            IsOn = True
        End Sub

        Public Sub Unload(modifyDatabase As Boolean)
            IsOn = False
        End Sub
    End Class

    ''' <summary>The definitions of DWF, PDF and DGN underlays.</summary>
    Public MustInherit Class UnderlayDefinition
        Inherits FileDefinition

        Public ReadOnly Property Loaded As Boolean
            Get
                Return IsOn
            End Get
        End Property

        Public Sub Unload()
            IsOn = False
        End Sub
    End Class

    Public Class DwfDefinition
        Inherits UnderlayDefinition
    End Class

    Public Class PdfDefinition
        Inherits UnderlayDefinition
    End Class

    Public Class DgnDefinition
        Inherits UnderlayDefinition
    End Class

    Public Class DwfReference
        Inherits DBObject
    End Class

    Public Class PdfReference
        Inherits DBObject
    End Class

    Public Class DgnReference
        Inherits DBObject
    End Class

    Public Class XrefGraphNode
        Public ReadOnly Property Name As String
        Public ReadOnly Property IsNested As Boolean
        Public ReadOnly Property XrefStatus As XrefStatus

        Friend Sub New(name As String, isNested As Boolean, status As XrefStatus)
            Me.Name = name
            Me.IsNested = isNested
            XrefStatus = status
        End Sub
    End Class

    Public Class XrefGraph
        Inherits MarshalByRefObject

        Friend ReadOnly Nodes As New List(Of XrefGraphNode)

        Public ReadOnly Property NumNodes As Integer
            Get
                Return Nodes.Count
            End Get
        End Property

        Public Function GetXrefNode(index As Integer) As XrefGraphNode
            Return Nodes(index)
        End Function
    End Class

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly manager As TransactionManager
        Private ended As Boolean

        Friend Sub New(manager As TransactionManager)
            Me.manager = manager
            manager.Open += 1
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.Target
        End Function

        ''' <summary>As in the CAD program, a transaction can't be committed once its database is disposed.</summary>
        Public Sub Commit()
            If manager.Database.IsDisposed Then Throw New ObjectDisposedException("Database")
            Dispose()
        End Sub

        ''' <summary>
        ''' Disposing without Commit keeps every change made here, while the CAD program aborts an
        ''' uncommitted transaction on Dispose and rolls its changes back.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not ended Then manager.Open -= 1
            ended = True
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly Database As Database
        ''' <summary>Transactions started and not yet committed or disposed.</summary>
        Friend Open As Integer

        Friend Sub New(database As Database)
            Me.Database = database
        End Sub

        Public Function StartTransaction() As Transaction
            Return New Transaction(Me)
        End Function
    End Class

    Public Class Database
        Implements IDisposable

        ' The drawing's objects in the order of their lines, as SaveAs writes them back.
        Private ReadOnly objects As New List(Of DBObject)
        Private ReadOnly blocks As New BlockTable
        Private ReadOnly namedObjects As New DBDictionary
        Private fileName As String

        ''' <summary>
        ''' Both arguments are ignored and the database starts empty, while the CAD program fills in
        ''' a default drawing when buildDefaultDrawing is True.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
        End Sub

        Public ReadOnly Property TransactionManager As New TransactionManager(Me)
        Friend IsDisposed As Boolean

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return blocks.Id
            End Get
        End Property

        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return namedObjects.Id
            End Get
        End Property

        Public Sub ReadDwgFile(fileName As String, fileSharing As FileShare, allowCPConversion As Boolean, password As String)
            Me.fileName = Path.GetFullPath(fileName)
            Dim lines As New List(Of String)
            Using reader As New StreamReader(New FileStream(fileName, FileMode.Open, FileAccess.Read, fileSharing))
                Do While reader.Peek() >= 0
                    lines.Add(reader.ReadLine())
                Loop
            End Using
            For Each line As String In lines
                If line.Trim() = "" Then Continue For
                Dim fields As String() = line.Split("|"c)
                Dim obj As DBObject = Nothing
                If fields.Length = 4 AndAlso (fields(3) = "Loaded" OrElse fields(3) = "Unloaded") Then
                    Select Case fields(0)
                        Case "XREF" : obj = New BlockTableRecord
                        Case "IMAGE" : obj = New RasterImageDef
                        Case "DWF" : obj = New DwfDefinition
                        Case "PDF" : obj = New PdfDefinition
                        Case "DGN" : obj = New DgnDefinition
                    End Select
                End If
                If obj Is Nothing Then Throw New Runtime.Exception(fileName & " is not a drawing")
                obj.Kind = fields(0)
                obj.ItemName = fields(1)
                obj.ItemPath = fields(2)
                obj.IsOn = fields(3) = "Loaded"
                objects.Add(obj)
                Select Case obj.Kind
                    Case "XREF" : blocks.Records.Add(obj.Id)
                    Case "IMAGE" : Define("ACAD_IMAGE_DICT", obj)
                    Case "DWF" : Define("ACAD_DWFDEFINITIONS", obj).Reactors.Add(New DwfReference().Id)
                    Case "PDF" : Define("ACAD_PDFDEFINITIONS", obj).Reactors.Add(New PdfReference().Id)
                    Case "DGN" : Define("ACAD_DGNDEFINITIONS", obj).Reactors.Add(New DgnReference().Id)
                End Select
            Next
        End Sub

        ''' <summary>Enters obj in the named object dictionary's sub-dictionary of that name.</summary>
        Private Function Define(dictionaryName As String, obj As DBObject) As DBObject
            If Not namedObjects.Contains(dictionaryName) Then
                namedObjects.Entries.Add(New DBDictionaryEntry With {.Key = dictionaryName, .Value = New DBDictionary().Id})
            End If
            CType(namedObjects.GetAt(dictionaryName).Target, DBDictionary).Entries.Add(New DBDictionaryEntry With {.Key = obj.ItemName, .Value = obj.Id})
            Return obj
        End Function

        ''' <summary>
        ''' Node 0 is this drawing; then one node per xref line; then, read from each resolved
        ''' xref's own file, each of its xrefs not yet in the graph as a nested node, and so on down.
        ''' </summary>
        Public Function GetHostDwgXrefGraph(includeGhosts As Boolean) As XrefGraph
            Dim graph As New XrefGraph
            graph.Nodes.Add(New XrefGraphNode(Path.GetFileName(fileName), False, XrefStatus.Resolved))
            AddXrefNodes(graph, False)
            Return graph
        End Function

        Private Sub AddXrefNodes(graph As XrefGraph, nested As Boolean)
            Dim resolved As New List(Of Database)
            For Each id As ObjectId In blocks
                Dim xref As DBObject = id.Target
                If graph.Nodes.Exists(Function(n) n.Name = xref.ItemName) Then Continue For
                ' A relative path resolves against the folder of the drawing that holds the line.
                Dim xrefPath As String = Path.Combine(Path.GetDirectoryName(fileName), xref.ItemPath)
                Dim status As XrefStatus = XrefStatus.Resolved
                If Not xref.IsOn Then
                    status = XrefStatus.Unloaded
                ElseIf Not File.Exists(xrefPath) Then
                    status = XrefStatus.FileNotFound
                Else
                    Dim xrefDb As New Database(False, True)
                    xrefDb.ReadDwgFile(xrefPath, FileShare.Read, False, "")
                    resolved.Add(xrefDb)
                End If
                graph.Nodes.Add(New XrefGraphNode(xref.ItemName, nested, status))
            Next
            For Each xrefDb As Database In resolved
                xrefDb.AddXrefNodes(graph, True)
            Next
        End Sub

        ''' <summary>
        ''' Only sets the flag and reads no file, while the CAD program reloads each xref from its
        ''' file.
        ''' </summary>
        Public Sub ReloadXrefs(xrefIds As ObjectIdCollection)
            For Each id As ObjectId In xrefIds
                id.Target.IsOn = True
            Next
        End Sub

        Public Sub UnloadXrefs(xrefIds As ObjectIdCollection)
            For Each id As ObjectId In xrefIds
                id.Target.IsOn = False
            Next
        End Sub

        ''' <summary>ReadDwgFile has already read the whole file and closed it.</summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub

        Public Sub SaveAs(fileName As String, version As DwgVersion)
            ' As in the CAD program, objects still open in a transaction can't be saved.
            If TransactionManager.Open > 0 Then Throw New Runtime.Exception("objects are open in a transaction")
            Using writer As New StreamWriter(fileName, False)
                For Each obj As DBObject In objects
                    writer.WriteLine(String.Join("|", obj.Kind, obj.ItemName, obj.ItemPath, If(obj.IsOn, "Loaded", "Unloaded")))
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            IsDisposed = True
        End Sub
    End Class

End Namespace
