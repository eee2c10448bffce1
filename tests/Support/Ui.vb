
''' <summary>
''' Runs the tests' form code on one UI thread, as the program has one, and answers the message
''' boxes, input boxes and dialogs that the program opens, recording what each one said.
''' </summary>
Public Module Ui
    Private host As Form
    Private ReadOnly replies As New Queue(Of Object)
    Private ReadOnly shown As New List(Of String)

    ''' <summary>The reply that cancels an input box.</summary>
    Public ReadOnly Cancel As New Object()

    Private Sub Start()
        If host IsNot Nothing Then Return
        Dim ready As New ManualResetEventSlim()
        Dim thread As New Thread(
            Sub()
                host = New Form()
                Dim unused = host.Handle
                Dim watcher As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler watcher.Tick, AddressOf AnswerDialogs
                watcher.Start()
                ready.Set()
                Application.Run()
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        ready.Wait()
    End Sub

    ''' <summary>Runs an action on the UI thread and waits for it; its exception is rethrown here.</summary>
    Public Sub Run(ByVal action As Action)
        Run(Function()
                action()
                Return True
            End Function)
    End Sub

    Public Function Run(Of T)(ByVal fn As Func(Of T)) As T
        Start()
        Dim result As T
        Dim failure As Exception = Nothing
        host.Invoke(New Action(Sub()
                                   Try
                                       result = fn()
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                               End Sub))
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure.Message, failure)
        Return result
    End Function

    ''' <summary>Lets the UI thread work (timers, posted events) until the condition holds or time runs out.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 10000) As Boolean
        Dim until = DateTime.Now.AddMilliseconds(milliseconds)
        Do
            If Run(condition) Then Return True
            Thread.Sleep(50)
        Loop While DateTime.Now < until
        Return False
    End Function

    ''' <summary>
    ''' Queues the replies to the next dialogs, in order: a DialogResult for a message box, a String
    ''' for an input box (Ui.Cancel cancels it), or an Action(Of Form) for any other modal form.
    ''' A message box with no reply queued gets its left-most button, an input box its OK.
    ''' </summary>
    Public Sub Reply(ByVal ParamArray answers() As Object)
        SyncLock replies
            For Each a In answers
                replies.Enqueue(a)
            Next
        End SyncLock
    End Sub

    ''' <summary>The texts of the dialogs shown since the last call ("caption: text"); forgets them and any unused replies.</summary>
    Public Function TakeDialogs() As List(Of String)
        SyncLock shown
            Dim copy As New List(Of String)(shown)
            shown.Clear()
            SyncLock replies
                replies.Clear()
            End SyncLock
            Return copy
        End SyncLock
    End Function

    Private Function NextReply() As Object
        SyncLock replies
            Return If(replies.Count = 0, Nothing, replies.Dequeue())
        End SyncLock
    End Function

    Private Sub Record(ByVal text As String)
        SyncLock shown
            shown.Add(text)
        End SyncLock
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim message = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim answer = NextReply()
            If message IsNot Nothing Then
                Record(f.Text & ": " & CStr(message.GetValue(f)))
                f.DialogResult = If(TypeOf answer Is DialogResult, DirectCast(answer, DialogResult), FirstButton(f))
            ElseIf TypeOf answer Is Action(Of Form) Then
                Record(f.Text)
                DirectCast(answer, Action(Of Form))(f)
            Else
                Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                Dim prompt = f.Controls.OfType(Of Label)().FirstOrDefault()
                Record(f.Text & ": " & If(prompt Is Nothing, "", prompt.Text))
                If box IsNot Nothing AndAlso TypeOf answer Is String Then box.Text = CStr(answer)
                Dim wanted = If(answer Is Cancel, "Cancel", "OK")
                Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = wanted)
                If button Is Nothing Then
                    f.DialogResult = If(answer Is Cancel, DialogResult.Cancel, DialogResult.OK)
                Else
                    button.PerformClick()
                End If
            End If
            Return
        Next
    End Sub

    ''' <summary>The answer of a message box's left-most button, by its caption.</summary>
    Private Function FirstButton(ByVal f As Form) As DialogResult
        Dim first = f.Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).FirstOrDefault()
        Dim result As DialogResult = DialogResult.OK
        If first IsNot Nothing Then [Enum].TryParse(first.Text, True, result)
        Return result
    End Function
End Module
