' Stand-in for the CAD program itself: it does the host's part and no more. It starts with one
' active drawing, Drawing1.dwg in the current folder, loads each plug-in assembly named as an
' argument, then reads commands from standard input, one a line.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Public Module Program

    ' The commands of the loaded plug-ins, by global name.
    Private ReadOnly commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    ' The folders of the loaded plug-ins, where the assemblies they bring are found.
    Private ReadOnly plugInFolders As New List(Of String)

    Public Sub Main(args As String())
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf FindPlugInAssembly
        For Each plugIn As String In args
            NetLoad(plugIn)
        Next
        Do
            Console.Write("Command: ")
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then Exit Do
            Run(line)
            ' Strings queued by SendStringToExecute run as if typed, once the command has returned.
            Do While Document.Queued.Count > 0
                Run(Document.Queued.Dequeue())
            Loop
            ' As the host's message loop would, let the windows of a closed dialog go away.
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    Private Function FindPlugInAssembly(sender As Object, e As ResolveEventArgs) As Assembly
        For Each folder As String In plugInFolders
            Dim file As String = IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
            If IO.File.Exists(file) Then Return Assembly.LoadFrom(file)
        Next
        Return Nothing
    End Function

    Private Sub NetLoad(plugIn As String)
        plugInFolders.Add(IO.Path.GetDirectoryName(IO.Path.GetFullPath(plugIn)))
        For Each type As Type In Assembly.LoadFrom(plugIn).GetTypes()
            For Each method As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Static)
                Dim command As CommandMethodAttribute = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then commands(command.GlobalName) = method
            Next
        Next
    End Sub

    Private Sub Run(line As String)
        Dim words As String() = line.Trim().Split(New Char() {" "c}, 2)
        Dim documents As DocumentCollection = Core.Application.DocumentManager
        Dim active As Document = documents.MdiActiveDocument
        Dim method As MethodInfo = Nothing
        If words(0) = "" Then Return
        ' As the host does, a failing command is reported and the prompt comes back.
        Try
            If words(0).Equals("NETLOAD", StringComparison.OrdinalIgnoreCase) AndAlso words.Length > 1 Then
                NetLoad(words(1).Trim())
            ElseIf commands.TryGetValue(words(0), method) Then
                method.Invoke(Nothing, Nothing)
            Else
                Console.WriteLine("Unknown command """ & words(0).ToUpperInvariant() & """.")
            End If
        Catch ex As System.Exception
            Console.WriteLine("Error in " & words(0).ToUpperInvariant() & ": " & If(ex.InnerException, ex).Message)
        End Try
        If documents.MdiActiveDocument IsNot active Then
            Console.WriteLine("Drawing now open: " & documents.MdiActiveDocument.Name)
        End If
    End Sub

End Module
