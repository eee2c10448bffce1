' Stand-in for the Windows functions that Module1 declared from kernel32, winmm and user32 (no
' Windows DLLs here). Same names and signatures, so Module1's calls reach these instead.
' Mailslots are carried by loopback UDP datagrams: a slot name maps to a fixed port on 127.0.0.1,
' the one reader binds it, and each written record is one datagram, so the 80-byte
' mailslotautodealdata records pass from one process to another on this machine. The ports lie in
' the 1000 from CALVAFEN_MAILSLOT_PORTS (default 40000).

Public Module WindowsApi
    Private Const MAILSLOT_NO_MESSAGE As Integer = -1
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const HELP_QUIT As Integer = 2

    Private Class Mailslot
        Public Socket As Socket
        Public IsReader As Boolean
        Public ReadOnly Queue As New Queue(Of Byte())
    End Class

    Private ReadOnly openHandles As New Dictionary(Of Integer, Mailslot)
    Private nextHandle As Integer = 1000
    Private lockedWindow As Integer
    Private helpWindow As Form

    ''' <summary>The loopback port that stands for a mailslot name such as \\.\mailslot\name.</summary>
    Public Function MailslotPort(ByVal name As String) As Integer
        Dim key = name.ToLowerInvariant()
        Dim at = key.IndexOf("\mailslot\", StringComparison.Ordinal)
        If at >= 0 Then key = key.Substring(at + "\mailslot\".Length)
        Dim hash As UInteger = 2166136261UI
        For Each b In Text.Encoding.UTF8.GetBytes(key)
            hash = CUInt((CULng(hash Xor b) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Dim first As Integer
        If Not Integer.TryParse(Environment.GetEnvironmentVariable("CALVAFEN_MAILSLOT_PORTS"), first) Then first = 40000
        Return first + CInt(hash Mod 1000UI)
    End Function

    Private Function AddHandle(ByVal slot As Mailslot) As Integer
        SyncLock openHandles
            nextHandle += 1
            openHandles(nextHandle) = slot
            Return nextHandle
        End SyncLock
    End Function

    Private Function FindHandle(ByVal handle As Integer) As Mailslot
        Dim slot As Mailslot = Nothing
        SyncLock openHandles
            openHandles.TryGetValue(handle, slot)
        End SyncLock
        Return slot
    End Function

    Private Function BindReader(ByVal port As Integer) As Socket
        Dim socket As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        Try
            socket.ExclusiveAddressUse = True
            socket.Bind(New IPEndPoint(IPAddress.Loopback, port))
            socket.Blocking = False
            Return socket
        Catch ex As SocketException
            socket.Close()
            Return Nothing
        End Try
    End Function

    ''' <summary>Creates the one reader of a slot name; -1 when the name has a reader already.</summary>
    Public Function CreateMailslot(ByVal lpName As String, ByVal nMaxMessageSize As Integer, ByVal lReadTimeout As Integer, ByVal lpSecurityAttributes As Integer) As Integer
        ' nMaxMessageSize and lReadTimeout are ignored, so a read here never waits. Windows waits
        ' up to lReadTimeout for a message to arrive.
        Dim socket = BindReader(MailslotPort(lpName))
        If socket Is Nothing Then Return INVALID_HANDLE_VALUE
        Return AddHandle(New Mailslot With {.Socket = socket, .IsReader = True})
    End Function

    ''' <summary>Moves what has arrived into the slot's queue.</summary>
    Private Sub Drain(ByVal slot As Mailslot)
        Dim buffer(65535) As Byte
        While slot.Socket.Available > 0
            Dim sender As EndPoint = New IPEndPoint(IPAddress.Any, 0)
            Dim n = slot.Socket.ReceiveFrom(buffer, sender)
            Dim message(n - 1) As Byte
            Array.Copy(buffer, message, n)
            slot.Queue.Enqueue(message)
        End While
    End Sub

    Public Function GetMailslotInfo(ByVal hMailslot As Integer, ByRef lpMaxMessageSize As Integer, ByRef lpNextSize As Integer, ByRef lpMessageCount As Integer, ByRef lpReadTimeout As Integer) As Integer
        Dim slot = FindHandle(hMailslot)
        If slot Is Nothing OrElse Not slot.IsReader Then Return 0
        Drain(slot)
        ' Windows reports the size limit and read timeout given at creation, but this stub always
        ' gives 0 for both.
        lpMaxMessageSize = 0
        lpReadTimeout = 0
        lpMessageCount = slot.Queue.Count
        lpNextSize = If(slot.Queue.Count = 0, MAILSLOT_NO_MESSAGE, slot.Queue.Peek().Length)
        Return 1
    End Function

    ''' <summary>Opens a slot for writing; fails as Windows does when the slot has no reader.</summary>
    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
        ' Only mailslot names open here, and any other path fails with INVALID_HANDLE_VALUE, where
        ' Windows would open or create the file. The access, share and creation arguments are
        ' ignored.
        If lpFileName.IndexOf("\mailslot\", StringComparison.OrdinalIgnoreCase) < 0 Then Return INVALID_HANDLE_VALUE
        Dim port = MailslotPort(lpFileName)
        Dim probe = BindReader(port)
        If probe IsNot Nothing Then
            probe.Close()
            Return INVALID_HANDLE_VALUE
        End If
        Dim socket As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        socket.Connect(New IPEndPoint(IPAddress.Loopback, port))
        Return AddHandle(New Mailslot With {.Socket = socket})
    End Function

    Public Function WriteFile(Of T As Structure)(ByVal hFile As Integer, ByRef lpBuffer As T, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
        Dim slot = FindHandle(hFile)
        If slot Is Nothing OrElse slot.IsReader Then Return 0
        Dim bytes = StructureBytes(lpBuffer)
        If nNumberOfBytesToWrite > bytes.Length Then Return 0
        lpNumberOfBytesWritten = slot.Socket.Send(bytes, nNumberOfBytesToWrite, SocketFlags.None)
        Return 1
    End Function

    ''' <summary>
    ''' Reads the next message into the structure's first bytes; the rest keep their values. A buffer
    ''' smaller than the message fails and leaves the message queued, as a mailslot read does.
    ''' </summary>
    Public Function ReadFile(Of T As Structure)(ByVal hFile As Integer, ByRef lpBuffer As T, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
        Dim bytes = StructureBytes(lpBuffer)
        Dim message = NextMessage(hFile, Math.Min(nNumberOfBytesToRead, bytes.Length))
        If message Is Nothing Then Return 0
        Array.Copy(message, bytes, message.Length)
        Dim pinned = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        Try
            lpBuffer = CType(Marshal.PtrToStructure(pinned.AddrOfPinnedObject(), GetType(T)), T)
        Finally
            pinned.Free()
        End Try
        lpNumberOfBytesRead = message.Length
        Return 1
    End Function

    Public Function ReadFileBytes(ByVal hFile As Integer, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
        Dim message = NextMessage(hFile, Math.Min(nNumberOfBytesToRead, lpBuffer.Length))
        If message Is Nothing Then Return 0
        Array.Copy(message, lpBuffer, message.Length)
        lpNumberOfBytesRead = message.Length
        Return 1
    End Function

    Private Function NextMessage(ByVal hFile As Integer, ByVal room As Integer) As Byte()
        Dim slot = FindHandle(hFile)
        If slot Is Nothing OrElse Not slot.IsReader Then Return Nothing
        Drain(slot)
        If slot.Queue.Count = 0 OrElse slot.Queue.Peek().Length > room Then Return Nothing
        Return slot.Queue.Dequeue()
    End Function

    Private Function StructureBytes(Of T As Structure)(ByVal value As T) As Byte()
        Dim bytes(Marshal.SizeOf(GetType(T)) - 1) As Byte
        Dim pinned = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        Try
            Marshal.StructureToPtr(value, pinned.AddrOfPinnedObject(), False)
        Finally
            pinned.Free()
        End Try
        Return bytes
    End Function

    Public Function CloseHandle(ByVal hObject As Integer) As Integer
        Dim slot = FindHandle(hObject)
        If slot Is Nothing Then Return 0
        SyncLock openHandles
            openHandles.Remove(hObject)
        End SyncLock
        slot.Socket.Close()
        Return 1
    End Function

    ''' <summary>Milliseconds since the system started, as winmm's timer gives them.</summary>
    Public Function timeGetTime() As Integer
        Return Environment.TickCount
    End Function

    Public Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Integer
        ' Only forms of this process are found by handle, and of the flags only SWP_NOSIZE and
        ' SWP_NOMOVE are honoured. Windows positions any top-level window and honours all SWP
        ' flags.
        Dim form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If form Is Nothing Then Return 0
        If hWndInsertAfter = HWND_TOPMOST Then
            form.TopMost = True
            form.BringToFront()
        ElseIf hWndInsertAfter = HWND_NOTOPMOST Then
            form.TopMost = False
        End If
        If (uFlags And SWP_NOMOVE) = 0 Then form.Location = New Point(X, Y)
        If (uFlags And SWP_NOSIZE) = 0 Then form.Size = New Size(cx, cy)
        Return 1
    End Function

    Public Function GetActiveWindow() As Integer
        Dim form = System.Windows.Forms.Form.ActiveForm
        Return If(form Is Nothing, 0, form.Handle.ToInt32())
    End Function

    ''' <summary>Holds drawing of one window until it is unlocked with 0; one window at a time.</summary>
    Public Function LockWindowUpdate(ByVal hWndLock As Integer) As Integer
        If hWndLock = 0 Then
            Dim control = System.Windows.Forms.Control.FromHandle(New IntPtr(lockedWindow))
            lockedWindow = 0
            If control IsNot Nothing Then
                control.ResumeLayout()
                control.Refresh()
            End If
            Return 1
        End If
        If lockedWindow <> 0 Then Return 0
        Dim target = System.Windows.Forms.Control.FromHandle(New IntPtr(hWndLock))
        If target Is Nothing Then Return 0
        lockedWindow = hWndLock
        ' SuspendLayout holds only layout, so the window still repaints. Windows stops all drawing
        ' to a locked window until it is unlocked.
        target.SuspendLayout()
        Return 1
    End Function

    ''' <summary>Shows the named help file's text in a window; HELP_QUIT closes it.</summary>
    Public Function WinHelp(ByVal hWndMain As Integer, ByVal lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
        If helpWindow IsNot Nothing AndAlso helpWindow.IsDisposed Then helpWindow = Nothing
        If uCommand = HELP_QUIT Then
            If helpWindow IsNot Nothing Then helpWindow.Close()
            Return 1
        End If
        ' The file is shown as plain UTF-8 text. Windows Help renders a compiled help file and
        ' acts on topic commands in uCommand and dwData, which this stub ignores apart from
        ' HELP_QUIT.
        If Not IO.File.Exists(lpszHelp) Then Return 0
        If helpWindow Is Nothing Then
            helpWindow = New Form With {.Size = New Size(600, 480)}
            helpWindow.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill})
        End If
        helpWindow.Text = IO.Path.GetFileName(lpszHelp)
        helpWindow.Controls(0).Text = IO.File.ReadAllText(lpszHelp, Text.Encoding.UTF8).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        helpWindow.Show()
        helpWindow.BringToFront()
        Return 1
    End Function
End Module
