Imports System.Text.RegularExpressions
Imports Microsoft.Web.WebView2.Core

Public Class UrzadzeniaTest

    ''' <summary>
    ''' The items' ToString text is returned in display order, so assertions compare the labels the
    ''' user sees.
    ''' </summary>
    Private Function Lista() As String()
        Return f1.ListBox1.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    <Fact>
    Sub Stacje_z_portu_szeregowego()
        Uruchom()
        f1.dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(1, 'STACJA000002', 'Kamera 2', 'A'), (2, 'STACJA000001', 'Inny profil', 'A')")

        ' Ids arrive as twelve-character runs. The repeated STACJA000001 is listed once, the
        ' six-character tail is ignored, and STACJA000002 shows its saved name, while the IDP 2
        ' row for STACJA000001 gives no label.
        f1.aktualizacjalistbox1("STACJA000001STACJA000002STACJA000001STACJA")

        Assert.Equal({"STACJA000001", "Kamera 2"}, Lista())
        f1.ComboBox1.Items.Add("/dev/nieistniejacy")
        f1.ComboBox1.SelectedItem = "/dev/nieistniejacy"
        ' A port that cannot be opened makes Button1 show the access error, and the entry must
        ' then drop out of ComboBox1.
        Assert.Equal({"Błąd dostępu do portu COM - sprawdź czy wybrano poprawny port"}, Okna(Sub() f1.Button1.PerformClick()))
        Czekaj(Function() Not f1.ComboBox1.Items.Contains("/dev/nieistniejacy"), 3)
        Assert.DoesNotContain("/dev/nieistniejacy", f1.ComboBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Sub Urzadzenia_z_przegladarki()
        Uruchom()
        f1.dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(1, 'T2', 'Zapisany', 'A')")
        ' Page messages are simulated by building the event args from text and calling
        ' MessageReceived1 directly, as if the page had posted them.
        Dim strona_wysyla = Sub(tekst As String) f1.MessageReceived1(f1.WebView21, New CoreWebView2WebMessageReceivedEventArgs(tekst))

        ' T1 appears twice and ends as Janek, so a repeat renames the entry instead of adding one.
        ' T2 shows its saved name Zapisany instead of Ola, and T3, whose last field is 1, is not
        ' listed.
        For Each tekst In {"stream:T1:x:Jan:x:0", "stream:T2:x:Ola:x:0", "stream:T3:x:Ewa:x:1", "stream:T1:x:Janek:x:0"}
            strona_wysyla(tekst)
        Next
        Assert.Equal({"Janek", "Zapisany"}, Lista())

        f1.aktualizacjalistbox1("STACJA000001")
        strona_wysyla("reload:T1:STACJA000001")
        Assert.Equal({"Janek", "STACJA000001"}, Lista())
        ' usunwszystkie removes the browser entries and keeps the station that came through
        ' aktualizacjalistbox1.
        strona_wysyla("usunwszystkie")
        Assert.Equal({"STACJA000001"}, Lista())

        ' Everything after the first colon goes to the clipboard, so the colon inside the URL
        ' survives.
        strona_wysyla("link:https://host.example/sciezka")
        Assert.Equal("https://host.example/sciezka", Clipboard.GetText())
    End Sub

    <Fact>
    Sub Nazwa_i_scena_urzadzenia()
        Uruchom()
        f1.TabControl1.SelectedTab = f1.TabPage2
        f1.addcombobox("A")
        f1.addcombobox("B")
        f1.aktualizacjalistbox1("STACJA000001STACJA000002")
        Dim zapisz = Function() Okna(Sub() f1.Button3.PerformClick())

        ' The checks run in a fixed order: selection, then description length, then scene. Each
        ' failing check shows its own message, and a complete save shows none.
        Assert.Equal({"Proszę zaznaczyć urządzenie"}, zapisz())
        f1.ListBox1.SelectedIndex = 0
        Assert.Equal("STACJA000001", f1.TextBox1.Text)
        f1.TextBox1.Text = "abc"
        Assert.Equal({"Minimalna długość opisu to 3 znaki"}, zapisz())
        f1.TextBox1.Text = "Kamera"
        Assert.Equal({"Proszę wybrać scenę / input"}, zapisz())
        f1.ComboBox2.SelectedItem = "A"
        Assert.Empty(zapisz())
        f1.TextBox1.Text = "Kamera 1"
        f1.ComboBox2.SelectedItem = "B"
        Assert.Empty(zapisz())

        ' The second save changed both name and scene yet left a single row, so saving a known
        ' node updates its row.
        Assert.Equal(1, f1.pobierzquery("SELECT ID FROM NodeList").Rows.Count)
        f1.ListBox1.SelectedIndex = 1
        Assert.Equal("STACJA000002", f1.TextBox1.Text)
        ' A node with no saved row shows its raw id and no scene, while reselecting the saved node
        ' restores its stored name and scene.
        Assert.Equal(-1, f1.ComboBox2.SelectedIndex)
        f1.ListBox1.SelectedIndex = 0
        Assert.Equal("Kamera 1", f1.TextBox1.Text)
        Assert.Equal("B", f1.ComboBox2.SelectedItem)
    End Sub

    <Fact>
    Sub Ramki_PGM_i_PRV_dla_sceny()
        Uruchom()
        f1.aktualizacjalistbox1("STACJA000001STACJA000002STACJA000003")
        f1.dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(1, 'STACJA000001', 'K1', 'A'), (1, 'STACJA000002', 'K2', 'B'), (2, 'STACJA000003', 'K3', 'A'), (1, 'NIEMA0000000', 'K4', 'C')")

        ' Only STACJA000001 fits scene A in profile 1, because STACJA000003 is under IDP 2. The
        ' scene list A;B yields both profile-1 stations, and scene C yields an empty PGM because
        ' NIEMA0000000 is not listed.
        f1.sceneinputchange("A")
        f1.previewscenechange("A;B")
        f1.sceneinputchange("C")

        Assert.Contains("sendChatMessage('PGM:STACJA000001;:x')", strona.ToString())
        Assert.Contains("sendChatMessage('PRV:STACJA000001;STACJA000002;:x')", strona.ToString())
        Assert.Contains("sendChatMessage('PGM::x')", strona.ToString())
    End Sub

    <Fact>
    Sub Menu_urzadzenia()
        Uruchom()
        f1.TabControl1.SelectedTab = f1.TabPage2
        f1.aktualizacjalistbox1("STACJA000001STACJA000002")
        f1.ListBox1.SelectedIndex = 0
        Dim poczatek = DateTime.Now

        f1.TestDiodToolStripMenuItem.PerformClick()
        ' Regex matching is case-sensitive, so lowercase and uppercase frames are counted
        ' separately: three of each, spread over 4.5 to 8 seconds.
        Czekaj(Function() Regex.Matches(strona.ToString(), "'PGM:STACJA000001;:X'").Count = 3)
        Assert.Equal(3, Regex.Matches(strona.ToString(), "'PGM:STACJA000001;:x'").Count)
        Assert.Equal(3, Regex.Matches(strona.ToString(), "'PGM:STACJA000001;:X'").Count)
        Assert.InRange((DateTime.Now - poczatek).TotalSeconds, 4.5, 8)

        f1.PGMOFFToolStripMenuItem.PerformClick()
        f1.PRVOFFToolStripMenuItem.PerformClick()
        ' PGM OFF adds a fourth uppercase PGM frame, PRV OFF sends an uppercase PRV frame, and
        ' RemoveDevice1 drops the selected first entry.
        Assert.Equal(4, Regex.Matches(strona.ToString(), "'PGM:STACJA000001;:X'").Count)
        Assert.Contains("sendChatMessage('PRV:STACJA000001;:X')", strona.ToString())
        f1.RemoveDevice1.PerformClick()
        Assert.Equal({"STACJA000002"}, Lista())
    End Sub

End Class
