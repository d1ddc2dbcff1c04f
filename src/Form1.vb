' Reads station ids and scene changes from several inputs and sends the node ids tied to the
' current scene back out. Station ids come from a serial port, framed by StationStart and
' StationStop, and from messages posted by an embedded WebView2 page. Both inputs fill ListBox1
' with node items whose category is the id. A SQLite file, data.db, keeps profiles and, per
' profile, a saved name and scene for each node id. When the OBSWebsocketDotNet client reports a
' program or preview scene, the matching ids are sent as PGM or PRV lines to the serial port and
' as sendChatMessage calls into the page. Form1_Load must run first, because it opens the shared
' connection con and sets profilID, which every query uses.
Imports Microsoft.Data.Sqlite
Imports OBSWebsocketDotNet
Imports Nancy.Json
Imports WebSocket4Net
Imports System.IO.Ports
Imports QRCoder
Imports System.Security.Cryptography
Imports System.Text


Public Class Form1

    ''' <summary>
    ''' Twelve random digits, made once per launch in Form1_Load. The value is placed in the QR
    ''' code, in the WebView address and in the link copied by Button11.
    ''' </summary>
    Dim losowy As String = ""

    ''' <summary>
    ''' Loaded from My.Settings.klucz in Form1_Load. It is paired with losowy in the QR text
    ''' ("losowy:losowypush") and in both page addresses.
    ''' </summary>
    Dim losowypush As String = ""
    ''' <summary>
    ''' Created by Button4_Click from the "host:port" in TextBox3, and closed on disconnect and on
    ''' FormClosing. MessageReceived1 calls RefreshTally on it when it is set.
    ''' </summary>
    Dim vmix1 As AsynchronousClient


    ''' <summary>
    ''' One entry in ListBox1. The list shows ToString, which is the display name. Category holds
    ''' the node id that every lookup and removal matches on, and Typ records which input added the
    ''' entry.
    ''' </summary>
    Private Class node
        Private m_names As String
        Private m_category As String
        ''' <summary>
        ''' The value is 0 when aktualizacjalistbox1 adds the entry from serial data, and 1 when
        ''' aktualizacjalistbox2 adds it from a web message. The usunwszystkie command removes only
        ''' type 1 entries.
        ''' </summary>
        Private m_type As Integer


        Public Sub New(name As String, category As String, type As Integer)
            m_names = name
            m_category = category
            m_type = type
        End Sub

        Public Overrides Function ToString() As String
            Return m_names
        End Function

        Public Function Category() As String
            Return m_category
        End Function

        ''' <summary>
        ''' Only the shown text changes. Category stays the same, so database lookups and matching
        ''' still use the original id.
        ''' </summary>
        Public Sub UpdateName(new_name As String)
            m_names = new_name
        End Sub
        Public Function Typ() As Integer
            Return m_type
        End Function
    End Class
    ''' <summary>
    ''' Rebuilds ComboBox1 from the ports that exist now and keeps the earlier choice. Timer1 calls
    ''' this on every tick, so any error is swallowed to keep polling going.
    ''' </summary>
    Public Sub GetSerialPortNames()
        Try
            ' The selection is saved before Items.Clear wipes it. It is restored only if the same
            ' port name is still in the new list.
            Dim selectedPort As Object = Nothing
            If ComboBox1.SelectedIndex >= 0 Then
                selectedPort = ComboBox1.SelectedItem
            End If


            ComboBox1.Items.Clear()
            ' Wyszukaj dostępne porty szeregowe i dodaj je do listy
            For Each port As String In SerialPort.GetPortNames()
                ComboBox1.Items.Add(port)
            Next

            If Not selectedPort Is Nothing Then
                ComboBox1.SelectedItem = selectedPort
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the two tables on a connection of its own, because Form1_Load calls this before the
    ''' shared con is opened. It therefore depends on connectionString already being formatted.
    ''' </summary>
    Sub create_config_table()
        Dim utworzTabeleSQL As String = String.Empty
        utworzTabeleSQL &= "CREATE TABLE IF NOT EXISTS ProfileName ("
        utworzTabeleSQL &= "ID INTEGER PRIMARY KEY AUTOINCREMENT,"
        utworzTabeleSQL &= "NAME TEXT NOT NULL)"

        Try
            Using con = New SqliteConnection(connectionString)
                con.Open()

                'Tworzenie tabeli
                Using cmd1 As New SqliteCommand(utworzTabeleSQL, con)
                    cmd1.ExecuteNonQuery()
                End Using

                ' NodeList has one row per node for each profile. IDP is the ProfileName ID, NODE
                ' is the device id, NAME is the saved label and SCENE is the scene it lights for.
                ' Button3_Click keeps each (IDP, NODE) pair unique by deleting before it inserts.
                utworzTabeleSQL = "CREATE TABLE IF NOT EXISTS NodeList ("
                utworzTabeleSQL &= "ID INTEGER PRIMARY KEY AUTOINCREMENT,"
                utworzTabeleSQL &= "IDP INTEGER NOT NULL,"
                utworzTabeleSQL &= "NODE TEXT NOT NULL,"
                utworzTabeleSQL &= "NAME TEXT NOT NULL,"
                utworzTabeleSQL &= "SCENE TEXT NOT NULL)"

                Using cmd2 As New SqliteCommand(utworzTabeleSQL, con)
                    cmd2.ExecuteNonQuery()
                End Using

            End Using

            MessageBox.Show("Table created successfully")

        Catch ex As Exception
            MessageBox.Show("create table failed")
        End Try
    End Sub
    ''' <summary>
    ''' Runs a statement on the shared connection con, so con must already be open, as Form1_Load
    ''' arranges. Unlike pobierzquery, any exception is passed to the caller.
    ''' </summary>
    Sub dodajrekord(tresc As String)
        Using cmd As New SqliteCommand(tresc, con)
            cmd.ExecuteNonQuery()

        End Using
    End Sub

    Private Sub dodajrekord(tresc As String, parametry As SqliteParameter())
        Using cmd As New SqliteCommand(tresc, con)
            cmd.Parameters.AddRange(DirectCast(parametry, Array))
            cmd.ExecuteNonQuery()

        End Using
    End Sub

    ''' <summary>
    ''' Reads the first column of the first row. When no row matches, ExecuteScalar gives Nothing,
    ''' which VB converts to 0. A SQLite integer (a Long) is narrowed to Integer.
    ''' </summary>
    Public Function pobierzid(tresc As String) As Integer
        Dim idx As Integer
        Using cmd As New SqliteCommand(tresc, con)
            idx = cmd.ExecuteScalar()
        End Using
        Return idx
    End Function

    ''' <summary>
    ''' Never returns Nothing. Errors are swallowed and an empty DataTable is returned, so callers
    ''' see "no rows" on both empty results and failures.
    ''' </summary>
    Public Function pobierzquery(tresc As String) As DataTable
        Dim dataTable As New DataTable()
        Try


            Using cmd As New SqliteCommand(tresc, con)

                ' Wykonanie zapytania i pobranie wyników
                Dim reader As SqliteDataReader = cmd.ExecuteReader()

                ' When there are no rows, Load is skipped and the table has no columns as well as
                ' no rows. Callers only loop over Rows, so this does not matter to them.
                If reader.HasRows Then
                    ' Wczytanie wyników do DataTable
                    dataTable.Load(reader)

                End If

            End Using

        Catch ex As Exception
            ' Obsługa błędów
        End Try

        Return dataTable
    End Function

    ''' <summary>
    ''' The same as the single-argument form, but with bound parameters. Callers still put profilID
    ''' straight into the SQL text and bind only the values that come from devices, scenes or the
    ''' UI.
    ''' </summary>
    Private Function pobierzquery(tresc As String, parametry As SqliteParameter()) As DataTable
        Dim dataTable As New DataTable()
        Try


            Using cmd As New SqliteCommand(tresc, con)
                cmd.Parameters.AddRange(DirectCast(parametry, Array))

                ' Wykonanie zapytania i pobranie wyników
                Dim reader As SqliteDataReader = cmd.ExecuteReader()

                If reader.HasRows Then
                    ' Wczytanie wyników do DataTable
                    dataTable.Load(reader)

                End If

            End Using

        Catch ex As Exception
            ' Obsługa błędów
        End Try

        Return dataTable
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' connectionString is a format string. configDb goes into its placeholder here, before
        ' create_config_table or the shared connection uses it.
        connectionString = String.Format(connectionString, configDb)

        Dim pierwsza_instalacja As Boolean = False

        ' A missing data.db marks a first start. An empty file is written first, then the tables
        ' are created, and the flag is set so a default profile is added once con is open.
        If Not System.IO.File.Exists("data.db") Then
            Dim buffor(-1) As Byte
            System.IO.File.WriteAllBytes("data.db", buffor)
            create_config_table()

            pierwsza_instalacja = True

        End If

        con = New SqliteConnection(connectionString)
        con.Open()

        ' The first start gets a single profile named 'test', and profilID is set to its ID so the
        ' code below has a profile to select.
        If pierwsza_instalacja Then
            dodajrekord("INSERT INTO ProfileName (NAME) VALUES('test')")
            profilID = pobierzid("SELECT ID FROM ProfileName WHERE NAME='test'")
        End If


        Dim dataTable As DataTable = pobierzquery("SELECT ID, NAME FROM ProfileName")
        Dim frm As Profil = New Profil()


        If (dataTable IsNot Nothing) Then
            Using dataTable
                For Each row In dataTable.Rows
                    Dim id As Object = row(0)
                    Dim name As Object = row(1)
                    frm.ListBox1.Items.Add(New ListItem With {.name = name, .value = id})
                Next

            End Using


        End If
        ' With exactly one profile its ID is used directly. With none or several, the Profil
        ' dialog is shown modally, and loading waits until it closes.
        If frm.ListBox1.Items.Count = 1 Then
            'jeżeli jest tylko 1 profil to od razu go ładujemy
            profilID = DirectCast(frm.ListBox1.Items.Item(0), ListItem).value
        Else
            frm.ShowDialog()
        End If


        GetSerialPortNames()

        ' Loops 12 times, from 0 to 11. GetInt32 excludes its upper bound, so each digit is 0
        ' through 8.
        For i = 0 To 11
            losowy &= RandomNumberGenerator.GetInt32(0, 9).ToString()
        Next

        losowypush = My.Settings.klucz
        Dim qrGenerator As New QRCodeGenerator
        ' The QR text joins both keys with a colon, for example "123456781234:" followed by the
        ' stored klucz value.
        Dim qrCodeData As QRCodeData = qrGenerator.CreateQrCode(losowy & ":" & losowypush, QRCodeGenerator.ECCLevel.L)

        Dim qrCode As New QRCode(qrCodeData)

        ' A failure while drawing the QR image only clears PictureBox1, so the rest of startup
        ' continues.
        Try
            Dim qrCodeImage As New Bitmap(qrCode.GetGraphic(20))
            PictureBox1.Image = qrCodeImage
        Catch ex As Exception
            MessageBox.Show("Błąd QR " & ex.Message)
            PictureBox1.Image = Nothing
        End Try

        ToolStripTextBox1.Text = "Wersja " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()

    End Sub

    ''' <summary>
    ''' Button1.Tag holds the state: "0" means disconnected and "1" means connected. If ComboBox1
    ''' has no items the click does nothing. If no port is selected, SelectedItem.ToString throws
    ''' and the COM error message is shown.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            If (ComboBox1.Items.Count > 0) Then
                If (Button1.Tag = "0") Then
                    _serialPort = New SerialPort()
                    ' The handler is attached before Open so that the reply to the first
                    ' GetStation is not missed. DataReceived fires on a serial worker thread, not
                    ' the UI thread.
                    AddHandler _serialPort.DataReceived, AddressOf DataReceivedHandler
                    _serialPort.PortName = ComboBox1.SelectedItem.ToString
                    _serialPort.BaudRate = 115200
                    _serialPort.Open()
                    ' An empty line is written before the first command, then GetStation asks the
                    ' device for its station list.
                    _serialPort.WriteLine(vbLf)
                    _serialPort.WriteLine("GetStation")
                    Button1.Tag = "1"
                    Button1.Text = "Rozłącz"
                    Try
                        ' Saving the port is best effort. Form1_Activated reads PortCom back to
                        ' preselect it next time.
                        My.Settings.Reload()
                        My.Settings.PortCom = ComboBox1.SelectedItem.ToString
                        My.Settings.Save()
                    Catch ex As Exception

                    End Try


                Else
                    Button1.Tag = "0"
                    Button1.Text = "Połącz"
                    _serialPort.Close()



                End If
            End If
        Catch ex1 As Exception

            MessageBox.Show("Błąd dostępu do portu COM - sprawdź czy wybrano poprawny port")
        End Try

    End Sub

    ''' <summary>
    ''' Serial data can arrive split across several events, so chunks pile up in bufor until the end
    ''' marker appears. Worked example: "..StationStart" + "AAAAAAAAAAAABBBBBBBBBBBB" +
    ''' "StationStop" gives i1 equal to the start index plus 12, the length of "StationStart", and a
    ''' 24-character ciag of two ids.
    ''' </summary>
    Public Sub DataReceivedHandler(sender As Object, e As SerialDataReceivedEventArgs)
        Dim port = DirectCast(sender, SerialPort)
        Dim dane = port.ReadExisting()
        Console.WriteLine("Data Received:")
        Console.Write(dane)

        ' The chunk is appended before the end marker is searched, so a frame is parsed in the
        ' DataReceived event that delivers "StationStop".
        bufor &= dane
        If bufor.IndexOf("StationStop") >= 0 Then
            Try

                ' If StationStart is missing, IndexOf returns -1 and i1 becomes 11. If it comes
                ' after StationStop, the negative length makes Substring throw, the catch swallows
                ' it, and the frame is dropped.
                Dim i1 As Integer = bufor.IndexOf("StationStart") + 12
                Dim i2 As Integer = bufor.IndexOf("StationStop")
                Dim ciag As String = bufor.Substring(i1, i2 - i1)
                aktualizacjalistbox1(ciag)





            Catch ex As Exception
            End Try
            ' The buffer is cleared after every frame, parsed or not. Any bytes after StationStop
            ' in the same chunk are discarded with it.
            bufor = ""
        End If

    End Sub

    Public Delegate Sub aktualizacjalistbox1_delegate(ciag As String)
    ''' <summary>
    ''' Called from the serial thread, so the first branch re-enters this method on the UI thread
    ''' before touching ListBox1 or the database.
    ''' </summary>
    Public Sub aktualizacjalistbox1(ciag As String)

        If ListBox1.InvokeRequired Then
            ListBox1.Invoke(New aktualizacjalistbox1_delegate(AddressOf aktualizacjalistbox1), ciag)

        Else


            ' Cuts ciag into fixed 12-character ids. Integer division drops any trailing piece
            ' shorter than 12, so 30 characters give 2 ids and 6 leftover characters are ignored.
            Dim substrings = Enumerable.Range(0, ciag.Length \ 12).Select(Function(i) ciag.Substring(i * 12, 12))

            For Each item In substrings

                ' The saved NAME for this id in the current profile replaces the raw id as the
                ' shown label. If several rows matched, the last one would win.
                Dim dataTable As DataTable = pobierzquery("SELECT ID,IDP,NAME,SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' AND NODE=@node", {New SqliteParameter("@node", item)})
                Dim nazwaurzadzenia As String = item

                If (dataTable IsNot Nothing) Then
                    Using dataTable
                        For Each row In dataTable.Rows
                            nazwaurzadzenia = row(2)
                        Next
                    End Using
                End If

                Dim jestnodeonliscie As Boolean = False

                ' An id already in the list is skipped, so repeated GetStation replies from Timer1
                ' do not add duplicates or rename existing entries.
                For i = 0 To ListBox1.Items.Count - 1
                    If DirectCast(ListBox1.Items.Item(i), node).Category() = item Then
                        jestnodeonliscie = True
                        Exit For
                    End If
                Next
                If jestnodeonliscie = False Then
                    ListBox1.Items.Add(New node(nazwaurzadzenia, item, 0))
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Handles ids reported by the web page. It only runs when already on the UI thread; a call
    ''' from another thread does nothing. MessageReceived1, its caller, runs on the UI thread.
    ''' </summary>
    Public Sub aktualizacjalistbox2(ciag As String, ciag1 As String)

        If Not ListBox1.InvokeRequired Then
            Dim dataTable As DataTable = pobierzquery("SELECT ID,IDP,NAME,SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' AND NODE=@node", {New SqliteParameter("@node", ciag)})
            Dim nazwaurzadzenia As String = ciag1

            If (dataTable IsNot Nothing) Then
                Using dataTable
                    For Each row In dataTable.Rows
                        nazwaurzadzenia = row(2)
                    Next
                End Using
            End If
            ' For an id already listed, the page's label ciag1 replaces the name, even when a
            ' saved NAME exists. A new entry shows the saved name if there is one, otherwise
            ' ciag1, and gets type 1.
            Dim jestnodeonliscie As Boolean = False
            For i = 0 To ListBox1.Items.Count - 1
                If DirectCast(ListBox1.Items.Item(i), node).Category() = ciag Then
                    DirectCast(ListBox1.Items.Item(i), node).UpdateName(ciag1)
                    jestnodeonliscie = True
                    Exit For
                End If
            Next
            If jestnodeonliscie = False Then
                ListBox1.Items.Add(New node(nazwaurzadzenia, ciag, 1))
            End If

        End If


    End Sub

    ''' <summary>
    ''' Removes only the first entry whose id matches. It reuses the one-string delegate type to
    ''' marshal onto the UI thread.
    ''' </summary>
    Public Sub usunlistbox1(ciag As String)

        If ListBox1.InvokeRequired Then
            ListBox1.Invoke(New aktualizacjalistbox1_delegate(AddressOf usunlistbox1), ciag)
        Else

            For i = 0 To ListBox1.Items.Count - 1
                If DirectCast(ListBox1.Items.Item(i), node).Category() = ciag Then
                    ListBox1.Items.RemoveAt(i)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Releases the serial port and the AsynchronousClient so they are not left open when the
    ''' window closes.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _serialPort Is Nothing Then
            If (_serialPort.IsOpen) Then
                _serialPort.Close()
            End If

        End If

        If Not vmix1 Is Nothing Then
            vmix1.Close()
        End If


    End Sub

    ''' <summary>
    ''' Button2.Tag uses "0" and "1" like Button1. While connected, Button4, Button5 and Button10
    ''' are disabled, so only one scene source can be active at a time.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        'Połączenie z OBS
        If (Button2.Tag = "0") Then

            Button2.Tag = "1"
            Button2.Text = "Rozłącz"

            Button4.Enabled = False
            Button5.Enabled = False
            Button10.Enabled = False


            obs = New OBSWebsocket()
            ' The handlers are attached before connecting. Scene and studio-mode events then drive
            ' sceneinputchange and previewscenechange.
            AddHandler obs.Connected, AddressOf obspolacz

            AddHandler obs.Disconnected, AddressOf obsrozlacz
            AddHandler obs.CurrentPreviewSceneChanged, AddressOf obsscenechange2
            AddHandler obs.CurrentProgramSceneChanged, AddressOf obsscenechange3
            AddHandler obs.StudioModeStateChanged, AddressOf obsstudiomode

            ' The password is an empty string. ConnectAsync returns before the link is up, so the
            ' fixed 500 ms sleep on the UI thread is all the time the handshake gets before
            ' IsConnected is checked.
            obs.ConnectAsync("ws://" & TextBox2.Text, "")

            Threading.Thread.Sleep(500)
            If obs.IsConnected Then

                ' Scene names fill both listscene, which is cleared first, and ComboBox2, which is
                ' not cleared here. ComboBox2 is where Button3_Click takes the scene to save for a
                ' node.
                Dim scenes = obs.ListScenes()

                listscene.Clear()

                For Each scene In scenes
                    listscene.Add(scene.Name)
                    ComboBox2.Items.Add(scene.Name)

                Next


            Else
                ' On failure the button state and the other source buttons are reset, so the user
                ' can try again.
                Button2.Tag = "0"
                Button2.Text = "Połącz"
                Button4.Enabled = True
                Button5.Enabled = True
                Button10.Enabled = True

                MessageBox.Show("Brak połączenia z OBS")
                Exit Sub
            End If

        Else

            If Not obs Is Nothing Then

                obs.Disconnect()

            End If


            Button2.Tag = "0"
            Button2.Text = "Połącz"

            Button4.Enabled = True
            Button5.Enabled = True
            Button10.Enabled = True


        End If
    End Sub
    Public Delegate Sub addcombobox_delegate(ciag As String)

    ''' <summary>
    ''' Adds a scene name from any thread, marshalling to the UI thread when needed.
    ''' </summary>
    Public Sub addcombobox(ciag As String)
        If ComboBox2.InvokeRequired Then
            ComboBox2.Invoke(New addcombobox_delegate(AddressOf addcombobox), ciag)
        Else

            ComboBox2.Items.Add(ciag)
        End If


    End Sub
    ''' <summary>
    ''' When studio mode is turned off, a preview clear is sent to both outputs with the fixed list
    ''' "00;". Turning it on sends nothing.
    ''' </summary>
    Public Sub obsstudiomode(sender As Object, mode As Boolean)

        If (mode = False) Then
            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then
                    _serialPort.WriteLine("PRV:00;:x")
                End If
            End If
            wiadomosc("sendChatMessage('PRV:00;:x'); ")
        End If

    End Sub

    Public Sub obspolacz(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Sub obsrozlacz(ByVal sender As Object, ByVal e As OBSWebsocketDotNet.Communication.ObsDisconnectionInfo)

    End Sub


    Sub obsscenechange(sender As OBSWebsocketDotNet.OBSWebsocket, newSceneName As String)

        sceneinputchange(newSceneName)


    End Sub

    Sub obsscenechange2(sender As Object, args As OBSWebsocketDotNet.Types.Events.CurrentPreviewSceneChangedEventArgs)

        previewscenechange(args.SceneName)
    End Sub

    Sub obsscenechange3(sender As Object, args As OBSWebsocketDotNet.Types.Events.ProgramSceneChangedEventArgs)

        sceneinputchange(args.SceneName)


    End Sub

    ''' <summary>
    ''' Turns a scene name into the node ids saved for it and sends them as a PGM message. A name
    ''' with semicolons is treated as several scenes.
    ''' </summary>
    Sub sceneinputchange(scena As String)
        Dim query As String = ""
        Dim parametry As New List(Of SqliteParameter)

        ' Worked example: "A;B" starts as " AND (", which is 6 characters, so the first term gets
        ' no OR. The result is " AND ( SCENE=@scena0  OR  SCENE=@scena1 )", with @scena0 set to
        ' "A" and @scena1 set to "B". A single name uses one @scena parameter.
        If scena.Contains(";") Then
            query = " AND ("
        Else
            query = "AND SCENE=@scena"
            parametry.Add(New SqliteParameter("@scena", scena))
        End If

        If scena.Contains(";") Then

            Dim scene = scena.Split(";")

            For i = 0 To scene.Length - 1

                Dim j As String = scene(i)
                If query.Length > 6 Then
                    query &= " OR "
                End If

                query &= " SCENE=@scena" & i.ToString & " "
                parametry.Add(New SqliteParameter("@scena" & i.ToString, j))

            Next
            query &= ")"
        End If
        Dim sendlist As String = ""
        Dim dataTable As DataTable = pobierzquery("SELECT ID, IDP, NAME, NODE, SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' " & query, parametry.ToArray())

        If (dataTable IsNot Nothing) Then
            Using dataTable
                ' Each matching NODE is followed by a semicolon, giving "id1;id2;". An empty
                ' result stays "".
                For Each row In dataTable.Rows
                    sendlist &= row(3).ToString & ";"
                Next
            End Using
        End If

        Dim jestNodeOnliscie As Boolean = False
        ' The whole list is sent only if at least one listed device's id appears in it, using a
        ' substring test. Otherwise sendlist is emptied, so an empty PGM goes out.
        For i = 0 To ListBox1.Items.Count - 1
            If sendlist.Contains(DirectCast(ListBox1.Items.Item(i), node).Category()) Then
                jestNodeOnliscie = True
                Exit For
            End If
        Next
        If jestNodeOnliscie = False Then
            sendlist = ""
        End If

        If Not _serialPort Is Nothing Then
            If (_serialPort.IsOpen) Then
                _serialPort.WriteLine("PGM:" & sendlist & ":x")
            End If
        End If
        ' The same list goes to the page. JavaScriptStringEncode escapes it so that quotes in
        ' saved ids cannot break the single-quoted script string.
        wiadomosc("sendChatMessage('PGM:" & System.Web.HttpUtility.JavaScriptStringEncode(sendlist) & ":x'); console.log('PGM');")

    End Sub

    Public Delegate Sub wiadomosc_delegate(ciag As String)

    ''' <summary>
    ''' ExecuteScriptAsync has to run on the control's thread. Calls from the serial thread, event
    ''' threads or testdiod_watek are invoked onto it first. The script result is not awaited.
    ''' </summary>
    Public Sub wiadomosc(ciag As String)

        If WebView21.InvokeRequired Then
            WebView21.Invoke(New wiadomosc_delegate(AddressOf wiadomosc), ciag)
        Else

            WebView21.ExecuteScriptAsync(ciag)
        End If


    End Sub

    Sub obspreviewscenechange(sender As OBSWebsocketDotNet.OBSWebsocket, newSceneName As String)


        previewscenechange(newSceneName)


    End Sub

    ''' <summary>
    ''' Mirrors sceneinputchange exactly, including the multi-scene filter and the rule that empties
    ''' the list when no listed device matches, but sends PRV instead of PGM.
    ''' </summary>
    Sub previewscenechange(scena As String)

        Dim query As String = ""
        Dim parametry As New List(Of SqliteParameter)

        If scena.Contains(";") Then
            query = " AND ("
        Else
            query = "AND SCENE=@scena"
            parametry.Add(New SqliteParameter("@scena", scena))
        End If

        If scena.Contains(";") Then

            Dim scene = scena.Split(";")

            For i = 0 To scene.Length - 1

                Dim j As String = scene(i)
                If query.Length > 6 Then
                    query &= " OR "
                End If

                query &= " SCENE=@scena" & i.ToString & " "
                parametry.Add(New SqliteParameter("@scena" & i.ToString, j))

            Next
            query &= ")"
        End If
        Dim sendlist As String = ""
        Dim dataTable As DataTable = pobierzquery("SELECT ID, IDP, NAME, NODE, SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' " & query, parametry.ToArray())

        If (dataTable IsNot Nothing) Then
            Using dataTable
                For Each row In dataTable.Rows
                    sendlist &= row(3).ToString & ";"
                Next
            End Using
        End If
        Dim jestNodeOnliscie As Boolean = False
        For i = 0 To ListBox1.Items.Count - 1
            If sendlist.Contains(DirectCast(ListBox1.Items.Item(i), node).Category()) Then
                jestNodeOnliscie = True
                Exit For
            End If
        Next
        If jestNodeOnliscie = False Then
            sendlist = ""
        End If


        If Not _serialPort Is Nothing Then
            If (_serialPort.IsOpen) Then
                _serialPort.WriteLine("PRV:" & sendlist & ":x")
            End If
        End If
        wiadomosc("sendChatMessage('PRV:" & System.Web.HttpUtility.JavaScriptStringEncode(sendlist) & ":x');")

    End Sub

    ''' <summary>
    ''' Sends the fixed preview list "00;" to the serial port and to the page, without a database
    ''' lookup.
    ''' </summary>
    Sub previewscenezero()

        Dim sendlist As String = "00;"
        If Not _serialPort Is Nothing Then
            If (_serialPort.IsOpen) Then
                _serialPort.WriteLine("PRV:" & sendlist & ":x")
            End If
        End If
        wiadomosc("sendChatMessage('PRV:" & sendlist & ":X');")

    End Sub

    ''' <summary>
    ''' Any exception while parsing or walking the message is swallowed, so a message that does not
    ''' match the expected shape is ignored.
    ''' </summary>
    Public Sub MessageReceivedHandler(s As Object, e As MessageReceivedEventArgs)
        Try
            Dim javaScriptSerializer As New JavaScriptSerializer()
            Dim jo As Object = javaScriptSerializer.Deserialize(Of String)(e.Message)
            For Each j In jo
                Dim row = CType(j, KeyValuePair(Of String, String))
                If row.Key = "to-scene" Then
                    If Not _serialPort Is Nothing Then
                        If (_serialPort.IsOpen) Then
                            _serialPort.WriteLine("")
                        End If
                    End If
                End If
                If row.Key = "get-scene-list" Then

                End If

            Next
        Catch ex As Exception

        End Try


    End Sub


    Public Sub socketDataReceived(ss As Object, e As WebSocket4Net.DataReceivedEventArgs)

        MessageBox.Show(e.Data.ToString())
    End Sub

    ''' <summary>
    ''' Polls the device with GetStation while the port is open, then refreshes the port list. Each
    ''' step has its own try so a failure in one does not skip the other.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try

            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then
                    _serialPort.WriteLine("GetStation")
                End If

            End If
        Catch ex As Exception

        End Try

        Try

            GetSerialPortNames()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs on every activation, reapplying the saved port. Setting SelectedItem to a name that is
    ''' not in the list leaves ComboBox1 without that choice; the resulting behaviour depends on the
    ''' ComboBox style.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        Try
            ComboBox1.SelectedItem = My.Settings.PortCom
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Saves the selected device's label and scene for the current profile. The label must be
    ''' longer than three characters, so at least four.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If Not ListBox1.SelectedIndex < 0 Then
            If TextBox1.Text.Length > 3 Then
                If Not ComboBox2.SelectedIndex < 0 Then
                    ' The old row for this id is deleted before the insert. This keeps one row per
                    ' node for each profile.
                    dodajrekord("DELETE FROM NodeList WHERE IDP='" & profilID.ToString & "' AND NODE=@node", {New SqliteParameter("@node", DirectCast(ListBox1.SelectedItem, node).Category())})
                    dodajrekord("INSERT INTO NodeList (IDP, NODE, NAME, SCENE) VALUES(" & profilID.ToString & ",@node,@name,@scene)", {New SqliteParameter("@node", DirectCast(ListBox1.SelectedItem, node).Category()), New SqliteParameter("@name", TextBox1.Text), New SqliteParameter("@scene", ComboBox2.SelectedItem.ToString)})
                Else
                    MessageBox.Show("Proszę wybrać scenę / input", "Tally System Manager")
                End If
            Else
                MessageBox.Show("Minimalna długość opisu to 3 znaki", "Tally System Manager")
            End If

        Else
            MessageBox.Show("Proszę zaznaczyć urządzenie", "Tally System Manager")
        End If

    End Sub

    ''' <summary>
    ''' Loads the saved label and scene into the editors. TextBox1 starts with the shown name and
    ''' ComboBox2 starts cleared, then both are overwritten from the saved row if one exists.
    ''' ListBox1_SelectedIndexChanged does the same.
    ''' </summary>
    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click
        If Not ListBox1.SelectedIndex < 0 Then
            Dim node = ""

            node = DirectCast(ListBox1.SelectedItem, node).Category()


            Dim dataTable As DataTable = pobierzquery("SELECT ID,IDP,NAME,SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' AND NODE=@node", {New SqliteParameter("@node", node)})

            TextBox1.Text = ListBox1.SelectedItem.ToString
            ComboBox2.SelectedIndex = -1

            If (dataTable IsNot Nothing) Then
                Using dataTable
                    For Each row In dataTable.Rows
                        Dim nazwaurzadzenia As String = row(2)
                        Dim scena As String = row(3)
                        TextBox1.Text = nazwaurzadzenia
                        ComboBox2.SelectedItem = scena
                    Next
                End Using
            End If

        End If
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If Not ListBox1.SelectedIndex < 0 Then
            Dim node = ""

            node = DirectCast(ListBox1.SelectedItem, node).Category()

            Dim dataTable As DataTable = pobierzquery("SELECT ID,IDP,NAME,SCENE FROM NodeList WHERE IDP='" & profilID.ToString & "' AND NODE=@node", {New SqliteParameter("@node", node)})

            TextBox1.Text = ListBox1.SelectedItem.ToString
            ComboBox2.SelectedIndex = -1

            If (dataTable IsNot Nothing) Then
                Using dataTable
                    For Each row In dataTable.Rows
                        Dim nazwaurzadzenia As String = row(2)
                        Dim scena As String = row(3)
                        TextBox1.Text = nazwaurzadzenia
                        ComboBox2.SelectedItem = scena
                    Next
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' This runs on its own thread, so the one-second sleeps do not block the UI, and wiadomosc
    ''' marshals the script call. Three passes of an on and an off send take about six seconds.
    ''' </summary>
    Public Sub testdiod_watek(node As String)
        For j = 0 To 2
            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then

                    _serialPort.WriteLine("PGM:" & node & ";:x")
                End If
            End If
            wiadomosc("sendChatMessage('PGM:" & System.Web.HttpUtility.JavaScriptStringEncode(node) & ";:x');")
            Threading.Thread.Sleep(1000)
            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then

                    _serialPort.WriteLine("PGM:" & node & ";:X")
                End If
            End If
            wiadomosc("sendChatMessage('PGM:" & System.Web.HttpUtility.JavaScriptStringEncode(node) & ";:X');")
            Threading.Thread.Sleep(1000)
        Next

    End Sub


    Private Sub TestDiodToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestDiodToolStripMenuItem.Click

        If Not ListBox1.SelectedIndex < 0 Then

            Dim node = ""

            node = DirectCast(ListBox1.SelectedItem, node).Category()
            ' The selected id is passed as the thread's start object, so testdiod_watek runs with
            ' it off the UI thread.
            Dim testdiod = New Threading.Thread(AddressOf testdiod_watek)
            testdiod.Start(node)

        End If

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click

    End Sub

    ''' <summary>
    ''' Tag and button handling match Button2_Click, but for AsynchronousClient. Any failure from
    ''' the constructor resets the UI.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'Połączenie z vMix

        If (Button4.Tag = "0") Then

            Button4.Tag = "1"
            Button4.Text = "Rozłącz"

            Button2.Enabled = False
            Button5.Enabled = False
            Button10.Enabled = False

            Try
                ' TextBox3 must hold "host:port". Without a colon, the (1) index throws and the
                ' catch resets the buttons.
                Dim ip As String = TextBox3.Text.Split(":")(0)
                Dim port As String = TextBox3.Text.Split(":")(1)
                vmix1 = New AsynchronousClient(ip, port)
            Catch ex As Exception
                Button4.Tag = "0"
                Button4.Text = "Połącz"
                Button2.Enabled = True
                Button5.Enabled = True
                Button10.Enabled = True

                MessageBox.Show("Brak połączenia z VMIX")
            End Try

        Else

            vmix1.Close()

            Button4.Tag = "0"
            Button4.Text = "Połącz"

            Button2.Enabled = True
            Button5.Enabled = True
            Button10.Enabled = True

        End If


    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        MessageBox.Show("W trakcie realizacji")
    End Sub

    ''' <summary>
    ''' Sends a program message for just the selected id with the ":X" ending, to the serial port
    ''' and the page. PRVOFFToolStripMenuItem_Click does the same with PRV.
    ''' </summary>
    Private Sub PGMOFFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PGMOFFToolStripMenuItem.Click
        If Not ListBox1.SelectedIndex < 0 Then
            Dim node = ""
            node = DirectCast(ListBox1.SelectedItem, node).Category()
            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then

                    _serialPort.WriteLine("PGM:" & node & ";:X")
                End If
            End If
            wiadomosc("sendChatMessage('PGM:" & System.Web.HttpUtility.JavaScriptStringEncode(node) & ";:X');")
        End If
    End Sub

    Private Sub PRVOFFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PRVOFFToolStripMenuItem.Click
        If Not ListBox1.SelectedIndex < 0 Then
            Dim node = ""
            node = DirectCast(ListBox1.SelectedItem, node).Category()
            If Not _serialPort Is Nothing Then
                If (_serialPort.IsOpen) Then

                    _serialPort.WriteLine("PRV:" & node & ";:X")
                End If
            End If
            wiadomosc("sendChatMessage('PRV:" & System.Web.HttpUtility.JavaScriptStringEncode(node) & ";:X');")
        End If
    End Sub

    ''' <summary>
    ''' Loads the page with losowy and losowypush as query values, then attaches the handlers for
    ''' page messages and for WebView2 initialisation.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        WebView21.Source = New Uri("https://studio.example/?director=" + losowy + "&push=" + losowypush + "&cleandirector&hidesolo&minidirector=1&signalmeter&nofileshare&nosettings&wc&miconly&webcam")
        AddHandler WebView21.WebMessageReceived, AddressOf MessageReceived1
        AddHandler WebView21.CoreWebView2InitializationCompleted, AddressOf zainicjonowany
    End Sub

    ''' <summary>
    ''' Turns off the page's default right-click menu once CoreWebView2 exists. Before
    ''' initialisation finishes, the CoreWebView2 property is not available.
    ''' </summary>
    Public Sub zainicjonowany()


        WebView21.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False

    End Sub


    ''' <summary>
    ''' Messages are colon-separated tokens read two at a time from the start. Worked example:
    ''' "stream:ID:a:Label:b:0" has parts(1) = "ID", parts(3) = "Label" and parts(5) = "0", so
    ''' aktualizacjalistbox2("ID", "Label") runs.
    ''' </summary>
    Public Sub MessageReceived1(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs)
        Dim parts As String()
        parts = e.TryGetWebMessageAsString().Split(":")

        For index = 0 To parts.Length() - 1 Step 2


            If (parts(index) = "stream") Then
                If (parts(index + 5) = "0") Then

                    aktualizacjalistbox2(parts(index + 1), parts(index + 3))


                    Try


                        If Not vmix1 Is Nothing Then
                            vmix1.RefreshTally()
                        End If

                    Catch ex As Exception

                    End Try


                End If

            End If


            If (parts(index) = "audio") Then
                If (parts(index + 1) = "1") Then
                End If

            End If

            If (parts(index) = "video") Then
                If (parts(index + 1) = "1") Then
                End If

            End If


            ' "reload" lists every id to keep. Walking backwards lets usunlistbox1 remove entries
            ' without shifting indices the loop has not reached yet. Exit Sub stops processing the
            ' remaining tokens.
            If (parts(index) = "reload") Then
                For i = ListBox1.Items.Count - 1 To 0 Step -1
                    Dim jestnodeonliscie As Boolean = False
                    For j = 1 To parts.Length() - 1

                        If DirectCast(ListBox1.Items.Item(i), node).Category() = parts(j) Then
                            jestnodeonliscie = True
                            Exit For
                        End If
                    Next
                    If jestnodeonliscie = False Then
                        usunlistbox1(DirectCast(ListBox1.Items.Item(i), node).Category())
                    End If

                Next
                Exit Sub

            End If

            ' Removes only entries added from web messages (type 1), and keeps the ones that came
            ' from the serial port.
            If (parts(index) = "usunwszystkie") Then
                For i = ListBox1.Items.Count - 1 To 0 Step -1
                    If DirectCast(ListBox1.Items.Item(i), node).Typ() = 1 Then
                        usunlistbox1(DirectCast(ListBox1.Items.Item(i), node).Category())
                    End If
                Next


            End If

            ' Splitting on ":" also breaks the URL at its scheme, giving "link", "https" and a
            ' remainder starting with "//". Adding "https:" to parts(index + 2) rebuilds the
            ' address.
            If (parts(index) = "link") Then

                Clipboard.SetText("https:" + parts(index + 2))

            End If
        Next

    End Sub

    Public Delegate Sub clearcombobox_delegate()

    ''' <summary>
    ''' Clears the scene list from any thread, marshalling to the UI thread when needed.
    ''' </summary>
    Public Sub clearcombobox()
        If ComboBox2.InvokeRequired Then
            ComboBox2.Invoke(New clearcombobox_delegate(AddressOf clearcombobox))
        Else
            ComboBox2.Items.Clear()
        End If

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
    End Sub

    ''' <summary>
    ''' Works as push-to-talk: toggleMute runs on press and again on release, so the page's mute
    ''' state flips back when the button is released. The colour shows whether the button is held.
    ''' </summary>
    Private Sub Button8_MouseDown(sender As Object, e As MouseEventArgs) Handles Button8.MouseDown

        wiadomosc("toggleMute();")
        Button8.BackColor = Color.Red
    End Sub

    Private Sub Button8_MouseUp(sender As Object, e As MouseEventArgs) Handles Button8.MouseUp

        wiadomosc("toggleMute();")
        Button8.BackColor = Color.Blue
    End Sub

    Private Sub RemoveDevice1_Click(sender As Object, e As EventArgs) Handles RemoveDevice1.Click
        If Not ListBox1.SelectedIndex < 0 Then
            usunlistbox1(DirectCast(ListBox1.SelectedItem, node).Category())
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Deletes the NodeList rows of every profile, not just profilID. Profiles themselves are
        ' kept.
        dodajrekord("DELETE FROM NodeList")
        MessageBox.Show("Baza wyczyszczona")
    End Sub

    Private Sub ZamknijToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZamknijToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the profiles as Form1_Load does, but always shows the dialog, even when there is only
    ''' one profile.
    ''' </summary>
    Private Sub ProfilToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProfilToolStripMenuItem.Click
        Dim dataTable As DataTable = pobierzquery("SELECT ID, NAME FROM ProfileName")
        Dim frm As Profil = New Profil()

        If (dataTable IsNot Nothing) Then
            Using dataTable
                For Each row In dataTable.Rows
                    Dim id As Object = row(0)
                    Dim name As Object = row(1)
                    frm.ListBox1.Items.Add(New ListItem With {.name = name, .value = id})
                Next

            End Using

        End If

        frm.ShowDialog()


    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        MessageBox.Show("W trakcie realizacji")
    End Sub

    ''' <summary>
    ''' The key comes from MD5 of pass. Its 16 bytes are copied to offsets 0 and 15 of a 32-byte
    ''' key, so byte 15 is overwritten by temp(0) and byte 31 stays 0. Any exception returns
    ''' Nothing.
    ''' </summary>
    Public Function AES_Encrypt(ByVal input As String, ByVal pass As String) As String
        Dim AES = New RijndaelManaged
        Dim Hash_AES = New MD5CryptoServiceProvider
        Dim Encrypted As String = Nothing
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim AESEncrypter As ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = ASCIIEncoding.ASCII.GetBytes(input)
            Encrypted = Convert.ToBase64String(AESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
        Catch ex As Exception

        End Try

        Return Encrypted
    End Function

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        ' Builds the guest address from losowy and losowypush, passes it to a page script function
        ' and copies the same address to the clipboard.
        wiadomosc("obfuscator('https://studio.example/?room=" + losowy + "&animate&st&vd=0&notally&ns&np&nofiles&ad=1&aj&autojoin=1&hh&m&nvb&cb=1&showlist=0&nv&wc&vd=0&l&view=" + losowypush + "&trybaudio=0&video=0&novideo&autostart&hidenmenu&miconly&nofileshare&signalmeter') ")

        Clipboard.SetText("https://studio.example/?room=" + losowy + "&animate&st&vd=0&notally&ns&np&nofiles&ad=1&aj&autojoin=1&hh&m&nvb&cb=1&showlist=0&nv&wc&vd=0&l&view=" + losowypush + "&trybaudio=0&video=0&novideo&autostart&hidenmenu&miconly&nofileshare&signalmeter")


    End Sub

End Class
