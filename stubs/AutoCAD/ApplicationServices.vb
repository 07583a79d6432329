' Stand-in for the CAD program's managed API (Autodesk.AutoCAD.ApplicationServices and
' .EditorInput): the documents, the command line and modal dialogs, only as the plug-in calls them.
Imports System.IO

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return formToShow.ShowDialog()
        End Function
    End Class

    Public Class Document
        ''' <summary>Strings queued by SendStringToExecute, run by the host once the current command returns.</summary>
        Friend Shared ReadOnly Queued As New Queue(Of String)
        ' An open drawing keeps its file open: others may read it, none may open it exclusively.
        Private ReadOnly drawingFile As FileStream

        Public ReadOnly Property Name As String
        Public ReadOnly Property Editor As New EditorInput.Editor

        Friend Sub New(fileName As String, drawingFile As FileStream)
            Name = fileName
            Me.drawingFile = drawingFile
        End Sub

        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Queued.Enqueue(command)
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document = New Document(Path.GetFullPath("Drawing1.dwg"), Nothing)

        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Dim access As FileAccess = If(forReadOnly, FileAccess.Read, FileAccess.ReadWrite)
            MdiActiveDocument = New Document(fileName, New FileStream(fileName, FileMode.Open, access, FileShare.Read))
            Return MdiActiveDocument
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    Public Class Editor
        ''' <summary>The command line is standard output.</summary>
        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub
    End Class

End Namespace
