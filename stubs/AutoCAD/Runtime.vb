' Stand-in for the CAD program's managed API (Autodesk.AutoCAD.Runtime): only what the plug-in calls.
Namespace Autodesk.AutoCAD.Runtime

    Public Enum CommandFlags
        Session = 1
    End Enum

    ''' <summary>Marks a Shared Sub as the command typed under GlobalName.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags

        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub
    End Class

    ''' <summary>Thrown when a drawing cannot be read.</summary>
    Public Class Exception
        Inherits System.Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
