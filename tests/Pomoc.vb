Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program started as Sub Main starts it, in a new empty working folder, with what the
''' WebView2 stand-in prints (the page's side) caught in strona.
''' </summary>
Module Pomoc

    Public strona As StringWriter
    Public zastepcaWypisal As Text.StringBuilder

    Function Uruchom(Optional folder As String = Nothing, Optional dialog As Action(Of Form) = Nothing) As List(Of String)
        If f1 IsNot Nothing Then
            f1.Dispose()
            ' The pool is keyed by "Data Source=data.db", so without this a new working folder would
            ' get the last folder's database.
            con.Close()
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        End If
        Environment.CurrentDirectory = If(folder, Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        strona = New StringWriter()
        Console.SetOut(strona)
        f1 = New Form1()
        Dim komunikaty = Okna(Sub() f1.Show(), dialog)
        Czekaj(Function() strona.ToString().Contains("director="))
        Return komunikaty
    End Function

    ''' <summary>
    ''' Runs dzialanie while a timer closes each message box that opens and hands each other new
    ''' window to dialog, outside the timer's tick so that it may open modal windows itself.
    ''' Returns the texts of the closed boxes.
    ''' </summary>
    Function Okna(dzialanie As Action, Optional dialog As Action(Of Form) = Nothing) As List(Of String)
        Dim teksty As New List(Of String)
        Dim widziane As New HashSet(Of Form)
        Using zegar As New Timer With {.Interval = 50}
            AddHandler zegar.Tick, Sub()
                                       For Each okno In Application.OpenForms.Cast(Of Form)().ToList()
                                           If okno Is f1 OrElse Not widziane.Add(okno) Then Continue For
                                           If okno.GetType().Name.Contains("MessageBox") Then
                                               teksty.Add(okno.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(okno))
                                               okno.Close()
                                           ElseIf dialog IsNot Nothing Then
                                               okno.BeginInvoke(New MethodInvoker(Sub()
                                                                                      Try
                                                                                          dialog(okno)
                                                                                      Catch ex As Exception
                                                                                          teksty.Add(ex.ToString())
                                                                                          okno.Dispose()
                                                                                      End Try
                                                                                  End Sub))
                                           End If
                                       Next
                                   End Sub
            zegar.Start()
            dzialanie()
        End Using
        Return teksty
    End Function

    ''' <summary>
    ''' Starts a stand-in from stubs/ under Mono with its standard input open for commands, and
    ''' returns once it listens; what it prints is kept in zastepcaWypisal.
    ''' </summary>
    Function Zastepca(program As String, argumenty As String) As Process
        Dim proces = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & """ " & argumenty) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        zastepcaWypisal = New Text.StringBuilder()
        AddHandler proces.OutputDataReceived, Sub(s, e)
                                                  SyncLock zastepcaWypisal
                                                      zastepcaWypisal.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        proces.BeginOutputReadLine()
        proces.StandardInput.AutoFlush = True
        Czekaj(Function() Wypisal() <> "")
        Return proces
    End Function

    Function Wypisal() As String
        SyncLock zastepcaWypisal
            Return zastepcaWypisal.ToString()
        End SyncLock
    End Function

    ''' <summary>
    ''' Gives a stand-in one command and waits until the page gets the script part oczekiwane.
    ''' </summary>
    Sub Polecenie(zastepca As Process, polecenie As String, oczekiwane As String)
        zastepca.StandardInput.WriteLine(polecenie)
        Czekaj(Function() strona.ToString().Contains(oczekiwane))
        Assert.Contains(oczekiwane, strona.ToString())
    End Sub

    Sub Czekaj(warunek As Func(Of Boolean), Optional sekundy As Integer = 10)
        Dim koniec = DateTime.Now.AddSeconds(sekundy)
        Do Until warunek() OrElse DateTime.Now > koniec
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Module
