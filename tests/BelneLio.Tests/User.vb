Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Acts as the user of the dialogs. Each step waits until its form is the newest one open, then
''' acts on it. The steps run from a timer, so they go on inside the modal loops of the dialog, the
''' file dialog and the message boxes.
''' </summary>
Friend Class User
    Implements IDisposable

    Private ReadOnly steps As New Queue(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents clock As New Timer With {.Interval = 20, .Enabled = True}
    Private waited As Integer
    ''' <summary>The texts of the message boxes answered, in order, and of any step not reached.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>Acts on the newest form once it is a T.</summary>
    Public Sub Does(Of T As Form)(act As Action(Of T))
        steps.Enqueue(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) act(CType(f, T))))
    End Sub

    ''' <summary>Answers the file dialog with a file's path.</summary>
    Public Sub Picks(path As String)
        steps.Enqueue(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) f.Controls.OfType(Of Label)().Any(Function(l) l.Text = "File name:"),
            Sub(f)
                f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.TabIndex).First().Text = path
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
            End Sub))
    End Sub

    ''' <summary>Answers a message box with OK, keeping its text.</summary>
    Public Sub Answers()
        steps.Enqueue(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) f.GetType().Name = "MessageBoxForm",
            Sub(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            End Sub))
    End Sub

    Public ReadOnly Property Pending As Integer
        Get
            Return steps.Count
        End Get
    End Property

    Private Sub Tick(sender As Object, e As EventArgs) Handles clock.Tick
        Dim newest As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If steps.Count = 0 OrElse newest Is Nothing Then Return
        If steps.Peek().Item1.Invoke(newest) Then
            waited = 0
            ' Posted, so that the timer is free again when the step opens another modal form.
            Dim act As Action(Of Form) = steps.Dequeue().Item2
            newest.BeginInvoke(act, newest)
        ElseIf waited * clock.Interval > 10000 Then
            ' A form that no step expects: close it, so that the test ends and fails.
            waited = 0
            Messages.Add("Unexpected form: " & newest.Text)
            newest.Close()
        Else
            waited += 1
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        clock.Dispose()
    End Sub

    ''' <summary>A part of a form, by its name in the form's designer file.</summary>
    Public Shared Function Part(form As Form, name As String) As Object
        Return form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>The items of a list, each with a "*" before it when checked.</summary>
    Public Shared Function Entries(form As Form, list As String) As String()
        Dim box As ListBox = CType(Part(form, list), ListBox)
        Return box.Items.Cast(Of Object)().Select(Function(item, i) If(TypeOf box Is CheckedListBox AndAlso CType(box, CheckedListBox).GetItemChecked(i), "*", "") & CStr(item)).ToArray()
    End Function

    ''' <summary>Writes a stand-in drawing, or any file, in folder and gives its path.</summary>
    Public Shared Function Drawing(folder As String, name As String, ParamArray lines As String()) As String
        Dim file As String = IO.Path.Combine(folder, name)
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Public Shared Function NewFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "belnelio-" & Guid.NewGuid().ToString("N"))).FullName
    End Function
End Class
