Imports Microsoft.Data.Sqlite
Imports OBSWebsocketDotNet
Imports System.IO.Ports

Module Module1

    ''' <summary>
    ''' Pomoc's Uruchom disposes this form and assigns a new one for each test run.
    ''' </summary>
    Public f1 As Form1
    Public con As SqliteConnection
    Public connectionString As String = "Data Source={0}"
    Public configDb As String = "data.db"
    Public profilID As Integer
    Public _serialPort As SerialPort
    Public bufor As String = ""
    Public obs As OBSWebsocket
    Public listscene As New List(Of String)

    Sub Main()
        f1 = New Form1()
        ' Blocks, running the message loop, until f1 closes.
        Application.Run(f1)
    End Sub

End Module
