' A picture box that flips a movable flag on each click, shows a matching resource image and
' raises MovableChanged only when the flag actually changes.
Namespace DungeonMaster

Public Class BlockToggler
    Inherits System.Windows.Forms.PictureBox
    Private _Movable As Boolean
    Public Property Movable() As Boolean
        Get
            Return _Movable
        End Get
        Set(ByVal Value As Boolean)
            Dim changed As Boolean = (Value <> _Movable)
            ' The image is set even when the value is unchanged, so the initial False still shows
            ' BlockFixed.
            _Movable = Value
            If Value Then
                MyBase.Image = My.Resources.BlockMovable
            Else
                MyBase.Image = My.Resources.BlockFixed
            End If
            If changed Then RaiseEvent MovableChanged(Me, Nothing)
        End Set
    End Property

    Public Event MovableChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        Me.BackColor = System.Drawing.Color.Transparent
        ' With double-click handling off, quick successive clicks each toggle.
        SetStyle(System.Windows.Forms.ControlStyles.StandardDoubleClick, False)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Movable = Not _Movable
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Reads as Nothing and ignores writes made through this type, so only the state image set via
    ''' MyBase is shown.
    ''' </summary>
    Public Overloads Property Image() As System.Drawing.Image
        Get
            Image = Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
        End Set
    End Property
End Class

End Namespace
