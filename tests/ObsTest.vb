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

            Polecenie(obsStudio, "program B", "PGM:KAMERA000001;:x")
            Polecenie(obsStudio, "preview B", "PRV:KAMERA000001;:x")
            ' After "studio off", the PRV script carries 00 in place of the device's ID.
            Polecenie(obsStudio, "studio off", "PRV:00;:x")

            f1.TabControl1.SelectedTab = f1.TabPage1
            f1.Button2.PerformClick()
            Assert.True(f1.Button4.Enabled)
            Assert.False(obs.IsConnected)
        Finally
            obsStudio.Kill()
        End Try
    End Sub

End Class
