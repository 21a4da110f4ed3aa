Imports System.Reflection

''' <summary>
''' Answers the modal windows the control opens: each answer clicks the button with that text on
''' the next window that shows one, and the window's message is kept in Seen. A modal window that
''' no answer expects is closed after ten seconds and kept in Unexpected, which fails the test.
''' </summary>
Module Dialogs
    Friend Seen As New List(Of String)
    Friend Unexpected As String
    Private ReadOnly _answers As New Queue(Of String)
    Private _file As String
    Private _waited As Integer
    Private WithEvents _timer As New Windows.Forms.Timer With {.Interval = 100}

    Friend Sub Answer(ByVal ParamArray buttons() As String)
        For Each button As String In buttons
            _answers.Enqueue(button)
        Next
    End Sub

    ''' <summary>Types the file's name into the next file dialog and clicks Open.</summary>
    Friend Sub AnswerFile(ByVal file As String)
        _file = file
        Answer("Open")
    End Sub

    Friend Sub Clear()
        _file = Nothing
        _answers.Clear()
        Seen.Clear()
        Unexpected = Nothing
        _timer.Start()
    End Sub

    Private Function Message(ByVal form As Form) As String
        ' Mono's message box draws its text, which it keeps in a field.
        Dim text As FieldInfo = form.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(text Is Nothing, form.Text, text.GetValue(form))
    End Function

    Private Sub Tick() Handles _timer.Tick
        ' The newest window first: the one a modal message box sits on may have the same button.
        Dim forms As List(Of Form) = Application.OpenForms.Cast(Of Form).Reverse.Where(Function(f) f.Visible).ToList
        If _answers.Count = 0 Then
            Dim modal As Form = forms.FirstOrDefault(Function(f) f.Modal)
            _waited = If(modal Is Nothing, 0, _waited + 1)
            If _waited > 100 Then
                Unexpected = Message(modal)
                modal.Close()
            End If
            Exit Sub
        End If
        For Each form As Form In forms
            Dim button As Button = Controls(Of Button)(form).FirstOrDefault(Function(b) b.Text.Replace("&", "") = _answers.Peek)
            If button IsNot Nothing Then
                Seen.Add(Message(form))
                If _answers.Dequeue() = "Open" AndAlso _file IsNot Nothing Then
                    Controls(Of ComboBox)(form).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = _file
                    _file = Nothing
                End If
                ' Posted, so that windows the click opens are answered too.
                button.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
                Exit Sub
            End If
        Next
    End Sub

    Private Function Controls(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        Return parent.Controls.OfType(Of T).Concat(parent.Controls.Cast(Of Control).SelectMany(Function(c) Controls(Of T)(c)))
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
