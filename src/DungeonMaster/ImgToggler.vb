Option Explicit On 

Namespace DungeonMaster
''' <summary>
''' Shows one frame of a horizontal strip of state images and steps through the states on mouse
''' clicks, raising ValueChanged after each step.
''' </summary>
Public Class ImgToggler
    Inherits System.Windows.Forms.Control

    Public Delegate Sub ValueChangedEventHandler(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event ValueChanged As ValueChangedEventHandler

    Dim _ImageSize As Size
    Dim _StateCount As Integer
    Dim _State As Integer
    Dim BGImage As New Bitmap(32, 32)
    Dim gBGImage As Graphics = Graphics.FromImage(BGImage)

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        Me.BackgroundImage = BGImage
    End Sub

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region
    Public Property StateCount() As Integer
        Get
            Return _StateCount
        End Get
        Set(ByVal Value As Integer)
            _StateCount = Value
            Me.Image = _Source
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            _State = (_State + 1) Mod StateCount
        Else
            ' Adding StateCount before Mod keeps the result non-negative, since VB's Mod takes the
            ' sign of the dividend. State 0 of 3 steps back to 2.
            _State = (_State - 1 + _StateCount) Mod StateCount
        End If

        DrawState()

        RaiseEvent ValueChanged(Me, New System.EventArgs)

    End Sub

    Public Property Image() As Image
        Get
            Return _Source
        End Get
        Set(ByVal Value As Image)
            ' One frame is the strip's width divided by the state count, known once both are set.
            _Source = Value
            If _Source IsNot Nothing AndAlso _StateCount > 0 Then _ImageSize = New Size(_Source.Width \ _StateCount, _Source.Height)
            DrawState()
        End Set
    End Property


    Public Property State() As Integer
        Get
            Return _State
        End Get

        Set(ByVal Value As Integer)
            ' The value is not clamped. It only picks which frame DrawState copies.
            _State = Value
            Me.DrawState()
        End Set
    End Property

    Public Property BoolState() As Boolean
        Get
            ' Any nonzero state reads as True. Setting maps it back to 0 or 1.
            Select Case _State
                Case 0
                    Return False
                Case Else
                    Return True
            End Select
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                _State = 1
            Else
                _State = 0
            End If
            DrawState()
        End Set
    End Property

    Dim _Source As Bitmap

    Private Sub DrawState()
        'render the bitmap on its background buffer

        Dim w As Integer = _ImageSize.Width
        Dim h As Integer = _ImageSize.Height

        ' Frames sit side by side, so with 16-pixel frames state 2 is read from X = 32. Drawing
        ' lands in the 32x32 buffer, so anything larger is cut off.
        Dim SourceRectangle As Rectangle = New Rectangle(_State * w, 0, w, h)
        Dim DestinationRectangle As Rectangle = New Rectangle(0, 0, w, h)

        ' Without a source the buffer keeps its previous contents, but the control still repaints.
        If Not (_Source Is Nothing) Then
            gBGImage.DrawImage(_Source, DestinationRectangle, SourceRectangle, GraphicsUnit.Pixel)
        End If

        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnInvalidated(ByVal e As System.Windows.Forms.InvalidateEventArgs)
        ' Draws the buffer at once instead of waiting for a Paint message. The base method is not
        ' called, so Invalidated subscribers are not notified.
        Using g As Graphics = Me.CreateGraphics
            g.DrawImageUnscaled(Me.BGImage, 0, 0)
        End Using
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
        pevent.Graphics.Clear(Me.BackColor)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.Clear(Me.BackColor)
        e.Graphics.DrawImageUnscaled(Me.BGImage, 0, 0)
    End Sub
End Class
End Namespace
