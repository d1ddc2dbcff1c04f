' Replacement for the obs-websocket-dotnet client, which the package registry does not serve. It
' speaks obs-websocket protocol 5 (JSON over ws://) with only the members that Tally System calls,
' and without authentication: the program always passes an empty password.
Imports System.Collections.Concurrent
Imports System.Net.WebSockets
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks
Imports Newtonsoft.Json.Linq
Imports OBSWebsocketDotNet.Communication
Imports OBSWebsocketDotNet.Types
Imports OBSWebsocketDotNet.Types.Events

Public Class OBSWebsocket
    Private gniazdo As ClientWebSocket
    Private m_connected As Boolean
    Private ReadOnly odpowiedzi As New ConcurrentDictionary(Of String, TaskCompletionSource(Of JObject))

    Public Event Connected As EventHandler
    Public Event Disconnected As EventHandler(Of ObsDisconnectionInfo)
    Public Event CurrentProgramSceneChanged As EventHandler(Of ProgramSceneChangedEventArgs)
    Public Event CurrentPreviewSceneChanged As EventHandler(Of CurrentPreviewSceneChangedEventArgs)
    Public Event StudioModeStateChanged(sender As Object, enabled As Boolean)

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return m_connected
        End Get
    End Property

    ''' <summary>
    ''' Returns at once. The client counts as connected when the server answers Identify with
    ''' Identified; the events are raised on the thread that reads the socket.
    ''' </summary>
    Public Sub ConnectAsync(url As String, password As String)
        gniazdo = New ClientWebSocket()
        Task.Run(Function() odbieraj(New Uri(url)))
    End Sub

    Public Sub Disconnect()
        m_connected = False
        Try
            gniazdo.CloseOutputAsync(WebSocketCloseStatus.NormalClosure, "", CancellationToken.None).Wait(1000)
        Catch ex As Exception
        End Try
    End Sub

    Public Function ListScenes() As List(Of SceneBasicInfo)
        Dim id As String = Guid.NewGuid().ToString()
        Dim czeka As New TaskCompletionSource(Of JObject)()
        odpowiedzi(id) = czeka
        wyslij(6, New JObject From {{"requestType", "GetSceneList"}, {"requestId", id}})
        If Not czeka.Task.Wait(5000) Then Throw New TimeoutException("GetSceneList")
        Dim sceny As New List(Of SceneBasicInfo)
        ' requestStatus is never read, so a failed request arrives here without responseData,
        ' whereas the library checks the status and throws ErrorResponseException.
        For Each scena In czeka.Task.Result("responseData")("scenes")
            sceny.Add(New SceneBasicInfo With {.Name = scena.Value(Of String)("sceneName")})
        Next
        Return sceny
    End Function

    Private Async Function odbieraj(adres As Uri) As Task
        Try
            Await gniazdo.ConnectAsync(adres, CancellationToken.None)
            Dim bufor(8191) As Byte
            Do
                Dim tresc As New IO.MemoryStream()
                Dim wynik As WebSocketReceiveResult
                Do
                    wynik = Await gniazdo.ReceiveAsync(New ArraySegment(Of Byte)(bufor), CancellationToken.None)
                    tresc.Write(bufor, 0, wynik.Count)
                Loop Until wynik.EndOfMessage
                If wynik.MessageType = WebSocketMessageType.Close Then Exit Do
                obsluz(JObject.Parse(Encoding.UTF8.GetString(tresc.ToArray())))
            Loop
        Catch ex As Exception
            ' Nie powiodło się połączenie albo zostało zerwane
        End Try
        m_connected = False
        RaiseEvent Disconnected(Me, New ObsDisconnectionInfo())
    End Function

    Private Sub obsluz(wiadomosc As JObject)
        Dim d As JObject = wiadomosc("d")
        Select Case wiadomosc.Value(Of Integer)("op")
            Case 0 ' Hello
                wyslij(1, New JObject From {{"rpcVersion", 1}})
            Case 2 ' Identified
                m_connected = True
                RaiseEvent Connected(Me, EventArgs.Empty)
            Case 5 ' Event
                Dim dane As JObject = d("eventData")
                Select Case d.Value(Of String)("eventType")
                    Case "CurrentProgramSceneChanged"
                        RaiseEvent CurrentProgramSceneChanged(Me, New ProgramSceneChangedEventArgs(dane.Value(Of String)("sceneName")))
                    Case "CurrentPreviewSceneChanged"
                        RaiseEvent CurrentPreviewSceneChanged(Me, New CurrentPreviewSceneChangedEventArgs(dane.Value(Of String)("sceneName")))
                    Case "StudioModeStateChanged"
                        RaiseEvent StudioModeStateChanged(Me, dane.Value(Of Boolean)("studioModeEnabled"))
                End Select
            Case 7 ' RequestResponse
                Dim czeka As TaskCompletionSource(Of JObject) = Nothing
                If odpowiedzi.TryRemove(d.Value(Of String)("requestId"), czeka) Then czeka.SetResult(d)
        End Select
    End Sub

    Private Sub wyslij(op As Integer, d As JObject)
        Dim dane As Byte() = Encoding.UTF8.GetBytes(New JObject From {{"op", op}, {"d", d}}.ToString(Newtonsoft.Json.Formatting.None))
        SyncLock gniazdo
            gniazdo.SendAsync(New ArraySegment(Of Byte)(dane), WebSocketMessageType.Text, True, CancellationToken.None).Wait()
        End SyncLock
    End Sub
End Class
