' Sustituto del servidor de actualizaciones (https://updates.example/PCU/) para esta máquina.
' PCU lo alcanza como proxy (variable http_proxy): cada petición llega como CONNECT updates.example:443 y
' sigue en TLS con un certificado propio de updates.example, que los clientes aceptan porque está en el
' almacén de confianza de Mono de su carpeta de configuración (XDG_CONFIG_HOME = confianza).
' Sirve los archivos de una carpeta por la ruta pedida, o 404.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

Public Module Servidor
    Public Function Iniciar(puerto As Integer, carpeta As String, confianza As String) As TcpListener
        Dim certificado As X509Certificate2 = CrearCertificado(confianza)
        Dim listener As New TcpListener(IPAddress.Loopback, puerto)
        listener.Start()
        Dim hilo As New Threading.Thread(Sub() Atender(listener, carpeta, certificado)) With {.IsBackground = True}
        hilo.Start()
        Return listener
    End Function

    ' El certificado se crea una vez por carpeta de confianza, con el openssl de la máquina.
    Private Function CrearCertificado(confianza As String) As X509Certificate2
        Dim pfx As String = Path.Combine(confianza, "updates.example.pfx")
        If Not File.Exists(pfx) Then
            Dim pem As String = Path.Combine(confianza, "updates.example.pem")
            Dim clave As String = Path.Combine(confianza, "updates.example.key")
            Dim almacen As String = Path.Combine(confianza, ".mono", "new-certs", "Trust")
            Directory.CreateDirectory(almacen)
            OpenSsl("req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=updates.example -addext subjectAltName=DNS:updates.example -keyout """ & clave & """ -out """ & pem & """")
            File.Copy(pem, Path.Combine(almacen, OpenSsl("x509 -hash -noout -in """ & pem & """").Trim() & ".0"), True)
            ' Mono (btls) no lee el cifrado por defecto de PKCS#12 de OpenSSL 3
            OpenSsl("pkcs12 -export -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -inkey """ & clave & """ -in """ & pem & """ -out """ & pfx & """")
        End If
        Return New X509Certificate2(pfx, "")
    End Function

    Private Function OpenSsl(argumentos As String) As String
        Dim info As New ProcessStartInfo("openssl", argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(info)
            Dim salida As String = p.StandardOutput.ReadToEnd()
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return salida
        End Using
    End Function

    Private Sub Atender(listener As TcpListener, carpeta As String, certificado As X509Certificate2)
        While True
            Dim cliente As TcpClient
            Try
                cliente = listener.AcceptTcpClient()
            Catch ex As Exception
                Exit Sub
            End Try
            Dim hilo As New Threading.Thread(Sub() Responder(cliente, carpeta, certificado)) With {.IsBackground = True}
            hilo.Start()
        End While
    End Sub

    Private Sub Responder(cliente As TcpClient, carpeta As String, certificado As X509Certificate2)
        Try
            Using cliente
                Dim red As NetworkStream = cliente.GetStream()
                Dim peticion As String = LeerCabecera(red)
                ' Sin TLS no se sirve nada
                If Not peticion.StartsWith("CONNECT updates.example:443 ") Then
                    Console.WriteLine("Rechazada: " & peticion)
                    Exit Sub
                End If
                Escribir(red, "200 Connection established", Nothing)
                Using tls As New SslStream(red)
                    tls.AuthenticateAsServer(certificado)
                    Dim ruta As String = LeerCabecera(tls).Split(" "c)(1)
                    Console.WriteLine("GET https://updates.example" & ruta)
                    Dim archivo As String = Path.Combine(carpeta, Uri.UnescapeDataString(ruta.TrimStart("/"c)))
                    If File.Exists(archivo) Then
                        Escribir(tls, "200 OK", File.ReadAllBytes(archivo))
                    Else
                        Escribir(tls, "404 Not Found", {})
                    End If
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error al responder: " & ex.Message)
        End Try
    End Sub

    ' La línea de petición; lee byte a byte hasta la línea en blanco, sin tocar lo que sigue.
    Private Function LeerCabecera(flujo As Stream) As String
        Dim cabecera As New StringBuilder()
        While Not cabecera.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = flujo.ReadByte()
            If b < 0 Then
                Exit While
            End If
            cabecera.Append(ChrW(b))
        End While
        Return cabecera.ToString().Split({vbCrLf}, StringSplitOptions.None)(0)
    End Function

    Private Sub Escribir(flujo As Stream, estado As String, datos() As Byte)
        Dim cabecera As String = "HTTP/1.1 " & estado & vbCrLf
        If datos IsNot Nothing Then
            cabecera &= "Content-Length: " & datos.Length & vbCrLf & "Connection: close" & vbCrLf
        End If
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(cabecera & vbCrLf)
        flujo.Write(bytes, 0, bytes.Length)
        If datos IsNot Nothing Then
            flujo.Write(datos, 0, datos.Length)
        End If
        flujo.Flush()
    End Sub

    Sub Main(args As String())
        Iniciar(CInt(args(0)), args(1), args(2))
        Console.WriteLine("Servidor de actualizaciones de prueba en el puerto " & args(0) & ", carpeta " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
