' Stand-in for AxComctlLib.AxStatusBar (the Common Controls StatusBar ActiveX control, not to be
' had here): Windows Forms' own StatusBar with the designer's ISupportInitialize and OcxState, and
' the control's date and time panels (ComctlLib.Panel with Style sbrDate/sbrTime), which keep
' themselves current.

Namespace AxComctlLib

    Public Class AxStatusBar
        Inherits StatusBar
        Implements ISupportInitialize

        Private WithEvents Clock As New Timer() With {.Interval = 1000, .Enabled = True}

        ''' <summary>The ActiveX control's saved state; the stand-in keeps it and uses none of it.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Date and time panels show the date and the time as they change.</summary>
        Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
            For Each item As StatusBarPanel In Panels
                Dim panel = TryCast(item, ComctlLib.Panel)
                If panel IsNot Nothing Then panel.ShowNow()
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Clock.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace

Namespace ComctlLib

    Public Enum PanelStyleConstants
        sbrTime = 5
        sbrDate = 6
    End Enum

    ''' <summary>A status bar panel; with Style sbrDate or sbrTime it shows the date or the time.</summary>
    Public Class Panel
        Inherits StatusBarPanel

        Private panelStyle As PanelStyleConstants

        Public Shadows Property Style As PanelStyleConstants
            Get
                Return panelStyle
            End Get
            Set(ByVal value As PanelStyleConstants)
                panelStyle = value
                ShowNow()
            End Set
        End Property

        Friend Sub ShowNow()
            If panelStyle = PanelStyleConstants.sbrDate Then
                Text = Format(Now, "yyyy/MM/dd")
            ElseIf panelStyle = PanelStyleConstants.sbrTime Then
                Text = Format(Now, "H:mm")
            End If
        End Sub
    End Class
End Namespace
