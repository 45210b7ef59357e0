Imports System.Net
Imports System.Security.Cryptography

' PCU como proceso aparte (mono PCU.exe), en una carpeta propia: para lo que termina el programa.
Public Class PruebasProceso
    Implements IDisposable

    ''' <summary>
    ''' Per-test folders: www is served by the stub server, aparte holds the separate PCU copy, and
    ''' datos becomes XDG_DATA_HOME, where the child's user settings live.
    ''' </summary>
    Private ReadOnly www As String = Carpeta("pcu-www-")
    Private ReadOnly servidor As Sockets.TcpListener = IniciarServidor(www)
    Private ReadOnly aparte As String = Carpeta("pcu-juego-")
    Private ReadOnly datos As String = Carpeta("pcu-datos-")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' pkill -f matches any command line containing the aparte path, which stops the child PCU
        ' and the fake steam before their folder is deleted.
        Ejecutar("pkill", "-f " & aparte)
        servidor.Stop()
        For Each ruta In {www, aparte, datos}
            Directory.Delete(ruta, True)
        Next
    End Sub

    Private Function Ejecutar(programa As String, argumentos As String) As String
        Dim info As New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            ' Reading all standard output before WaitForExit stops a full pipe from blocking the
            ' child process.
            Dim salida As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return salida
        End Using
    End Function

    ' Copia PCU a la carpeta aparte con sus ajustes de usuario (donde Mono los busca) y lo inicia.
    Private Function IniciarPCU(music As Boolean) As Process
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' Every dll next to the tests goes with PCU.exe so the copy in aparte can run on its own.
        For Each archivo In Directory.GetFiles(bin, "*.dll").Concat({Path.Combine(bin, "PCU.exe")})
            File.Copy(archivo, Path.Combine(aparte, Path.GetFileName(archivo)))
        Next
        Dim config As String = Path.Combine(CarpetaAjustes(), "user.config")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        ' This user.config presets firstSetup False, amberStage 5 and music; the Boolean is
        ' concatenated as "True" or "False".
        File.WriteAllText(config, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><configSections><sectionGroup name=""userSettings"" type=""System.Configuration.UserSettingsGroup, System""><section name=""NorvoLia.My.MySettings"" type=""System.Configuration.ClientSettingsSection, System"" /></sectionGroup></configSections><userSettings><NorvoLia.My.MySettings>" &
                          "<setting name=""firstSetup"" serializeAs=""String""><value>False</value></setting><setting name=""amberStage"" serializeAs=""String""><value>5</value></setting>" &
                          "<setting name=""music"" serializeAs=""String""><value>" & music & "</value></setting></NorvoLia.My.MySettings></userSettings></configuration>")
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(aparte, "PCU.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = aparte}
        ' The child gets the same proxy address as this process, so its requests reach this test's
        ' stub server.
        info.EnvironmentVariables("http_proxy") = CType(WebRequest.DefaultWebProxy, WebProxy).Address.ToString()
        info.EnvironmentVariables("XDG_DATA_HOME") = datos
        Return Process.Start(info)
    End Function

    Private Function CarpetaAjustes() As String
        Dim hash = SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("file://" & Path.Combine(aparte, "PCU.exe")))
        Return Path.Combine(datos, "PCU", "PCU.exe_Url_" & String.Concat(hash.Select(Function(b) b.ToString("x2"))))
    End Function

    ' Espera al menú tras la animación y pulsa en el punto (x, y) del diseñador, a la escala de Mono.
    Private Sub Pulsar(x As Integer, y As Integer)
        Dim medida As String = "", anterior As String
        ' The loop polls every 700 ms and takes the last visible NORVOLIA window; it stops once
        ' two readings in a row match and the height begins with 6, which means the window has
        ' settled after the opening animation.
        Do
            anterior = medida
            Threading.Thread.Sleep(700)
            Dim ventana As String = Ejecutar("xdotool", "search --sync --onlyvisible --name NORVOLIA").Trim().Split(CChar(vbLf)).Last()
            medida = Ejecutar("xdotool", "getwindowgeometry --shell " & ventana)
        Loop Until medida = anterior AndAlso medida.Contains("HEIGHT=6")
        Dim v = medida.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split("="c)).ToDictionary(Function(l) l(0), Function(l) CInt(l(1)))
        ' Designer points scale to the real window: with WIDTH 1000, x = 299 becomes 299 × 1000 \
        ' 800 = 373 pixels, added to the window's X; the height is scaled the same way against
        ' 607.
        Ejecutar("xdotool", String.Format("mousemove --sync {0} {1} click 1", v("X") + x * v("WIDTH") \ 800, v("Y") + y * v("HEIGHT") \ 607))
    End Sub

    <Fact>
    Sub AutoUpdate_ConLaMismaVersionNoTocaNada()
        ' Serving exactly the running version makes comprobarUpdate return without touching files,
        ' so the game folder listing must match before and after.
        File.WriteAllText(Path.Combine(www, "PCU", "PCU_ver.txt"), Programa.Application.Info.Version.ToString())
        Dim antes = Directory.GetFileSystemEntries(Juego)
        EnHiloUI(Sub() autoupdate6.comprobarUpdate(False))
        Assert.Equal(antes, Directory.GetFileSystemEntries(Juego))
    End Sub

    <Fact>
    Sub AutoUpdate_ConVersionNuevaSeSustituyeYElNuevoBorraElViejo()
        ' 9.9.9 beats any installed version, so the child renames itself and downloads the served
        ' PCU.exe.
        File.WriteAllText(Path.Combine(www, "PCU", "PCU_ver.txt"), "9.9.9")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PCU.exe"), Path.Combine(www, "PCU", "PCU.exe"))
        Dim viejo As Process = IniciarPCU(True)
        Assert.True(Esperar(Function() File.Exists(Path.Combine(aparte, "PCU_OLD.exe"))), "PCU no se renombró")
        ' El PCU.exe descargado ya no encuentra una versión más alta
        File.WriteAllText(Path.Combine(www, "PCU", "PCU_ver.txt"), "1.0.0")
        ' The old process ends at End after starting the new one, and the new one must then delete
        ' PCU_OLD.exe.
        Assert.True(viejo.WaitForExit(30000), "El PCU viejo no terminó")
        Assert.True(Esperar(Function() Not File.Exists(Path.Combine(aparte, "PCU_OLD.exe"))), "El PCU nuevo no borró PCU_OLD.exe")
        Assert.True(File.Exists(Path.Combine(aparte, "PCU.exe")))
    End Sub

    <Fact>
    Sub Trabajar_ConSteamAbiertoIniciaElJuegoYTermina()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lethal Company.exe"), Path.Combine(aparte, "Lethal Company.exe"))
        File.WriteAllText(Path.Combine(aparte, "ver.txt"), "1.2.3")
        ' A copy of /bin/sleep named steam running for 120 s gives the system a process called
        ' steam while PCU starts the game.
        File.Copy("/bin/sleep", Path.Combine(aparte, "steam"))
        Ejecutar("chmod", "+x " & Path.Combine(aparte, "steam"))
        Process.Start(Path.Combine(aparte, "steam"), "120")
        Dim pcu As Process = IniciarPCU(False)
        ' Clicking the designer point (299, 552) must make PCU exit and let the stub game write
        ' juego_iniciado.txt beside itself.
        Pulsar(299, 552)
        Assert.True(pcu.WaitForExit(30000), "PCU no terminó")
        Assert.True(Esperar(Function() File.Exists(Path.Combine(aparte, "juego_iniciado.txt"))), "El juego no se inició")
    End Sub

    <Fact>
    Sub Salir_GuardaLosAjustesYTermina()
        Dim pcu As Process = IniciarPCU(True)
        ' The first click must leave music off and the second must end PCU, since the saved
        ' user.config is then expected to hold music False.
        Pulsar(60, 26)
        Pulsar(781, 18)
        Assert.True(pcu.WaitForExit(30000), "PCU no terminó")
        Dim musica = XDocument.Load(Path.Combine(CarpetaAjustes(), "user.config")).Descendants("setting").First(Function(s) s.@name = "music")
        Assert.Equal("False", musica.Value.Trim())
    End Sub
End Class
