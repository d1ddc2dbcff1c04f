' Dialog for choosing, adding and deleting profiles stored in the ProfileName table. Each profile
' is shown as a ListItem whose value is the row ID. Button1 stores the selected ID in profilID and
' closes the dialog, but FormClosing refuses to close while nothing is selected, so the dialog
' closes only once a profile is chosen.
Imports Microsoft.Data.Sqlite

Public Class Profil
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
        ' With no selection the cast yields Nothing and the member access throws. The exception is
        ' ignored, and FormClosing then cancels the close below.
        profilID = CType(ListBox1.SelectedItem, ListItem).value
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
    Private Sub Profil_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (ListBox1.SelectedIndex < 0) Then
            e.Cancel = True
        End If

    End Sub

    Private Sub UsuńToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UsuńToolStripMenuItem.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' The row is deleted by its ID before the list entry is removed, so the list stays in step
        ' with the table.
        usunrekord("DELETE FROM ProfileName WHERE ID=" + CType(ListBox1.SelectedItem, ListItem).value.ToString + "")
        Me.ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
    End Sub

    Sub usunrekord(ByVal tresc As String)
        Using com As SqliteCommand = New SqliteCommand(tresc, con)
            com.ExecuteNonQuery()
        End Using
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'wprowadzenie nowej nazwy profilu
        Dim nowyprofil As String = InputBox("Podaj nazwę profilu", "Nowy Profil")
        ' InputBox returns an empty string on Cancel, so cancelling does nothing; names of one to
        ' three characters are rejected.
        If nowyprofil.Length = 0 Then Exit Sub
        If nowyprofil.Length <= 3 Then
            MessageBox.Show("Zbyt krótka nazwa")
            Exit Sub
        End If
        'sprawdzenie czy taki profil istnieje
        Dim exist As Boolean = False
        For i = 0 To ListBox1.Items.Count - 1
            ' Exact, case-sensitive comparison; a duplicate name returns without any message.
            If CType(ListBox1.Items(i), ListItem).name = nowyprofil Then
                exist = True
                Exit For
            End If
        Next
        If exist = True Then
            Return
        End If
        'dodanie rekordu do bazy
        f1.dodajrekord("INSERT INTO ProfileName (NAME) VALUES('" & nowyprofil.Replace("'", "''") & "')")
        'odswiezenie listboxa
        Dim dt As DataTable = f1.pobierzquery("SELECT ID, NAME FROM ProfileName")
        ' The whole list is rebuilt from the table, so the new row appears with the ID the
        ' database assigned.
        If dt IsNot Nothing Then
            ListBox1.Items.Clear()
            Using dt
                For Each row In dt.Rows
                    Dim id = row(0)
                    Dim name = row(1)
                    Me.ListBox1.Items.Add(New ListItem() With {.name = name, .value = id})
                Next
            End Using
        End If
    End Sub
End Class
