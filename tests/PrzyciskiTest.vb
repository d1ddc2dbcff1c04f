Imports System.Drawing
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Public Class PrzyciskiTest

    <Fact>
    Sub Resetuj_ustawienia_czysci_przypisania_wszystkich_profili()
        Uruchom()
        f1.dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(1, 'N1', 'K1', 'A'), (2, 'N2', 'K2', 'A')")

        Assert.Equal({"Baza wyczyszczona"}, Okna(Sub() f1.Button9.PerformClick()))
        Assert.Equal(0, f1.pobierzquery("SELECT ID FROM NodeList").Rows.Count)
    End Sub

    <Fact>
    Sub Mow_przelacza_mikrofon_na_czas_wcisniecia()
        Uruchom()
        ' OnMouseDown and OnMouseUp are protected, so reflection calls them on Button8 with a
        ' left-button event at (5,5); PerformClick would raise only Click, never the press and the
        ' release.
        Dim mysz = Sub(zdarzenie As String) GetType(Control).GetMethod(zdarzenie, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f1.Button8, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})

        mysz("OnMouseDown")
        ' Each edge writes one toggleMute() call: one after the press and two after the release,
        ' with the button red while held and blue afterwards.
        Assert.Equal(1, Regex.Matches(strona.ToString(), "toggleMute\(\);").Count)
        Assert.Equal(Color.Red, f1.Button8.BackColor)
        mysz("OnMouseUp")
        Assert.Equal(2, Regex.Matches(strona.ToString(), "toggleMute\(\);").Count)
        Assert.Equal(Color.Blue, f1.Button8.BackColor)
    End Sub

    <Fact>
    Sub Kopiuj_link_daje_stronie_i_schowkowi_ten_sam_link_goscia()
        Tally_System.My.MySettings.Default.klucz = "klucz42"
        Uruchom()
        f1.TabControl1.SelectedTab = f1.TabPage3

        f1.Button11.PerformClick()

        Dim link = Clipboard.GetText()
        ' The twelve digits after director= in the page text are the room code that the copied
        ' link must carry as room=, while view= carries the key set at the start of the test.
        Dim kod = Regex.Match(strona.ToString(), "director=(\d{12})").Groups(1).Value
        Assert.Matches("^https://studio\.example/\?room=" & kod & "&.*&view=klucz42&", link)
        ' The page must receive the very same link string as the clipboard, so the two copies
        ' cannot disagree.
        Assert.Contains("obfuscator('" & link & "')", strona.ToString())
    End Sub

    <Fact>
    Sub Wirecast_i_ATEM_sa_w_trakcie_realizacji()
        Uruchom()

        ' Okna gathers the messages of both clicks in order, so each button must show the same
        ' text once.
        Assert.Equal({"W trakcie realizacji", "W trakcie realizacji"}, Okna(Sub()
                                                                               f1.Button5.PerformClick()
                                                                               f1.Button10.PerformClick()
                                                                           End Sub))
    End Sub

    <Fact>
    Sub AES_Encrypt_to_AES256_ECB_z_kluczem_z_MD5_hasla()
        Dim okno As New Form1()
        ' The 16-byte MD5 of the password fills bytes 0 to 15 and is then copied again from byte
        ' 15, so byte 15 ends as hash byte 0, bytes 16 to 30 take hash bytes 1 to 15, and byte 31
        ' stays 0.
        Dim md5 = Security.Cryptography.MD5.Create().ComputeHash(Encoding.ASCII.GetBytes("haslo"))
        Dim klucz(31) As Byte
        Array.Copy(md5, 0, klucz, 0, 16)
        Array.Copy(md5, 0, klucz, 15, 16)

        ' With the default PKCS7 padding, the 10-byte PGM text encrypts to one 16-byte block and
        ' the 45-byte PRV text to three blocks, so both single-block and multi-block input are
        ' covered.
        For Each tekst In {"PGM:AAA;:x", "PRV:STACJA000001;STACJA000002;STACJA000003;:x"}
            Using aes = Security.Cryptography.Aes.Create()
                aes.Key = klucz
                aes.Mode = CipherMode.ECB
                Dim dane = Encoding.ASCII.GetBytes(tekst)
                Assert.Equal(Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(dane, 0, dane.Length)), okno.AES_Encrypt(tekst, "haslo"))
            End Using
        Next
        ' A Nothing plaintext must give Nothing back rather than throw.
        Assert.Null(okno.AES_Encrypt(Nothing, "haslo"))
    End Sub

    <Fact>
    Sub Zamknij_zamyka_okno_i_klienta_vMix()
        Uruchom()
        f1.TextBox3.Text = "127.0.0.1:8119"
        Dim vmix = Zastepca("vmix.exe", "--port 8119 Kam1")
        Try
            f1.Button4.PerformClick()
            ' Closing happens only after the client has subscribed to tallies, so the disconnect
            ' logged later comes from an open connection.
            Czekaj(Function() Wypisal().Contains("SUBSCRIBE OK TALLY"))

            f1.ZamknijToolStripMenuItem.PerformClick()

            Assert.True(f1.IsDisposed)
            Czekaj(Function() Wypisal().Contains("Klient rozłączony"))
            Assert.Contains("Klient rozłączony", Wypisal())
        Finally
            vmix.Kill()
        End Try
    End Sub

End Class
