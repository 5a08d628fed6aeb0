Namespace DungeonMaster
Public Class ItemPicker
    Inherits System.Windows.Forms.Control

#Region " Windows Form Designer generated code "

    Public Class ItemEventArgs
        Inherits System.EventArgs

        Dim _ItemNumber As Integer

        Public Sub New(ByVal Item As Integer)
            MyBase.New()
            _ItemNumber = Item
        End Sub

        Public ReadOnly Property ItemNumber() As Integer
            Get
                Return _ItemNumber
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Selectable lets the control take focus, which ShowPicker relies on and whose loss hides the
    ''' picker.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.SetStyle(ControlStyles.Selectable, True)
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If _Graphics Is Nothing = False Then
                _Graphics.Dispose()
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ItemPicker))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Name = "ItemPicker"
        Me.Size = New System.Drawing.Size(160, 80)

    End Sub

#End Region

    Dim _Graphics As Graphics

    Private Sub ItemPicker_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus

    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        If pevent.Graphics Is Nothing Then Exit Sub

        ' Source and destination are the same rectangle, so only the invalid region is copied 1:1
        ' from the background.
        pevent.Graphics.DrawImage(Me.BackgroundImage, _
                                pevent.ClipRectangle, _
                                pevent.ClipRectangle, _
                                GraphicsUnit.Pixel)
    End Sub

    Protected Overrides Sub OnInvalidated(ByVal e As System.Windows.Forms.InvalidateEventArgs)
        ' Paints at once through the graphics cached in OnHandleCreated. Before a handle exists
        ' that is Nothing, and OnPaint returns early.
        Me.OnPaint(New PaintEventArgs(_Graphics, e.InvalidRect))
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        ' A recreated handle needs new graphics, so the old object is released first.
        If _Graphics Is Nothing = False Then
            _Graphics.Dispose()
        End If
        _Graphics = Me.CreateGraphics

    End Sub

    Public Sub ShowPicker()
        ' The control is shown before it is focused, since a hidden control cannot take focus.
        Me.Show()
        Me.Focus()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        Me.Hide()
    End Sub

    Public Event ItemSelected(ByVal sender As Object, ByVal e As ItemEventArgs)
End Class
End Namespace
