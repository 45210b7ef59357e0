' Sustituto del servidor de actualizaciones (http://updates.example/PCU/) para esta máquina.
' Un HttpListener en http://*:PUERTO/ que sirve los archivos de una carpeta por la ruta pedida, o 404.
' PCU lo alcanza como proxy (variable http_proxy), sin cambiar las direcciones del código.
Imports System.IO
Imports System.Net

Public Module Servidor
    Public Function Iniciar(puerto As Integer, carpeta As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & puerto & "/")
        listener.Start()
        Dim hilo As New Threading.Thread(Sub() Atender(listener, carpeta)) With {.IsBackground = True}
        hilo.Start()
        Return listener
    End Function

    Private Sub Atender(listener As HttpListener, carpeta As String)
        While listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception
                Exit Sub
            End Try
            Dim archivo As String = Path.Combine(carpeta, Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath.TrimStart("/"c)))
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.ToString())
            Try
                If File.Exists(archivo) Then
                    Dim datos() As Byte = File.ReadAllBytes(archivo)
                    ctx.Response.ContentLength64 = datos.Length
                    ctx.Response.OutputStream.Write(datos, 0, datos.Length)
                Else
                    ctx.Response.StatusCode = 404
                End If
                ctx.Response.Close()
            Catch ex As Exception
                Console.WriteLine("Error al responder: " & ex.Message)
            End Try
        End While
    End Sub

    Sub Main(args As String())
        Iniciar(CInt(args(0)), args(1))
        Console.WriteLine("Servidor de actualizaciones de prueba en el puerto " & args(0) & ", carpeta " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
