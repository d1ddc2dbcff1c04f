''' <summary>
''' Drives the profile window through Uruchom and Okna, answering every InputBox from the queue in
''' order. Five Button2 clicks run while the answers "", "abc", "test", "Studio" and "Inny" are
''' handed out, and exactly one message, "Zbyt krótka nazwa", must appear. Closing the Profil window
''' must leave it visible. Deleting the third entry and choosing the second must set profilID to 2
''' and leave only test and Studio in ProfileName, in ID order. Restarting in the same folder must
''' open a Profil window listing test and Studio, and choosing the first sets profilID to 1.
''' </summary>
Public Class ProfilTest

    <Fact>
    Sub Profile_nowy_usun_wybierz_i_wybor_przy_starcie()
        Uruchom()
        Dim folder = Environment.CurrentDirectory
        Dim odpowiedzi As New Queue(Of String)({"", "abc", "test", "Studio", "Inny"})
        Dim otwartyPoZamknieciu As Boolean

        Dim komunikaty = Okna(Sub() f1.ProfilToolStripMenuItem.PerformClick(),
                              Sub(okno)
                                  Dim profil = TryCast(okno, Profil)
                                  If profil Is Nothing Then
                                      ' InputBox
                                      okno.Controls.OfType(Of TextBox)().First().Text = odpowiedzi.Dequeue()
                                      okno.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                      Return
                                  End If
                                  For i = 1 To 5
                                      profil.Button2.PerformClick()
                                  Next
                                  profil.Close()
                                  otwartyPoZamknieciu = profil.Visible
                                  profil.ListBox1.SelectedIndex = 2
                                  profil.UsuńToolStripMenuItem.PerformClick()
                                  profil.ListBox1.SelectedIndex = 1
                                  profil.Button1.PerformClick()
                              End Sub)

        Assert.Equal({"Zbyt krótka nazwa"}, komunikaty)
        Assert.True(otwartyPoZamknieciu)
        Assert.Equal(2, profilID)
        Assert.Equal({"test", "Studio"}, f1.pobierzquery("SELECT NAME FROM ProfileName ORDER BY ID").Rows.Cast(Of DataRow)().Select(Function(r) r(0)))

        Dim lista As String() = Nothing
        Uruchom(folder, Sub(okno)
                            Dim profil As Profil = okno
                            lista = profil.ListBox1.Items.Cast(Of Object)().Select(Function(p) p.ToString()).ToArray()
                            profil.ListBox1.SelectedIndex = 0
                            profil.Button1.PerformClick()
                        End Sub)
        Assert.Equal({"test", "Studio"}, lista)
        Assert.Equal(1, profilID)
    End Sub

End Class
