' A reusable message box: the caller passes a title, body text and up to three button captions,
' and the form fits its text label to the text, shows only the buttons given, then opens modally
' or modelessly. Clicking any button stores its caption and hides the form, so after a modal
' ShowInfo returns the caller reads ClickedButton.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DungeonMaster
Public Class Popup
    ''' <summary>
    ''' Caption of the last clicked button; ShowInfo never resets it, so it keeps the previous
    ''' answer until a new click.
    ''' </summary>
    Private result As String
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Nothing for a caption hides that button; when shown modelessly, this returns before any
    ''' click.
    ''' </summary>
    Public Sub ShowInfo(ByVal title As String, ByVal text As String, ByVal Button1Text As String, ByVal Button2Text As String, ByVal Button3Text As String, ByVal Dialog As Boolean)
        Me.Text = title
        TitleLabel.Text = title
        TextLabel.Text = text
        Dim tgfx As Graphics = TextLabel.CreateGraphics
        ' Wrapped height at the label width minus 8, so every line of text shows.
        Me.TextLabel.Height = CInt(tgfx.MeasureString(text, TextLabel.Font, TextLabel.Width - 8).Height)
        tgfx.Dispose()
        If Button1Text Is Nothing Then
            Button1.Visible = False
        Else
            Button1.Visible = True
            Button1.Text = Button1Text
        End If
        If Button2Text Is Nothing Then
            Button2.Visible = False
        Else
            Button2.Visible = True
            Button2.Text = Button2Text
        End If
        If Button3Text Is Nothing Then
            Button3.Visible = False
        Else
            Button3.Visible = True
            Button3.Text = Button3Text
        End If
        If Dialog Then
            Me.ShowDialog()
        Else
            Me.Show()
        End If
    End Sub
    Public ReadOnly Property ClickedButton() As String
        Get
            Return result
        End Get
    End Property
    Public Sub ShowInfo(ByVal title As String, ByVal text As String, ByVal Button1Text As String, ByVal Button2Text As String, ByVal Button3Text As String)
        ShowInfo(title, text, Button1Text, Button2Text, Button3Text, True)
    End Sub
    ''' <summary>
    ''' The shorter overloads fill buttons from the right, so two captions go to Button2 and
    ''' Button3.
    ''' </summary>
    Public Sub ShowInfo(ByVal title As String, ByVal text As String, ByVal Button1Text As String, ByVal Button2Text As String)
        ShowInfo(title, text, Nothing, Button1Text, Button2Text, True)
    End Sub
    Public Sub ShowInfo(ByVal title As String, ByVal text As String, ByVal Button1Text As String)
        ShowInfo(title, text, Nothing, Nothing, Button1Text, True)
    End Sub
    Public Sub ShowInfo(ByVal title As String, ByVal text As String)
        ShowInfo(title, text, Nothing, Nothing, "OK", True)
    End Sub

    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click, Button2.Click, Button1.Click
        result = CType(sender, Button).Text
        ' Mono leaves the owner disabled after a modal form that is only hidden; a result ends it.
        Me.DialogResult = DialogResult.OK
        ' Hiding rather than closing keeps the form for the next ShowInfo.
        Me.Hide()
    End Sub
End Class
End Namespace
