' Stand-in for AgentObjects (Microsoft Agent, a COM speech character, not to be had here): a
' character is a small window that shows its name, the animation it plays and what it speaks.
Namespace AgentObjects

    Public Class Agent
        Public Property Connected As Boolean
        Public ReadOnly Property Characters As New AgentCharacters()
    End Class

    Public Class AgentCharacters
        Private ReadOnly loaded As New Dictionary(Of String, AgentCharacter)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Loads the character file under an id; a missing file fails, as Agent's Load does.</summary>
        Public Sub Load(ByVal characterId As String, ByVal loadKey As String)
            If Not IO.File.Exists(loadKey) Then Throw New IO.FileNotFoundException("Agent character file not found", loadKey)
            If loaded.ContainsKey(characterId) Then Throw New InvalidOperationException("Agent character already loaded: " & characterId)
            loaded(characterId) = New AgentCharacter(IO.Path.GetFileNameWithoutExtension(loadKey))
        End Sub

        Public Sub Unload(ByVal characterId As String)
            Dim character As AgentCharacter = Nothing
            If loaded.TryGetValue(characterId, character) Then
                character.Hide()
                loaded.Remove(characterId)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal characterId As String) As AgentCharacter
            Get
                Return loaded(characterId)
            End Get
        End Property
    End Class

    Public Class AgentCharacter
        Private ReadOnly window As New Form()
        Private ReadOnly caption As New Label()

        Public Sub New(ByVal name As String)
            window.FormBorderStyle = FormBorderStyle.FixedToolWindow
            window.StartPosition = FormStartPosition.Manual
            window.ShowInTaskbar = False
            window.TopMost = True
            window.Text = name
            window.Size = New Size(260, 110)
            caption.Dock = DockStyle.Fill
            window.Controls.Add(caption)
        End Sub

        Public Property Animation As String = ""
        Public Property LastSpoken As String = ""

        Public Property Left As Integer
            Get
                Return window.Left
            End Get
            Set(ByVal value As Integer)
                window.Left = value
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return window.Top
            End Get
            Set(ByVal value As Integer)
                window.Top = value
            End Set
        End Property

        Public Sub Show()
            window.Show()
        End Sub

        Public Sub Hide()
            window.Hide()
        End Sub

        ''' <summary>
        ''' Play only stores the animation name and redraws it in brackets in the caption, while
        ''' Microsoft Agent plays that animation on the character.
        ''' </summary>
        Public Sub Play(ByVal animation As String)
            Me.Animation = animation
            Refresh()
        End Sub

        ''' <summary>
        ''' Speak only puts the text in the caption under the animation name, while Microsoft Agent
        ''' shows it in a word balloon and speaks it when a speech engine is present.
        ''' </summary>
        Public Sub Speak(ByVal text As String)
            LastSpoken = text
            Refresh()
        End Sub

        Private Sub Refresh()
            caption.Text = "[" & Animation & "]" & vbCrLf & LastSpoken
            window.Refresh()
        End Sub
    End Class
End Namespace
