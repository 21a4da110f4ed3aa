Imports System.Reflection

''' <summary>
''' Answers the modal windows the control opens: each answer clicks the button with that text on
''' the next window that shows one, and the window's message is kept in Seen.
''' </summary>
Module Dialogs
    Friend Seen As New List(Of String)
    Private ReadOnly _answers As New Queue(Of String)
    Private WithEvents _timer As New Windows.Forms.Timer With {.Interval = 100}

    Friend Sub Answer(ByVal ParamArray buttons() As String)
        For Each button As String In buttons
            _answers.Enqueue(button)
        Next
        _timer.Start()
    End Sub

    Friend Sub Clear()
        _answers.Clear()
        Seen.Clear()
        _timer.Stop()
    End Sub

    Private Sub Tick() Handles _timer.Tick
        If _answers.Count = 0 Then Exit Sub
        ' The newest window first: the one a modal message box sits on may have the same button.
        For Each form As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
            Dim button As Button = Buttons(form).FirstOrDefault(Function(b) b.Text.Replace("&", "") = _answers.Peek)
            If button IsNot Nothing AndAlso form.Visible Then
                ' Mono's message box draws its text, which it keeps in a field.
                Dim text As FieldInfo = form.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Seen.Add(If(text Is Nothing, form.Text, text.GetValue(form)))
                _answers.Dequeue()
                _timer.Stop()
                button.PerformClick()
                _timer.Start()
                Exit Sub
            End If
        Next
    End Sub

    Private Function Buttons(ByVal parent As Control) As IEnumerable(Of Button)
        Return parent.Controls.OfType(Of Button).Concat(parent.Controls.Cast(Of Control).SelectMany(Function(c) Buttons(c)))
    End Function

    ''' <summary>Lets the control's own messages run, for the given time.</summary>
    Friend Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Module
