' Holds application settings as one shared instance that is loaded from or saved to an XML file
' through XmlSerializer. CurrentSettings stays Nothing until TryLoadSettings finds a file or
' CreateDefaultSettings runs. SaveSettings needs one of those to have happened first.
Imports System.Xml.Serialization
Imports System.IO

Namespace DungeonMaster
    <Serializable()> _
    Public Class Settings
        Private Shared _currentSettings As Settings

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True in every new instance; a loaded file overrides it only when its element is present.
        ''' </summary>
        Private _AutomaticLevelLoad As Boolean = True

        Public Property AutomaticLevelLoad() As Boolean
            Get
                Return _AutomaticLevelLoad
            End Get
            Set(ByVal value As Boolean)
                _AutomaticLevelLoad = value
            End Set
        End Property

        Public Shared ReadOnly Property CurrentSettings() As Settings
            Get
                Return _currentSettings
            End Get
        End Property

        ''' <summary>
        ''' Returns False only when the file is absent. A malformed or unreadable file raises the
        ''' stream or serializer exception instead, and since the assignment never runs, the
        ''' previous settings stay in place.
        ''' </summary>
        Public Shared Function TryLoadSettings(ByVal path As String) As Boolean
            If Not File.Exists(path) Then
                Return False
            End If

            Dim ser As New XmlSerializer(GetType(Settings))
            Using str As New FileStream(path, FileMode.Open)
                _currentSettings = CType(ser.Deserialize(str), Settings)
            End Using
            Return True
        End Function

        Public Shared Sub SaveSettings(ByVal Path As String)
            If _currentSettings Is Nothing Then
                Throw New InvalidOperationException("The application attempted to save settings but they don't exist.")
            End If

            Dim ser As New XmlSerializer(GetType(Settings))
            ' FileMode.Create replaces any existing file at Path.
            Using Str As New FileStream(Path, FileMode.Create)
                ser.Serialize(Str, _currentSettings)
            End Using
        End Sub

        Public Shared Sub CreateDefaultSettings()
            _currentSettings = New Settings()
        End Sub
    End Class
End Namespace
