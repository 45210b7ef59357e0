Imports System.IO.Compression
Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Ayudas de las pruebas: un hilo de interfaz por prueba, esperas que atienden los mensajes,
' la carpeta del juego (la del host de pruebas) y el servidor de actualizaciones de stubs/.
Module Ayudas
    Public ReadOnly Juego As String = Application.StartupPath

    Private ReadOnly pendientes As New Concurrent.BlockingCollection(Of Action)
    Private hiloUI As Thread

    ' Las pruebas corren en un único hilo STA, como el programa, con el contexto de sincronización de
    ' Windows Forms (Mono lo ata al primer hilo que lo crea): los eventos de WebClient vuelven a él.
    ' Al acabar cada prueba se liberan sus formularios, y My.Forms crea instancias por defecto nuevas.
    Sub EnHiloUI(prueba As Action)
        If hiloUI Is Nothing Then
            hiloUI = New Thread(Sub()
                                    SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                    For Each pendiente In pendientes.GetConsumingEnumerable()
                                        pendiente()
                                    Next
                                End Sub) With {.IsBackground = True}
            hiloUI.SetApartmentState(ApartmentState.STA)
            hiloUI.Start()
        End If
        Dim fallo As Exception = Nothing
        Dim hecho As New ManualResetEventSlim()
        pendientes.Add(Sub()
                           Try
                               prueba()
                           Catch ex As Exception
                               fallo = ex
                           End Try
                           For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                               f.Dispose()
                           Next
                           hecho.Set()
                       End Sub)
        hecho.Wait()
        If fallo IsNot Nothing Then
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fallo).Throw()
        End If
    End Sub

    Function Esperar(condicion As Func(Of Boolean), Optional segundos As Double = 60) As Boolean
        Dim limite As Date = Date.Now.AddSeconds(segundos)
        While Not condicion()
            If Date.Now > limite Then
                Return False
            End If
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return True
    End Function

    ' Ejecuta accion sobre el primer formulario T que se muestre (también dentro de un ShowDialog).
    Sub AlAbrirse(Of T As Form)(accion As Action(Of T))
        Dim reloj As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If f IsNot Nothing AndAlso f.Visible Then
                                       reloj.Stop()
                                       accion(f)
                                   End If
                               End Sub
        reloj.Start()
    End Sub

    ' Cada letra llega a la cola de mensajes del control como WM_CHAR, el mensaje de una tecla, y pasa por MaxLength.
    Sub Teclear(control As Control, texto As String)
        Dim postMessage = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethods(Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).First(Function(m) m.Name = "PostMessage" AndAlso m.GetParameters().Length = 4)
        For Each letra In texto
            postMessage.Invoke(Nothing, {control.Handle, &H102, New IntPtr(AscW(letra)), IntPtr.Zero})
            Application.DoEvents()
        Next
    End Sub

    ' Sin notas de primera vez y con Amber casi imposible (uno entre diez millones).
    Sub AjustesDePrueba()
        Programa.Settings.firstSetup = False
        Programa.Settings.amberStage = 5
        Programa.Settings.forceXmas = False
        Programa.Settings.debug_reinstall = False
        Programa.Settings.music = True
        Programa.Settings.sfx = True
    End Sub

    ' La instancia por defecto de MainMenu, como la abre My.Application, tras la animación de apertura.
    Function MostrarMenu() As MainMenu
        Dim menu As MainMenu = Programa.Forms.MainMenu
        menu.Show()
        Assert.True(Esperar(Function() menu.infoVer.Text <> "LCv? - PCUv?"), "La animación de apertura no terminó")
        Return menu
    End Function

    Sub PrepararJuego(version As String)
        File.WriteAllText(Path.Combine(Juego, "Lethal Company.exe"), "juego")
        File.WriteAllText(Path.Combine(Juego, "ver.txt"), version)
    End Sub

    ' Deja la carpeta del host de pruebas como estaba.
    Sub LimpiarJuego()
        For Each nombre In contentCheck.getBlacklist(1).Concat({"ver.txt", "HDLethalCompany.cfg", "PC_major.zip", "PC_minor.zip"})
            Dim ruta As String = Path.Combine(Juego, nombre)
            If Directory.Exists(ruta) Then
                Directory.Delete(ruta, True)
            ElseIf File.Exists(ruta) Then
                File.Delete(ruta)
            End If
        Next
    End Sub

    Function Raiz() As String
        Dim carpeta As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(carpeta.FullName, "stubs"))
            carpeta = carpeta.Parent
        End While
        Return carpeta.FullName
    End Function

    Function Carpeta(prefijo As String) As String
        Dim ruta As String = Path.Combine(Path.GetTempPath(), prefijo & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ruta)
        Return ruta
    End Function

    ' El servidor de stubs/ con los datos de stubs/datos en www/PCU; WebClient lo usa como proxy y confía en
    ' su certificado por XDG_CONFIG_HOME (la misma carpeta en toda la ejecución: Mono la lee una vez).
    Function IniciarServidor(www As String) As Sockets.TcpListener
        Dim datos As String = Path.Combine(Raiz(), "stubs", "datos")
        Dim pcu As String = Path.Combine(www, "PCU")
        Directory.CreateDirectory(pcu)
        For Each archivo In Directory.GetFiles(Path.Combine(datos, "PCU"))
            File.Copy(archivo, Path.Combine(pcu, Path.GetFileName(archivo)))
        Next
        ZipFile.CreateFromDirectory(Path.Combine(datos, "PC_minor"), Path.Combine(pcu, "PC_minor.zip"))
        ZipFile.CreateFromDirectory(Path.Combine(datos, "PC_major"), Path.Combine(pcu, "PC_major.zip"))
        Using zip = ZipFile.Open(Path.Combine(pcu, "PC_major.zip"), ZipArchiveMode.Update)
            zip.CreateEntry("Lethal Company.exe")
        End Using

        Dim libre As New Sockets.TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto As Integer = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & puerto)
        Dim confianza As String = Path.Combine(Path.GetTempPath(), "pcu-confianza")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", confianza)
        Return NorvoLia.Stubs.Servidor.Iniciar(puerto, www, confianza)
    End Function
End Module
