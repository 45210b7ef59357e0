Imports System.Net

Public Class PruebasActualizacion
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own www folder and its own
    ''' server copy of stubs/datos.
    ''' </summary>
    Private ReadOnly www As String = Carpeta("pcu-www-")
    Private ReadOnly servidor As Sockets.TcpListener = IniciarServidor(www)

    ''' <summary>
    ''' Clearing the game folder first means leftovers from an earlier test cannot change which
    ''' buttons or packages apply.
    ''' </summary>
    Public Sub New()
        LimpiarJuego()
        AjustesDePrueba()
    End Sub

    ''' <summary>
    ''' Stopping the server before deleting www means no request can arrive while its files are
    ''' being removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        servidor.Stop()
        Directory.Delete(www, True)
        LimpiarJuego()
    End Sub

    Private Function LeerJuego(ParamArray ruta() As String) As String
        Return File.ReadAllText(Path.Combine({Juego}.Concat(ruta).ToArray()))
    End Function

    <Fact>
    Sub Actualizar_AplicaLaMenorYConservaLaConfiguracion()
        PrepararJuego("1.0.0")
        Directory.CreateDirectory(Path.Combine(Juego, "BepInEx", "config"))
        File.WriteAllText(Path.Combine(Juego, "BepInEx", "config", "HDLethalCompany.cfg"), "mío")
        File.WriteAllText(Path.Combine(Juego, "mods.yml"), "viejo")
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     menu.Actualizar.PerformClick()
                     ' Esperar pumps messages, so the WebClient callbacks that return to this
                     ' thread can run until the final console line appears.
                     Assert.True(Esperar(Function() menu.Consola.Text.Contains("LA BUSQUEDA HA CONCLUIDO SIN RESULTADOS")), menu.Consola.Text)
                     Assert.Contains("SE HAN ENCONTRADO ACTUALIZACIONES MENORES", menu.Consola.Text)
                     Assert.Equal("1.2.3", LeerJuego("ver.txt"))
                     Assert.Equal(File.ReadAllText(Path.Combine(Raiz(), "stubs", "datos", "PC_minor", "mods.yml")), LeerJuego("mods.yml"))
                     Assert.Equal("mío", LeerJuego("BepInEx", "config", "HDLethalCompany.cfg"))
                     Assert.True(menu.Trabajar.Visible And menu.Actualizar.Visible)
                 End Sub)
    End Sub

    <Fact>
    Sub Instalar_InstalaElPaqueteMayorYLuegoLaMenor()
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     menu.Instalar.PerformClick()
                     Assert.True(Esperar(Function() menu.Consola.Text.Contains("LA BUSQUEDA HA CONCLUIDO SIN RESULTADOS")), menu.Consola.Text)
                     Assert.Contains("SE HAN ENCONTRADO LOS DATOS NECESARIOS", menu.Consola.Text)
                     Assert.True(File.Exists(Path.Combine(Juego, "Lethal Company.exe")))
                     Assert.True(File.Exists(Path.Combine(Juego, "doorstop_config.ini")))
                     Assert.Equal("1.2.3", LeerJuego("ver.txt"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Each row chooses a failure: a stopped server or a missing content_ver.txt fails during the
    ''' content search, while a missing PC_minor.zip fails in the asynchronous download.
    ''' </summary>
    <Theory>
    <InlineData("", "LA BUSQUEDA DE CONTENIDO")>
    <InlineData("content_ver.txt", "LA BUSQUEDA DE CONTENIDO")>
    <InlineData("PC_minor.zip", "LA DESCARGA DE CONTENIDO (ASINCRÓNICA)")>
    Sub Actualizar_ConErrorLoMuestraYDevuelveLosBotones(falta As String, fase As String)
        ' Sin nombre de archivo, el servidor no está; con él, ese archivo da 404
        If falta = "" Then
            servidor.Stop()
        Else
            File.Delete(Path.Combine(www, "PCU", falta))
        End If
        PrepararJuego("1.0.0")
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     menu.Actualizar.PerformClick()
                     ' Actualizar showing again marks the end of the failed run; in every case
                     ' ver.txt must still read 1.0.0.
                     Assert.True(Esperar(Function() menu.Actualizar.Visible))
                     Assert.Contains("(❌) SE HA PRODUCIDO UNA EXCEPCIÓN EN " & fase, menu.Consola.Text)
                     Assert.True(menu.Trabajar.Visible)
                     Assert.Equal("1.0.0", LeerJuego("ver.txt"))
                 End Sub)
    End Sub
End Class
