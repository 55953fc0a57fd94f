' Stand-in for the Pocket PC's soft input panel (its on-screen keyboard), which Windows CE provides
' as Microsoft.WindowsCE.Forms.InputPanel; this machine has no such device. It holds only the
' members the forms use: Enabled raises EnabledChanged when it changes, and VisibleDesktop is the
' primary screen's working area less the panel's height while the panel is up.
Namespace Global.Microsoft.WindowsCE.Forms
    Public Class InputPanel
        ' Height of the device's panel, taken off the bottom of the desktop while it is up.
        Private Const PanelHeight As Integer = 80
        Private mEnabled As Boolean = False

        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                If Value <> mEnabled Then
                    mEnabled = Value
                    RaiseEvent EnabledChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public ReadOnly Property VisibleDesktop() As Rectangle
            Get
                Dim r As Rectangle = Screen.PrimaryScreen.WorkingArea
                If mEnabled Then r.Height -= PanelHeight
                Return r
            End Get
        End Property
    End Class
End Namespace
