' Stand-in for OBS Studio, which can't run here. It listens for websocket clients on 127.0.0.1 and
' speaks obs-websocket protocol 5 as far as the replacement client in stubs/OBSWebsocketDotNet uses
' it: Hello (no authentication), Identify and Identified, the request GetSceneList, and the events
' CurrentProgramSceneChanged, CurrentPreviewSceneChanged and StudioModeStateChanged.
'
' Start: obs-studio [--port N] SCENE... (port 4455 unless one is given). Standard input takes the
' lines "program NAME", "preview NAME", "studio on" and "studio off". Everything it receives and
' sends is printed.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.WebSockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

Module ObsStudio

    Dim sceny As New List(Of String)
    Dim program As String = ""
    Dim podglad As String = ""
    Dim klienci As New List(Of WebSocket)

    Sub Main(args As String())
        Dim port As Integer = 4455
        For i = 0 To args.Length - 1
            If args(i) = "--port" Then
                port = Integer.Parse(args(i + 1))
                i += 1
            Else
                sceny.Add(args(i))
            End If
        Next
        If sceny.Count > 0 Then
            program = sceny(0)
            podglad = sceny(0)
        End If

        Dim nasluch As New TcpListener(IPAddress.Loopback, port)
        nasluch.Start()
        Console.WriteLine("OBS: ws://127.0.0.1:" & port & ", sceny: " & String.Join(", ", sceny))
        Dim przyjmowanie As New Thread(Sub()
                                           Do
                                               Dim klient = nasluch.AcceptTcpClient()
                                               Dim watek As New Thread(Sub() obsluz(klient)) With {.IsBackground = True}
                                               watek.Start()
                                           Loop
                                       End Sub) With {.IsBackground = True}
        przyjmowanie.Start()

        Dim linia As String = Console.ReadLine()
        Do While linia IsNot Nothing
            Dim czesci = linia.Trim().Split(New Char() {" "c}, 2)
            If czesci.Length = 2 AndAlso czesci(0) = "program" Then
                ' Any name is accepted and announced, listed or not, whereas OBS switches only to
                ' scenes that exist.
                program = czesci(1)
                rozeslij("CurrentProgramSceneChanged", New JObject From {{"sceneName", program}})
            ElseIf czesci.Length = 2 AndAlso czesci(0) = "preview" Then
                podglad = czesci(1)
                ' Announced whatever the studio state, whereas OBS has a preview scene, and raises
                ' this event, only in studio mode.
                rozeslij("CurrentPreviewSceneChanged", New JObject From {{"sceneName", podglad}})
            ElseIf czesci.Length = 2 AndAlso czesci(0) = "studio" Then
                rozeslij("StudioModeStateChanged", New JObject From {{"studioModeEnabled", czesci(1) = "on"}})
            Else
                Console.WriteLine("Polecenia: program NAZWA, preview NAZWA, studio on, studio off")
            End If
            linia = Console.ReadLine()
        Loop
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Answers the HTTP upgrade request, then serves the websocket until the client goes.
    ''' </summary>
    Sub obsluz(klient As TcpClient)
        Dim strumien = klient.GetStream()
        Dim czytnik As New StreamReader(strumien, Encoding.ASCII)
        Dim klucz As String = ""
        Dim linia As String = czytnik.ReadLine()
        Do While Not String.IsNullOrEmpty(linia)
            If linia.StartsWith("Sec-WebSocket-Key:", StringComparison.OrdinalIgnoreCase) Then klucz = linia.Substring(18).Trim()
            linia = czytnik.ReadLine()
        Loop
        Dim akceptacja As String = Convert.ToBase64String(SHA1.Create().ComputeHash(Encoding.ASCII.GetBytes(klucz & "258EAFA5-E914-47DA-95CA-C5AB0DC85B11")))
        Dim odpowiedz As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 101 Switching Protocols" & vbCrLf & "Upgrade: websocket" & vbCrLf & "Connection: Upgrade" & vbCrLf & "Sec-WebSocket-Accept: " & akceptacja & vbCrLf & vbCrLf)
        strumien.Write(odpowiedz, 0, odpowiedz.Length)

        Dim gniazdo = WebSocketProtocol.CreateFromStream(strumien, True, Nothing, TimeSpan.FromSeconds(30))
        ' Events reach this client from here on, before it identifies, and its requests are
        ' answered without Identify; OBS serves neither until the session is identified.
        SyncLock klienci
            klienci.Add(gniazdo)
        End SyncLock
        Try
            wyslij(gniazdo, 0, New JObject From {{"obsWebSocketVersion", "5.0.0"}, {"rpcVersion", 1}})
            Dim bufor(8191) As Byte
            Do
                Dim tresc As New MemoryStream()
                Dim wynik As WebSocketReceiveResult
                Do
                    wynik = gniazdo.ReceiveAsync(New ArraySegment(Of Byte)(bufor), CancellationToken.None).Result
                    tresc.Write(bufor, 0, wynik.Count)
                Loop Until wynik.EndOfMessage
                If wynik.MessageType = WebSocketMessageType.Close Then Exit Do
                Dim tekst As String = Encoding.UTF8.GetString(tresc.ToArray())
                Console.WriteLine("<- " & tekst)
                Dim wiadomosc = JObject.Parse(tekst)
                Dim d As JObject = wiadomosc("d")
                Select Case wiadomosc.Value(Of Integer)("op")
                    Case 1 ' Identify
                        wyslij(gniazdo, 2, New JObject From {{"negotiatedRpcVersion", 1}})
                    Case 6 ' Request
                        Dim dane As New JObject()
                        Dim znane As Boolean = d.Value(Of String)("requestType") = "GetSceneList"
                        If znane Then
                            dane("currentProgramSceneName") = program
                            ' Reported even with studio mode off, since no studio state is kept;
                            ' OBS gives null here outside studio mode.
                            dane("currentPreviewSceneName") = podglad
                            dane("scenes") = New JArray(sceny.Select(Function(s, i) New JObject From {{"sceneIndex", i}, {"sceneName", s}}))
                        End If
                        wyslij(gniazdo, 7, New JObject From {
                            {"requestType", d("requestType")},
                            {"requestId", d("requestId")},
                            {"requestStatus", New JObject From {{"result", znane}, {"code", If(znane, 100, 204)}}},
                            {"responseData", dane}})
                End Select
            Loop
            gniazdo.CloseOutputAsync(WebSocketCloseStatus.NormalClosure, "", CancellationToken.None).Wait(1000)
        Catch ex As Exception
        End Try
        SyncLock klienci
            klienci.Remove(gniazdo)
        End SyncLock
        Console.WriteLine("Klient rozłączony")
        klient.Close()
    End Sub

    Sub rozeslij(typ As String, dane As JObject)
        SyncLock klienci
            For Each gniazdo In klienci
                Try
                    wyslij(gniazdo, 5, New JObject From {{"eventType", typ}, {"eventData", dane}})
                Catch ex As Exception
                End Try
            Next
        End SyncLock
    End Sub

    Sub wyslij(gniazdo As WebSocket, op As Integer, d As JObject)
        Dim tekst As String = New JObject From {{"op", op}, {"d", d}}.ToString(Newtonsoft.Json.Formatting.None)
        Console.WriteLine("-> " & tekst)
        SyncLock gniazdo
            gniazdo.SendAsync(New ArraySegment(Of Byte)(Encoding.UTF8.GetBytes(tekst)), WebSocketMessageType.Text, True, CancellationToken.None).Wait()
        End SyncLock
    End Sub

End Module
