' Stand-ins for the Flash Player and Windows Media Player controls: each shows the address it was
' given and plays nothing.
Namespace AxShockwaveFlashObjects

    Public Class AxShockwaveFlash
        Inherits Control

        Public Sub LoadMovie(ByVal layer As Integer, ByVal url As String)
            Text = url
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.DrawString("Flash: " & Text, Font, Brushes.Gray, ClientRectangle)
        End Sub
    End Class

End Namespace

Namespace AxWMPLib

    Public Class AxWindowsMediaPlayer
        Inherits Control

        Public Property URL() As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.DrawString("Media Player: " & Text, Font, Brushes.Gray, ClientRectangle)
        End Sub
    End Class

End Namespace
