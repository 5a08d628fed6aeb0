Imports System.IO
Imports DungeonMaster

' Windows Forms under Mono wants one form-driving test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace EditorTests
''' <summary>
''' The editor's start: Program.Main loads dmsettings.xml from the application-data folder, shows
''' the main window and saves the settings when it closes. Each test gets its own folder.
''' </summary>
Public Class StartTests
    Inherits EditorFolder

    Private ReadOnly Property SettingsFile() As String
        Get
            ' The settings file sits in the test's own folder, so each test starts without
            ' settings or with the file it wrote itself.
            Return Path.Combine(folder, "dmsettings.xml")
        End Get
    End Property

    <Fact>
    Public Sub StartShowsTheMainWindowAndClosingSavesTheSettings()
        RunEditor(Sub(main)
                      Assert.True(main.Visible)
                      Assert.True(main.ToolStrip1.Visible)
                      Assert.True(main.btnOpen.Visible)
                      Assert.True(main.CompositeMap.Visible)
                      Assert.True(main.picRoom.Visible)
                      Assert.True(main.SplashLogo.Visible)
                      ' Child index 0 is the front of the parent's z-order, so the splash logo
                      ' covers the other controls until an image is opened.
                      Assert.Equal(0, main.SplashLogo.Parent.Controls.GetChildIndex(main.SplashLogo))
                      Assert.True(main.btnAutomaticLevelLoad.Checked)
                      ' The warning button stays unavailable when the settings load without an
                      ' error.
                      Assert.False(main.WarningButton.Available)
                  End Sub)

        ' No settings file existed, so on close the default for automatic level load (true) is
        ' written.
        Assert.Contains("<AutomaticLevelLoad>true</AutomaticLevelLoad>", File.ReadAllText(SettingsFile))
    End Sub

    <Fact>
    Public Sub SavedSettingsAreLoadedAtStart()
        ' The file holds only this one setting, and that is enough to turn automatic level load
        ' off at start.
        File.WriteAllText(SettingsFile, "<?xml version=""1.0""?><Settings><AutomaticLevelLoad>false</AutomaticLevelLoad></Settings>")

        RunEditor(Sub(main) Assert.False(main.btnAutomaticLevelLoad.Checked))

        Assert.Contains("<AutomaticLevelLoad>false</AutomaticLevelLoad>", File.ReadAllText(SettingsFile))
    End Sub

    <Fact>
    Public Sub CorruptSettingsGiveTheWarningAndDefaults()
        ' This XML is cut off inside an element, so loading fails. The editor must still start,
        ' with the warning and the default settings.
        File.WriteAllText(SettingsFile, "<Settings><AutomaticLevelLoad>")

        RunEditor(Sub(main)
                      Assert.True(main.WarningButton.Available)
                      Assert.True(main.btnAutomaticLevelLoad.Checked)
                  End Sub)

        Assert.Equal("An error occured when loading your settings. The file may have been corrupt.", Program.WarningText)
        ' Closing writes the default settings over the corrupt file.
        Assert.Contains("<AutomaticLevelLoad>true</AutomaticLevelLoad>", File.ReadAllText(SettingsFile))
    End Sub
End Class
End Namespace
