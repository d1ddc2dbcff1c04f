' Types of the replacement obs-websocket-dotnet client (see OBSWebsocket.vb).
Namespace Communication
    ''' <summary>
    ''' Empty here; the library's version carries the close code and reason.
    ''' </summary>
    Public Class ObsDisconnectionInfo
        Inherits EventArgs
    End Class
End Namespace

Namespace Types
    Public Class SceneBasicInfo
        Public Property Name As String
    End Class
End Namespace

Namespace Types.Events
    Public Class ProgramSceneChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property SceneName As String

        Public Sub New(sceneName As String)
            Me.SceneName = sceneName
        End Sub
    End Class

    Public Class CurrentPreviewSceneChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property SceneName As String

        Public Sub New(sceneName As String)
            Me.SceneName = sceneName
        End Sub
    End Class
End Namespace
