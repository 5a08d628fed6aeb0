Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports DungeonMaster

Namespace EditorTests
''' <summary>
''' Steps a test takes on the editor's windows as a user would: Program.Main run on a thread of its
''' own, clicks and drags raised on the controls, so the handlers the program joins to them run;
''' dialogs and menus that wait for the user answered by steps posted to the window's queue before
''' they open. A failure in a posted step is kept and thrown for the test when the editor has closed.
''' </summary>
Friend Module EditorDriver
    Private failure As ExceptionDispatchInfo

    ''' <summary>
    ''' Calls a control's own On... method, which raises the event its handlers listen to.
    ''' </summary>
    Friend Sub Raise(ByVal control As Control, ByVal name As String, ByVal e As EventArgs)
        Try
            control.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

    ''' <summary>
    ''' A mouse click as Windows Forms delivers it: down, click, mouse click, up.
    ''' </summary>
    Friend Sub Click(ByVal control As Control, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        Dim e As New MouseEventArgs(button, 1, x, y, 0)
        For Each name As String In {"OnMouseDown", "OnClick", "OnMouseClick", "OnMouseUp"}
            Raise(control, name, e)
        Next
    End Sub

    ''' <summary>
    ''' Left button down at from, moved by (dx, dy) pixels, released.
    ''' </summary>
    Friend Sub Drag(ByVal control As Control, ByVal from As Point, ByVal dx As Integer, ByVal dy As Integer)
        Raise(control, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0))
        Raise(control, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, from.X + dx, from.Y + dy, 0))
        Raise(control, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, from.X + dx, from.Y + dy, 0))
    End Sub

    Friend Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(Descendants(child)))
    End Function

    Friend Function PrivateField(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return CType(owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner), T)
    End Function

    Friend Function IsFileDialog(ByVal form As Form) As Boolean
        Return TypeOf form IsNot frmMain AndAlso Descendants(form).OfType(Of ComboBox)().Any()
    End Function

    Friend Function IsMessageBox(ByVal form As Form) As Boolean
        Return form.GetType().Name = "MessageBoxForm"
    End Function

    Friend Sub PressButton(ByVal form As Form, ByVal text As String)
        Descendants(form).OfType(Of Button)().First(Function(button) button.Text = text).PerformClick()
    End Sub

    ''' <summary>
    ''' Opens image through the Open button's file dialog.
    ''' </summary>
    Friend Sub OpenImage(ByVal main As frmMain, ByVal image As String)
        Answer(main, AddressOf IsFileDialog,
               Sub(dialog)
                   ' The dialog's file name box is its one editable combo box.
                   Dim name As ComboBox = Descendants(dialog).OfType(Of ComboBox)().First(Function(box) box.GetType() Is GetType(ComboBox) AndAlso box.DropDownStyle = ComboBoxStyle.DropDown)
                   name.Text = image
                   CType(dialog.AcceptButton, Button).PerformClick()
               End Sub)
        main.btnOpen.PerformClick()
        Assert.False(main.SplashLogo.Visible)
    End Sub

    ''' <summary>
    ''' Posts a step that, once the next modal dialog is open (its loop pumps the window's queue),
    ''' finds it and answers it. A failure is kept for the test and the dialog ended.
    ''' </summary>
    Friend Sub Answer(ByVal main As Form, ByVal find As Func(Of Form, Boolean), ByVal reply As Action(Of Form))
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        Dim attempt As Action = Nothing
        attempt = Sub()
                      If main.IsDisposed OrElse main.Disposing Then Return
                      Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(form) form.Visible AndAlso find(form))
                      If dialog Is Nothing Then
                          If DateTime.Now < deadline Then main.BeginInvoke(attempt)
                          Return
                      End If
                      Try
                          reply(dialog)
                      Catch ex As Exception
                          If failure Is Nothing Then failure = ExceptionDispatchInfo.Capture(ex)
                          dialog.DialogResult = DialogResult.Cancel
                      End Try
                  End Sub
        main.BeginInvoke(attempt)
    End Sub

    ''' <summary>
    ''' Posts to window's queue a step for the context menu the next click opens: the pointer is put
    ''' on point of owner and the menu item clicked, then the menu closed (Mono's ContextMenu.Hide).
    ''' </summary>
    Friend Sub AnswerMenu(ByVal window As Form, ByVal menu As ContextMenu, ByVal item As MenuItem, ByVal owner As Control, ByVal point As Point)
        window.BeginInvoke(CType(Sub()
                                     Try
                                         Cursor.Position = owner.PointToScreen(point)
                                         item.PerformClick()
                                     Catch ex As Exception
                                         If failure Is Nothing Then failure = ExceptionDispatchInfo.Capture(ex)
                                     End Try
                                     GetType(ContextMenu).GetMethod("Hide", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menu, Nothing)
                                 End Sub, Action))
    End Sub

    Friend Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim waited As Stopwatch = Stopwatch.StartNew()
        While Not condition() AndAlso waited.Elapsed.TotalSeconds < 10
            Pump(TimeSpan.FromMilliseconds(20))
        End While
        Assert.True(condition())
    End Sub

    Friend Sub Pump(ByVal time As TimeSpan)
        Dim waited As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While waited.Elapsed < time
    End Sub

    ''' <summary>
    ''' Runs Program.Main on a thread of its own; when the main window first idles, job gets it. The
    ''' window is then closed, a save prompt answered No.
    ''' </summary>
    Friend Sub RunEditor(ByVal job As Action(Of frmMain))
        failure = Nothing
        Dim ui As New Thread(
            Sub()
                Dim onIdle As EventHandler = Nothing
                onIdle = Sub(sender, e)
                             RemoveHandler Application.Idle, onIdle
                             Dim main As frmMain = Application.OpenForms.OfType(Of frmMain)().Single()
                             Try
                                 job(main)
                             Catch ex As Exception
                                 If failure Is Nothing Then failure = ExceptionDispatchInfo.Capture(ex)
                             End Try
                             If Not main.IsDisposed Then
                                 Answer(main, AddressOf IsMessageBox, Sub(box) PressButton(box, "No"))
                                 main.Close()
                             End If
                         End Sub
                AddHandler Application.Idle, onIdle
                Program.Main()
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(TimeSpan.FromMinutes(2)), "the editor's window did not close")
        If failure IsNot Nothing Then failure.Throw()
    End Sub
End Module

''' <summary>
''' A folder of each test's own, which the editor takes as its application-data folder, and the
''' path the test writes its image to; the folder is removed and the warning dismissed after it.
''' </summary>
Public MustInherit Class EditorFolder
    Implements IDisposable

    Protected ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly image As String = Path.Combine(folder, "dungeon.nes")
    Private ReadOnly savedConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Protected Sub New()
        Directory.CreateDirectory(folder)
        ' Mono takes the application-data folder from XDG_CONFIG_HOME.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedConfigHome)
        Program.DismissWarning()
        Directory.Delete(folder, True)
    End Sub
End Class
End Namespace
