Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class VmixTest

    <Fact>
    Sub Vmix_listuje_wejscia_i_wysyla_PGM_i_PRV_urzadzen_wejsc()
        Uruchom()
        f1.TextBox3.Text = "127.0.0.1:8109"
        ' The port in TextBox3 matches the port given to Zastepca, whose remaining arguments are
        ' the three input titles.
        Dim vmix = Zastepca("vmix.exe", "--port 8109 Kam1 Kam2 Kam3")
        Try
            f1.Button4.PerformClick()
            ' Button2 stays disabled while connected and is enabled again after the second Button4
            ' click.
            Assert.False(f1.Button2.Enabled)
            Czekaj(Function() f1.ComboBox2.Items.Count = 3)
            Assert.Equal({"Kam1", "Kam2", "Kam3"}, f1.ComboBox2.Items.Cast(Of String)())

            f1.TabControl1.SelectedTab = f1.TabPage2
            f1.aktualizacjalistbox1("KAMERA000001KAMERA000002")
            For i = 0 To 1
                f1.ListBox1.SelectedIndex = i
                f1.TextBox1.Text = "Kamera " & i
                ' Each node is bound to the input at the same index: KAMERA000001 to Kam1 and
                ' KAMERA000002 to Kam2. Descriptions of eight characters pass the length check.
                f1.ComboBox2.SelectedIndex = i
                f1.Button3.PerformClick()
            Next

            ' Inputs are numbered from 1, so program 1,2 selects Kam1 and Kam2 and therefore both
            ' nodes, while preview 2 selects only KAMERA000002.
            Polecenie(vmix, "program 1,2", "PGM:KAMERA000001;KAMERA000002;:x")
            Polecenie(vmix, "preview 2", "PRV:KAMERA000002;:x")
            Polecenie(vmix, "preview 0", "KAMERA000001;:x'); console.log('PGM');" & Environment.NewLine & "sendChatMessage('PRV:00;")

            f1.TabControl1.SelectedTab = f1.TabPage1
            f1.Button4.PerformClick()
            Assert.True(f1.Button2.Enabled)
            Czekaj(Function() Wypisal().Contains("Klient rozłączony"))
            vmix.StandardInput.WriteLine("program 3")
            ' The condition is never true, so Czekaj serves only as a pause in which a program
            ' change after the disconnect must not reach the page.
            Czekaj(Function() False, 1)
            Assert.DoesNotContain("PGM::x", strona.ToString())
        Finally
            vmix.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' A vMix of the test's own that splits its lines between reads, sends a tally longer than the
    ''' titles and then closes the connection.
    ''' </summary>
    <Fact>
    Sub Vmix_linie_podzielone_dluzszy_tally_i_zamkniecie_polaczenia()
        Uruchom()
        f1.TextBox3.Text = "127.0.0.1"
        ' With no port given, the connection fails with a message and Button2 stays enabled.
        Assert.Equal({"Brak połączenia z VMIX"}, Okna(Sub() f1.Button4.PerformClick()))
        Assert.True(f1.Button2.Enabled)

        f1.aktualizacjalistbox1("KAMERA000001KAMERA000002")
        ' Nodes are matched to vMix inputs by their scene value, here the titles Kam1 and Kam2.
        f1.dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(1, 'KAMERA000001', 'K1', 'Kam1'), (1, 'KAMERA000002', 'K2', 'Kam2')")
        Dim serwer As New TcpListener(IPAddress.Loopback, 8110)
        serwer.Start()
        Dim odczytPoZamknieciu As Integer = -1
        Dim rozmowa = Task.Run(Sub()
                                   Using polaczenie = serwer.AcceptTcpClient()
                                       polaczenie.ReceiveTimeout = 5000
                                       Dim czytnik As New StreamReader(polaczenie.GetStream())
                                       ' Each write is followed by a 300 ms sleep, so the pieces
                                       ' arrive in separate reads and the client must join lines
                                       ' split across reads.
                                       Dim wyslij = Sub(tekst As String)
                                                        Dim bajty = Encoding.UTF8.GetBytes(tekst)
                                                        polaczenie.GetStream().Write(bajty, 0, bajty.Length)
                                                        Threading.Thread.Sleep(300)
                                                    End Sub
                                       czytnik.ReadLine()
                                       ' One tally line is sent in two writes before the four
                                       ' commands that follow are read.
                                       wyslij("TALLY OK 01")
                                       wyslij("0" & vbCrLf)
                                       For i = 1 To 4
                                           czytnik.ReadLine()
                                       Next
                                       ' Kam2 is split across two writes so that a title line is
                                       ' also broken mid-word.
                                       wyslij("XMLTEXT OK Kam1" & vbCrLf & "XMLTEXT OK Ka")
                                       wyslij("m2" & vbCrLf & "XMLTEXT OK Kam3" & vbCrLf & "SUBSCRIBE OK TALLY" & vbCrLf)
                                       ' The tally 1202 has four digits for three titles. The
                                       ' first digit marks Kam1 as program and the second marks
                                       ' Kam2 as preview, which gives the two frames asserted
                                       ' below.
                                       wyslij("TALLY OK 1202" & vbCrLf)
                                       ' After the server stops sending, Read returns 0 only once
                                       ' the client closes its side. Otherwise the 5-second
                                       ' timeout fails the task, and -1 remains if the read never
                                       ' ran.
                                       polaczenie.Client.Shutdown(SocketShutdown.Send)
                                       odczytPoZamknieciu = polaczenie.GetStream().Read(New Byte(9) {}, 0, 10)
                                   End Using
                               End Sub)
        Try
            f1.TextBox3.Text = "127.0.0.1:8110"
            f1.Button4.PerformClick()
            Czekaj(Function() rozmowa.IsCompleted, 15)
            ' Wait rethrows any exception from the server task so it fails the test.
            rozmowa.Wait()

            Assert.Equal({"Kam1", "Kam2", "Kam3"}, f1.ComboBox2.Items.Cast(Of String)())
            Czekaj(Function() strona.ToString().Contains("PRV:KAMERA000002;:x"))
            Assert.Contains("sendChatMessage('PGM:KAMERA000001;:x')", strona.ToString())
            Assert.Contains("sendChatMessage('PRV:KAMERA000002;:x')", strona.ToString())
            Assert.Equal(0, odczytPoZamknieciu)
        Finally
            ' Stopping the listener in Finally releases port 8110 even when an assertion fails.
            serwer.Stop()
        End Try
    End Sub

End Class
