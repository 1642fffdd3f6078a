Imports System.Reflection

''' <summary>
''' Answers the modal windows that open while a test drives a form on its own thread, as a user
''' would: a WinForms timer looks at the open forms, records the text of each message box and
''' presses the button that the next answer names ("Yes", "No", "OK", …); other windows go to the
''' handler given, which returns True once it has dealt with the window.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _answers As New Queue(Of String)
    Private ReadOnly _handler As Func(Of Form, Boolean)
    Private ReadOnly _done As New HashSet(Of Form)
    Private ReadOnly _timer As New Timer With {.Interval = 100}

    Public Sub New(ParamArray answers() As String)
        Me.New(Nothing, answers)
    End Sub

    Public Sub New(handler As Func(Of Form, Boolean), ParamArray answers() As String)
        _handler = handler
        For Each a In answers
            _answers.Enqueue(a)
        Next
        AddHandler _timer.Tick, AddressOf Answer
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If _done.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                _done.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim wanted = If(_answers.Count > 0, _answers.Dequeue(), "OK")
                Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = wanted)
                If button Is Nothing Then button = f.Controls.OfType(Of Button)().First()
                button.PerformClick()
            ElseIf _handler IsNot Nothing AndAlso _handler(f) Then
                _done.Add(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class

Friend Module FormLookup
    ''' <summary>The control of that name anywhere inside the form or control, as the tests reach a form's parts.</summary>
    Friend Function Find(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function
End Module
