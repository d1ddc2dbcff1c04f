' Stand-in for vMix, which can't run here. It listens on 127.0.0.1 and speaks the vMix TCP API as
' AsynchronousClient uses it, with lines ending in CRLF: "TALLY" gets "TALLY OK <digits>" (one
' digit per input: 0 off, 1 program, 2 preview), "XMLTEXT vmix/inputs/input[N]/@title" gets
' "XMLTEXT OK <title of input N>", and "SUBSCRIBE TALLY" gets "SUBSCRIBE OK TALLY" and from then
' on a "TALLY OK" line whenever the state changes.
'
' Start: vmix [--port N] TITLE... (port 8099 unless one is given). Standard input takes the lines
' "program N[,M...]" and "preview N" (inputs from 1, 0 for none). Everything it receives and sends
' is printed.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Vmix

    Dim tytuly As New List(Of String)
    Dim stan As Char()
    Dim subskrybenci As New List(Of StreamWriter)

    Sub Main(args As String())
        Dim port As Integer = 8099
        For i = 0 To args.Length - 1
            If args(i) = "--port" Then
                port = Integer.Parse(args(i + 1))
                i += 1
            Else
                tytuly.Add(args(i))
            End If
        Next
        stan = New String("0"c, tytuly.Count).ToCharArray()

        Dim nasluch As New TcpListener(IPAddress.Loopback, port)
        nasluch.Start()
        Console.WriteLine("vMix: 127.0.0.1:" & port & ", wejścia: " & String.Join(", ", tytuly))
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
            Dim czesci = linia.Trim().Split(" "c)
            If czesci.Length = 2 AndAlso (czesci(0) = "program" OrElse czesci(0) = "preview") Then
                Dim znak As Char = If(czesci(0) = "program", "1"c, "2"c)
                SyncLock subskrybenci
                    For i = 0 To stan.Length - 1
                        If stan(i) = znak Then stan(i) = "0"c
                    Next
                    For Each numer In czesci(1).Split(","c).Select(Function(n) Integer.Parse(n)).Where(Function(n) n > 0)
                        stan(numer - 1) = znak
                    Next
                    For Each pisarz In subskrybenci.ToList()
                        wyslij(pisarz, "TALLY OK " & New String(stan))
                    Next
                End SyncLock
            Else
                Console.WriteLine("Polecenia: program N[,M...], preview N (0 to żadne)")
            End If
            linia = Console.ReadLine()
        Loop
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Sub obsluz(klient As TcpClient)
        Dim czytnik As New StreamReader(klient.GetStream(), Encoding.UTF8)
        Dim pisarz As New StreamWriter(klient.GetStream(), New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
        Try
            Dim linia As String = czytnik.ReadLine()
            Do While linia IsNot Nothing
                Console.WriteLine("<- " & linia)
                SyncLock subskrybenci
                    If linia = "TALLY" Then
                        wyslij(pisarz, "TALLY OK " & New String(stan))
                    ElseIf linia.StartsWith("XMLTEXT vmix/inputs/input[") Then
                        Dim numer As Integer = Integer.Parse(linia.Split("["c, "]"c)(1))
                        wyslij(pisarz, If(numer >= 1 AndAlso numer <= tytuly.Count, "XMLTEXT OK " & tytuly(numer - 1), "XMLTEXT ER"))
                    ElseIf linia = "SUBSCRIBE TALLY" Then
                        wyslij(pisarz, "SUBSCRIBE OK TALLY")
                        subskrybenci.Add(pisarz)
                    End If
                End SyncLock
                linia = czytnik.ReadLine()
            Loop
        Catch ex As IOException
        End Try
        SyncLock subskrybenci
            subskrybenci.Remove(pisarz)
        End SyncLock
        Console.WriteLine("Klient rozłączony")
        klient.Close()
    End Sub

    Sub wyslij(pisarz As StreamWriter, tekst As String)
        Console.WriteLine("-> " & tekst)
        Try
            pisarz.WriteLine(tekst)
        Catch ex As IOException
        End Try
    End Sub

End Module
