Public Class ObsTest

    <Fact>
    Sub Obs_listuje_sceny_i_wysyla_PGM_i_PRV_urzadzen_sceny()
        Uruchom()
        f1.TextBox2.Text = "127.0.0.1:4465"

        Assert.Equal({"Brak połączenia z OBS"}, Okna(Sub() f1.Button2.PerformClick()))
        Assert.True(f1.Button4.Enabled And f1.Button5.Enabled And f1.Button10.Enabled)

        Dim obsStudio = Zastepca("obs-studio.exe", "--port 4465 A B")
        Try
            f1.Button2.PerformClick()
            Assert.Equal({"A", "B"}, f1.ComboBox2.Items.Cast(Of String)())
            Assert.False(f1.Button4.Enabled)

            f1.TabControl1.SelectedTab = f1.TabPage2
            f1.aktualizacjalistbox1("KAMERA000001")
            f1.ListBox1.SelectedIndex = 0
            f1.TextBox1.Text = "Kamera B"
            f1.ComboBox2.SelectedItem = "B"
            f1.Button3.PerformClick()

            For Each krok In {"program B|PGM:KAMERA000001;:x", "preview B|PRV:KAMERA000001;:x", "studio off|PRV:00;:x"}
                obsStudio.StandardInput.WriteLine(krok.Split("|"c)(0))
                Czekaj(Function() strona.ToString().Contains(krok.Split("|"c)(1)))
                Assert.Contains(krok.Split("|"c)(1), strona.ToString())
            Next

            f1.TabControl1.SelectedTab = f1.TabPage1
            f1.Button2.PerformClick()
            Assert.True(f1.Button4.Enabled)
            Assert.False(obs.IsConnected)
        Finally
            obsStudio.Kill()
        End Try
    End Sub

End Class
