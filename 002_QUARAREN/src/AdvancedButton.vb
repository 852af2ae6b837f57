''' <summary>
''' A flat picture button: it draws Icon, and IconOn while the mouse button is held down on it.
''' Click is the control's own event, raised when the press is released over the button.
''' </summary>
Public Class AdvancedButton
    Inherits System.Windows.Forms.Control

    Private mIcon As Bitmap
    Private mIconOn As Bitmap
    Private mPressed As Boolean

    Public Property Icon() As Bitmap
        Get
            Return mIcon
        End Get
        Set(ByVal Value As Bitmap)
            mIcon = Value
            Invalidate()
        End Set
    End Property

    Public Property IconOn() As Bitmap
        Get
            Return mIconOn
        End Get
        Set(ByVal Value As Bitmap)
            mIconOn = Value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        mPressed = True
        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        mPressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim pic As Bitmap = mIcon
        If mPressed And Not mIconOn Is Nothing Then pic = mIconOn
        If Not pic Is Nothing Then e.Graphics.DrawImage(pic, 0, 0, Width, Height)
        MyBase.OnPaint(e)
    End Sub
End Class
