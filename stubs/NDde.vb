' Stand-in for NDde (the DDE client library, not served by NuGet) and for the quote programs on the
' other end of it (services "RSS" and "MT4"), which are hosts that aren't rebuilt. Every service,
' topic and item has the value written in a data file: one line "service<TAB>topic<TAB>item<TAB>value".
' The file is named by the environment variable CALVAFEN_DDE_DATA, else dde.txt beside the program.
' A Request answers CF_TEXT with a trailing NUL; Connect fails for a topic the file lacks; an advised
' item raises Advise when its value in the file changes.

Namespace NDde.Client

    Public Class DdeAdviseEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As String, ByVal data As Byte())
            Me.Item = item
            Me.Data = data
        End Sub

        Public ReadOnly Property Item As String
        Public ReadOnly Property Data As Byte()
    End Class

    Public Class DdeClient
        Implements IDisposable

        Private Const PollMilliseconds As Integer = 300
        Private ReadOnly synchronizer As ISynchronizeInvoke
        Private ReadOnly advised As New Dictionary(Of String, String)
        Private poll As Threading.Timer
        Private connected As Boolean

        Public Event Advise As EventHandler(Of DdeAdviseEventArgs)

        Public Sub New(ByVal service As String, ByVal topic As String)
            Me.New(service, topic, Nothing)
        End Sub

        Public Sub New(ByVal service As String, ByVal topic As String, ByVal synchronizingObject As ISynchronizeInvoke)
            Me.service = service
            Me.Topic = topic
            synchronizer = synchronizingObject
        End Sub

        Private ReadOnly service As String
        Public ReadOnly Property Topic As String

        Private Shared ReadOnly Property DataFile As String
            Get
                Dim path = Environment.GetEnvironmentVariable("CALVAFEN_DDE_DATA")
                If String.IsNullOrEmpty(path) Then path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dde.txt")
                Return path
            End Get
        End Property

        ''' <summary>The items of this conversation's service and topic, as the data file holds them now.</summary>
        Private Function ReadTopic() As Dictionary(Of String, String)
            Dim items As New Dictionary(Of String, String)
            If Not File.Exists(DataFile) Then Return items
            Dim lines As String()
            Try
                lines = File.ReadAllLines(DataFile, Encoding.UTF8)
            Catch ex As IOException
                Return Nothing
            End Try
            For Each line In lines
                Dim f = line.Split(CChar(vbTab))
                If f.Length >= 4 AndAlso f(0) = Service AndAlso f(1) = Topic Then items(f(2)) = f(3)
            Next
            Return items
        End Function

        ''' <summary>
        ''' Connect, Request, StartAdvise and StopAdvise signal failure with
        ''' InvalidOperationException here, whereas NDde throws DdeException for these same
        ''' failures, so a catch written for DdeException will not see them from this stub.
        ''' </summary>
        Public Sub Connect()
            Dim items = ReadTopic()
            If items Is Nothing OrElse items.Count = 0 Then
                Throw New InvalidOperationException("The client failed to connect to """ & Service & "|" & Topic & """.")
            End If
            connected = True
        End Sub

        Public Sub Disconnect()
            CheckConnected()
            StopPolling()
            advised.Clear()
            connected = False
        End Sub

        ''' <summary>
        ''' The format and timeout arguments are ignored: the value always comes back as CF_TEXT
        ''' bytes in the default encoding and no timeout applies, whereas NDde passes the format to
        ''' the server and fails a request that outlasts the timeout.
        ''' </summary>
        Public Function Request(ByVal item As String, ByVal format As Integer, ByVal timeout As Integer) As Byte()
            CheckConnected()
            Dim value As String = Nothing
            Dim items = ReadTopic()
            If items Is Nothing OrElse Not items.TryGetValue(item, value) Then
                Throw New InvalidOperationException("The client failed to request """ & item & """.")
            End If
            Return CfText(value)
        End Function

        Public Sub StartAdvise(ByVal item As String, ByVal format As Integer, ByVal hot As Boolean, ByVal timeout As Integer)
            CheckConnected()
            Dim value As String = Nothing
            Dim items = ReadTopic()
            If items Is Nothing OrElse Not items.TryGetValue(item, value) Then
                Throw New InvalidOperationException("The client failed to initiate an advise loop for """ & item & """.")
            End If
            SyncLock advised
                advised(item) = value
            End SyncLock
            If poll Is Nothing Then poll = New Threading.Timer(AddressOf Tick, Nothing, PollMilliseconds, PollMilliseconds)
        End Sub

        Public Sub StopAdvise(ByVal item As String, ByVal timeout As Integer)
            CheckConnected()
            SyncLock advised
                If Not advised.Remove(item) Then
                    Throw New InvalidOperationException("The client failed to terminate the advise loop for """ & item & """.")
                End If
                If advised.Count = 0 Then StopPolling()
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopPolling()
            connected = False
        End Sub

        Private Sub CheckConnected()
            If Not connected Then Throw New InvalidOperationException("The client is not connected.")
        End Sub

        Private Sub StopPolling()
            If poll IsNot Nothing Then
                poll.Dispose()
                poll = Nothing
            End If
        End Sub

        Private Shared Function CfText(ByVal value As String) As Byte()
            Return Encoding.Default.GetBytes(value & ChrW(0))
        End Function

        Private Sub Tick(ByVal state As Object)
            Dim items = ReadTopic()
            If items Is Nothing Then Return
            Dim changes As New List(Of DdeAdviseEventArgs)
            SyncLock advised
                For Each item In New List(Of String)(advised.Keys)
                    Dim value As String = Nothing
                    If items.TryGetValue(item, value) AndAlso value <> advised(item) Then
                        advised(item) = value
                        changes.Add(New DdeAdviseEventArgs(item, CfText(value)))
                    End If
                Next
            End SyncLock
            For Each change In changes
                If synchronizer IsNot Nothing AndAlso synchronizer.InvokeRequired Then
                    Try
                        synchronizer.BeginInvoke(New Action(Of DdeAdviseEventArgs)(AddressOf RaiseAdvise), New Object() {change})
                    Catch ex As InvalidOperationException
                        Return
                    End Try
                Else
                    RaiseAdvise(change)
                End If
            Next
        End Sub

        Private Sub RaiseAdvise(ByVal e As DdeAdviseEventArgs)
            RaiseEvent Advise(Me, e)
        End Sub
    End Class
End Namespace
