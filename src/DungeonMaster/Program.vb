Imports System.Windows.Forms
Imports System.IO


Namespace DungeonMaster
''' <summary>
''' Loads settings from an XML file in the user's application data folder, runs the main form, then
''' saves settings to the same path once the form closes. Loading must come first, since it sets the
''' path that saving uses. A failed load falls back to default settings and keeps a warning readable
''' through WarningText until DismissWarning clears it.
''' </summary>
Public Class Program
    ''' <summary>
    ''' Stays set until DismissWarning clears it.
    ''' </summary>
    Private Shared _WarningText As String
    Private Shared _SettingsPath As String

    Public Shared ReadOnly Property WarningText() As String
        Get
            Return _WarningText
        End Get
    End Property
    Public Shared Sub DismissWarning()
        _WarningText = Nothing
    End Sub
    'The main entry point for the application.
    <STAThread()> _
    Public Shared Sub Main()
        LoadApplicationSettings()

        Application.EnableVisualStyles()

        ' Run blocks until the main form closes, so settings are saved only on exit.
        Application.Run(New frmMain())

        SaveApplicationSettings()
    End Sub

    Public Shared Sub LoadApplicationSettings()
        _SettingsPath = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "dmsettings.xml")

        Try
            ' A False result gets defaults silently; only an InvalidOperationException also sets
            ' the warning.
            If Not Settings.TryLoadSettings(_SettingsPath) Then
                Settings.CreateDefaultSettings()
            End If
        Catch ex As InvalidOperationException
            _WarningText = "An error occured when loading your settings. The file may have been corrupt."
            Settings.CreateDefaultSettings()
        End Try
    End Sub

    Public Shared Sub SaveApplicationSettings()
        Try
            Settings.SaveSettings(_SettingsPath)
        Catch ex As Exception
            MessageBox.Show("An error occurred while saving application settings (" + ex.GetType.ToString + ": " + ex.Message + "). Your current settings may have been lost.", "Dungeon Master - Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
End Namespace
