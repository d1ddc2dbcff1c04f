Imports System.Text.RegularExpressions

Public Class StartTest

    <Fact>
    Sub Start_w_pustym_folderze_tworzy_baze_laduje_profil_test_i_pokazuje_kod()
        Tally_System.My.MySettings.Default.klucz = "klucz42"

        ' On an empty folder, Uruchom reports exactly one message, the one about table creation.
        Assert.Equal({"Table created successfully"}, Uruchom())

        Assert.Equal(2, f1.pobierzquery("SELECT name FROM sqlite_master WHERE name IN ('ProfileName','NodeList')").Rows.Count)
        Assert.Equal("test", f1.pobierzquery("SELECT NAME FROM ProfileName WHERE ID=" & profilID).Rows(0)(0))
        Assert.NotNull(f1.PictureBox1.Image)
        ' The director code is twelve digits, each from 0 to 8, and push= carries the key set
        ' before Uruchom.
        Assert.Matches("director=[0-8]{12}&push=klucz42&", strona.ToString())
    End Sub

End Class
