Public Class VmixTest

    <Fact>
    Sub Vmix_listuje_wejscia_i_wysyla_PGM_i_PRV_urzadzen_wejsc()
        Uruchom()
        f1.TextBox3.Text = "127.0.0.1:8109"
        Dim vmix = Zastepca("vmix.exe", "--port 8109 Kam1 Kam2 Kam3")
        Try
            f1.Button4.PerformClick()
            Assert.False(f1.Button2.Enabled)
            Czekaj(Function() f1.ComboBox2.Items.Count = 3)
            Assert.Equal({"Kam1", "Kam2", "Kam3"}, f1.ComboBox2.Items.Cast(Of String)())

            f1.TabControl1.SelectedTab = f1.TabPage2
            f1.aktualizacjalistbox1("KAMERA000001KAMERA000002")
            For i = 0 To 1
                f1.ListBox1.SelectedIndex = i
                f1.TextBox1.Text = "Kamera " & i
                f1.ComboBox2.SelectedIndex = i
                f1.Button3.PerformClick()
            Next

            Polecenie(vmix, "program 1,2", "PGM:KAMERA000001;KAMERA000002;:x")
            Polecenie(vmix, "preview 2", "PRV:KAMERA000002;:x")
            Polecenie(vmix, "preview 0", "PRV:00;")

            f1.TabControl1.SelectedTab = f1.TabPage1
            f1.Button4.PerformClick()
            Assert.True(f1.Button2.Enabled)
            vmix.StandardInput.WriteLine("program 3")
            Czekaj(Function() False, 1)
            Assert.DoesNotContain("PGM::x", strona.ToString())
        Finally
            vmix.Kill()
        End Try
    End Sub

End Class
