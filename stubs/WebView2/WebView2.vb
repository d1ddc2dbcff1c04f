' Stand-in for the WebView2 browser control (Microsoft Edge WebView2), whose runtime can't run
' here. It shows no page: it writes to standard output, one line each, the address that Source is
' set to and every script that ExecuteScriptAsync is given, and it raises each line read from
' standard input as a web message from the page, on the UI thread.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Microsoft.Web.WebView2.Core

Namespace Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Control
        Implements ISupportInitialize

        Private m_source As Uri
        Private m_core As CoreWebView2

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Object
        Public Property DefaultBackgroundColor As Color
        Public Property ZoomFactor As Double

        Public Event WebMessageReceived As EventHandler(Of CoreWebView2WebMessageReceivedEventArgs)
        Public Event CoreWebView2InitializationCompleted As EventHandler

        Public ReadOnly Property CoreWebView2 As CoreWebView2
            Get
                Return m_core
            End Get
        End Property

        ''' <summary>
        ''' The first address also starts the browser: initialization completes on a later turn of
        ''' the UI thread, so a handler added just after Source is set still runs.
        ''' </summary>
        Public Property Source As Uri
            Get
                Return m_source
            End Get
            Set(value As Uri)
                m_source = value
                Console.WriteLine(value.ToString())
                If m_core Is Nothing Then
                    m_core = New CoreWebView2()
                    BeginInvoke(New MethodInvoker(Sub() RaiseEvent CoreWebView2InitializationCompleted(Me, EventArgs.Empty)))
                    Dim czytnik As New Thread(AddressOf czytajwejscie) With {.IsBackground = True}
                    czytnik.Start()
                End If
            End Set
        End Property

        Private Sub czytajwejscie()
            Dim linia As String = Console.ReadLine()
            Do While linia IsNot Nothing
                Dim wiadomosc As New CoreWebView2WebMessageReceivedEventArgs(linia)
                Try
                    BeginInvoke(New MethodInvoker(Sub() RaiseEvent WebMessageReceived(Me, wiadomosc)))
                Catch ex As Exception
                    ' The window is already closed.
                    Exit Do
                End Try
                linia = Console.ReadLine()
            Loop
        End Sub

        Public Function ExecuteScriptAsync(script As String) As Task(Of String)
            Console.WriteLine(script)
            Return Task.FromResult("null")
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Microsoft.Web.WebView2.Core

    Public Class CoreWebView2
        Public ReadOnly Property Settings As New CoreWebView2Settings()
    End Class

    Public Class CoreWebView2Settings
        Public Property AreDefaultContextMenusEnabled As Boolean = True
    End Class

    Public Class CoreWebView2WebMessageReceivedEventArgs
        Inherits EventArgs

        Private m_message As String

        Public Sub New(message As String)
            m_message = message
        End Sub

        Public Function TryGetWebMessageAsString() As String
            Return m_message
        End Function
    End Class

End Namespace
