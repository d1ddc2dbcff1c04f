' Keeps a TCP session with a tally server. The constructor connects and sends TALLY. A background
' thread then polls the stream every 100 ms, builds up the received text and parses complete
' CRLF-ended replies. The first TALLY OK reply fixes the input count, clears f1's list, requests
' each input's title with XMLTEXT, then subscribes to tally changes; each XMLTEXT OK reply passes
' one title to f1.addcombobox. Later TALLY OK replies map each digit to the title at the same
' index and send red and green lists to f1. Writes from RefreshTally and from the reader share the
' data field and are serialized with SyncLock Me.
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class AsynchronousClient
    Dim clientIP As String = "XX.XX.XX.XXX"
    Dim clientPort As String = "XXXXX"
    Dim message As String = "TALLY" + vbCrLf

    Dim data As Byte()
    Private client As TcpClient
    Dim stream As NetworkStream
    ''' <summary>
    ''' Created along with the object but started only in the constructor, after the first TALLY has
    ''' been written.
    ''' </summary>
    Dim watek As Thread = New Thread(AddressOf Me.watek1)
    ''' <summary>
    ''' Stop flag, set by Close or by the reader when the connection closes; the reader checks it
    ''' after each pass, so stopping can lag by about one 100 ms sleep.
    ''' </summary>
    Dim watekkoniec As Boolean = False
    Dim isOpen As Boolean = False
    Private nrokien As Integer = 0
    ''' <summary>
    ''' Zero until the first TALLY OK reply, then holds that reply's length, which sends every later
    ''' TALLY OK reply to the state-change branch.
    ''' </summary>
    Private maxnrokien As Integer = 0

    ''' <summary>
    ''' Connects, sends TALLY once and starts the reader thread; a failure is passed on to the
    ''' caller.
    ''' </summary>
    Sub New(ByVal adres As String, ByVal port As Integer)
        Try
            client = New TcpClient(adres, port)
            ' Timeouts are in milliseconds and apply to blocking reads and writes on this client.
            client.SendTimeout = 1000
            client.ReceiveTimeout = 1000
            data = Encoding.ASCII.GetBytes(message)
            stream = client.GetStream()
            stream.Write(data, 0, data.Length)
            data = New Byte(256) {}
            watek.Start()
        Catch ex As Exception
            ' Typ wyjątku (Nie powiodło się połączenie)
            Throw
        End Try
    End Sub

    Public Sub RefreshTally()
        ' Exceptions here, for example on a closed stream, are caught and ignored, so the caller
        ' gets no signal.
        Try
            SyncLock Me
                ' Reassigns the shared data field, so this must stay inside the same lock the
                ' reader thread takes for its own writes.
                data = System.Text.Encoding.UTF8.GetBytes("TALLY" + vbCrLf)
                If stream.CanWrite Then
                    stream.Write(data, 0, data.Length)
                End If
            End SyncLock
        Catch e As Exception
            ' Typ wyjątku (Nie powiodło się połączenie)
        End Try
    End Sub

    Public Sub Close()
        ' Only requests a stop; the reader thread closes the stream and the client itself when it
        ' leaves its loop.
        watekkoniec = True
    End Sub
    Sub watek1()
        isOpen = True
        ' Kept across passes, so a line split between reads is completed by the next one.
        Dim myCompleteMessage As New StringBuilder()
        Do
            ' Once the catch below has closed the stream, CanRead is false here, which ends the
            ' outer loop.
            If stream.CanRead = False Then Exit Do
            Dim myReadBuffer(1024) As Byte
            Dim numberOfBytesRead As Integer = 0
            ' Keeps reading while more data is already waiting, so a burst is drained before the
            ' outer stop check.
            Do
                Try
                    Thread.Sleep(100)
                    If stream.DataAvailable Then
                        numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                        myCompleteMessage.AppendFormat("{0}", Encoding.UTF8.GetString(myReadBuffer, 0, numberOfBytesRead))
                        Do While myCompleteMessage.ToString().Contains("XMLTEXT OK")
                            ' Skips the 10 characters of "XMLTEXT OK" plus the space. For "XMLTEXT
                            ' OK Camera 1" followed by CRLF, start is 11, koniec is 19 and the
                            ' title is "Camera 1".
                            Dim start As Integer = myCompleteMessage.ToString().IndexOf("XMLTEXT OK") + 11
                            ' Searched from the space after "OK"; -1 means the line end is still to come.
                            Dim koniec As Integer = myCompleteMessage.ToString().IndexOf(vbCrLf, start - 1)
                            If koniec < 0 Then Exit Do
                            Dim nazwawej As String = myCompleteMessage.ToString().Substring(start, koniec - start)
                            f1.addcombobox(nazwawej)
                            ' Removes text up to but not including the CRLF, so the next search no
                            ' longer finds this reply.
                            myCompleteMessage = myCompleteMessage.Remove(0, koniec)
                        Loop
                        Do While myCompleteMessage.ToString().Contains("TALLY OK")
                            ' For "TALLY OK 0121" followed by CRLF, start is 9 and koniec is 13,
                            ' giving the state string "0121", one character per input.
                            Dim start As Integer = myCompleteMessage.ToString().IndexOf("TALLY OK") + 9
                            Dim koniec As Integer = myCompleteMessage.ToString().IndexOf(vbCrLf, start - 1)
                            If koniec < 0 Then Exit Do
                            Dim kamery As String = myCompleteMessage.ToString().Substring(start, koniec - start)
                            myCompleteMessage.Remove(0, koniec)
                            'powiadomienie o zmianach
                            If maxnrokien = 0 Then
                                ' On the first reply only, the number of characters becomes the
                                ' input count, and titles are requested for inputs 1 to n using
                                ' 1-based indexes.
                                maxnrokien = kamery.Length
                                f1.clearcombobox()
                                SyncLock Me
                                    For i = 0 To kamery.Length - 1
                                        data = Encoding.UTF8.GetBytes("XMLTEXT vmix/inputs/input[" + (i + 1).ToString + "]/@title" + vbCrLf)
                                        stream.Write(data, 0, data.Length)
                                    Next
                                    data = System.Text.Encoding.UTF8.GetBytes("SUBSCRIBE TALLY" + vbCrLf)
                                    stream.Write(data, 0, data.Length)
                                End SyncLock
                            Else
                                ' zmiana stanu kamery
                                Dim red As String = ""
                                Dim green As String = ""
                                ' Inputs without a title yet (added later, or not yet answered) are skipped.
                                For i = 0 To Math.Min(kamery.Length, f1.ComboBox2.Items.Count) - 1
                                    ' Digit 1 adds the input's title to the red list and digit 2
                                    ' adds it to the green list, joined by semicolons. With titles
                                    ' A, B, C, D and state "0121", red is "B;D" and green is "C".
                                    If kamery(i) = "1" Then
                                        If red.Length > 0 Then
                                            red = red + ";"
                                        End If
                                        red = red + f1.ComboBox2.Items(i).ToString
                                    End If
                                    If kamery(i) = "2" Then
                                        If green.Length > 0 Then
                                            green = green + ";"
                                        End If
                                        green = green + f1.ComboBox2.Items(i).ToString
                                    End If
                                Next
                                If red.Length > 0 Then
                                    f1.sceneinputchange(red)
                                End If
                                If green.Length > 0 Then
                                    f1.previewscenechange(green)
                                Else
                                    f1.previewscenezero()
                                End If
                            End If
                        Loop
                        If myCompleteMessage.ToString().Contains("SUBSCRIBE OK TALLY") Then
                        End If
                    ElseIf client.Client.Poll(0, SelectMode.SelectRead) AndAlso client.Available = 0 Then
                        ' Readable with nothing to read: the server closed the connection.
                        watekkoniec = True
                    End If

                Catch ex As Exception
                    ' Any exception closes both objects and leaves the inner loop.
                    stream.Close()
                    client.Close()
                    Exit Do
                End Try
            Loop While Not watekkoniec AndAlso stream.DataAvailable

        Loop While Not watekkoniec
        ' Cleared before the final close, so isOpen is false as soon as the loop ends.
        isOpen = False
        If client.Connected Then
            Try
                ' Close the stream and the TCP client
                stream.Close()
                client.Close()
            Catch
            End Try
        End If
    End Sub
End Class
