' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Pocket PC's on-screen keyboard, a part
' of the device that the desktop does not have. Enabled only records whether the keyboard would
' be shown.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Private mEnabled As Boolean

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                mEnabled = Value
            End Set
        End Property
    End Class
End Namespace
