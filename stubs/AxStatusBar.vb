' Stand-in for AxComctlLib.AxStatusBar (the Common Controls StatusBar ActiveX control, not to be
' had here): Windows Forms' own StatusBar with the designer's ISupportInitialize and OcxState.

Namespace AxComctlLib

    Public Class AxStatusBar
        Inherits StatusBar
        Implements ISupportInitialize

        ''' <summary>The ActiveX control's saved state; the stand-in keeps it and uses none of it.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
