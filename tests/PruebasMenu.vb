''' <summary>
''' Runs MainMenu and its dialogs inside the test process. Each test resets the game folder and
''' settings, runs on the shared UI thread through EnHiloUI, opens the default MainMenu with
''' MostrarMenu, and then checks buttons, console text, saved settings or the background image.
''' Dialogs opened with ShowDialog are driven from AlAbrirse handlers, which run while the dialog's
''' loop is still active. Dispose restores the test settings and saves them.
''' </summary>
Public Class PruebasMenu
    Implements IDisposable

    Public Sub New()
        LimpiarJuego()
        AjustesDePrueba()
    End Sub

    ''' <summary>
    ''' Saving after AjustesDePrueba overwrites whatever Guardar or the Amber load stored, so the
    ''' next test's Reload cannot pick up this test's values.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        LimpiarJuego()
        AjustesDePrueba()
        Programa.Settings.Save()
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Sub Inicio_MuestraLosBotonesSegunElJuego(conJuego As Boolean)
        If conJuego Then
            PrepararJuego("1.2.3")
        End If
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     Assert.Equal(conJuego, menu.Trabajar.Visible)
                     Assert.Equal(conJuego, menu.Actualizar.Visible)
                     Assert.Equal(Not conJuego, menu.Instalar.Visible)
                     If conJuego Then
                         Assert.Equal("LCv1.2.3 - PCUv" & GetType(MainMenu).Assembly.GetName().Version.ToString(3), menu.infoVer.Text)
                     Else
                         Assert.Contains("NO SE HA ENCONTRADO EL JUEGO", menu.Consola.Text)
                     End If
                 End Sub)
    End Sub

    <Fact>
    Sub Inicio_AvisaSiSeEjecutaDesdeElEscritorio()
        ' Pointing XDG_DESKTOP_DIR at the game folder makes the menu see itself running from the
        ' desktop; the Finally clears the variable so later tests do not inherit it.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Juego)
        Try
            EnHiloUI(Sub() Assert.Contains("SE ESTÁ EJECUTANDO DESDE EL ESCRITORIO", MostrarMenu().Consola.Text))
        Finally
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
        End Try
    End Sub

    <Fact>
    Sub MusicaYSfx_CambianElAjusteYElTextoSinDispositivoDeAudio()
        ' Each click flips the setting and the label text, so two clicks per button return to the
        ' starting state; PlaySFX catches playback errors, so the clicks also work without an
        ' audio device.
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     menu.Musica.PerformClick()
                     Assert.False(Programa.Settings.music)
                     Assert.Equal("MÚSICA ❌", menu.Musica.Text)
                     menu.Musica.PerformClick()
                     Assert.True(Programa.Settings.music)
                     Assert.Equal("MÚSICA ✔", menu.Musica.Text)
                     menu.Btn_sfx.PerformClick()
                     Assert.False(Programa.Settings.sfx)
                     Assert.Equal("SFX ❌", menu.Btn_sfx.Text)
                     menu.Btn_sfx.PerformClick()
                     Assert.True(Programa.Settings.sfx)
                     Assert.Equal("SFX ✔", menu.Btn_sfx.Text)
                 End Sub)
    End Sub

    <Fact>
    Sub ReinstalacionForzada_BorraElJuegoYOfreceInstalar()
        ' With debug_reinstall set, loading the menu must remove the game files (UnityPlayer.dll
        ' here), clear the flag and offer Instalar instead.
        PrepararJuego("1.2.3")
        File.WriteAllText(Path.Combine(Juego, "UnityPlayer.dll"), "")
        Programa.Settings.debug_reinstall = True
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     Assert.False(File.Exists(Path.Combine(Juego, "UnityPlayer.dll")))
                     Assert.True(menu.Instalar.Visible)
                     Assert.False(Programa.Settings.debug_reinstall)
                 End Sub)
    End Sub

    ' La fila más baja con un copo blanco en el fondo del formulario, o -1.
    Private Function CopoMasBajo(fondo As Image) As Integer
        ' GetPixel runs on a copy made by New Bitmap, not on the image the form is showing.
        Dim bmp As New Bitmap(fondo)
        For y = bmp.Height - 1 To 0 Step -1
            For x = 0 To bmp.Width - 1
                ' Rows are scanned from the bottom up, so the first exact white match is the
                ' lowest flake; a frame with no white pixel at all returns -1.
                If bmp.GetPixel(x, y).ToArgb() = Color.White.ToArgb() Then
                    Return y
                End If
            Next
        Next
        Return -1
    End Function

    <Fact>
    Sub Navidad_LaNieveCaeEnElMenu()
        ' forceXmas makes the menu snow outside December, so this test does not depend on the
        ' date.
        Programa.Settings.forceXmas = True
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     Assert.True(menu.copos.Enabled)
                     Assert.Equal(Color.White, menu.Consola.ForeColor)
                     ' A condition that is never true turns Esperar into a one-second message pump
                     ' during which the snow timer draws frames.
                     Esperar(Function() False, 1)
                     Dim antes As Integer = CopoMasBajo(menu.BackgroundImage)
                     Esperar(Function() False, 1)
                     Assert.True(antes >= 0, "No hay copos en el fondo")
                     ' Flakes fall 1 to 3 pixels per frame, so after another second the lowest
                     ' white row must be further down.
                     Assert.True(CopoMasBajo(menu.BackgroundImage) > antes, "Los copos no bajan")
                 End Sub)
    End Sub

    <Fact>
    Sub NotasDePrimeraVez_SoloSeCierranAlTeclearLaFrase()
        ' While firstSetup is true, Close leaves the notes open; only typing the phrase closes
        ' them and clears the flag.
        Programa.Settings.firstSetup = True
        Programa.Settings.forceXmas = True
        EnHiloUI(Sub()
                     Dim notas As updateInfo = Programa.Forms.updateInfo
                     notas.Show()
                     ' Mono repinta los controles transparentes sobre cada frame de nieve más despacio de lo
                     ' que llegan, y DoEvents no volvería: la prueba para los copos (el generador sigue vivo).
                     notas.copos.Enabled = False
                     notas.Close()
                     Assert.True(notas.Visible)
                     notas.TextBox1.Focus()
                     ' Teclear posts one WM_CHAR per letter, so the text box applies MaxLength
                     ' just as it would to real typing.
                     Teclear(notas.TextBox1, "GRACIAS DORVIDEX; POR LA COMPAÑÍA")
                     Assert.True(Esperar(Function() notas.IsDisposed, 5), "Las notas siguen abiertas con: " & notas.TextBox1.Text)
                     Assert.False(Programa.Settings.firstSetup)
                 End Sub)
    End Sub

    <Fact>
    Sub Ajustes_MuestraYGuardaLosAjustesYLaNieveSigue()
        Programa.Settings.forceXmas = True
        EnHiloUI(Sub()
                     Dim menu = MostrarMenu()
                     Dim vistos() As Boolean = Nothing
                     Dim nieveParada As Boolean
                     ' The handler runs inside ShowDialog's loop: it records both check boxes,
                     ' then waits 0.5 s to check that the background stays the same frame while
                     ' the dialog is open, and finally ticks Reinstalar and saves.
                     AlAbrirse(Of Ajustes)(Sub(dialogo)
                                               vistos = {dialogo.ForzarNavidad.Checked, dialogo.Reinstalar.Checked}
                                               Dim frame As Image = menu.BackgroundImage
                                               nieveParada = Not Esperar(Function() menu.BackgroundImage IsNot frame, 0.5)
                                               dialogo.Reinstalar.Checked = True
                                               dialogo.Guardar.PerformClick()
                                           End Sub)
                     ' PerformClick returns only after the dialog closes, so vistos and
                     ' nieveParada are already set for the asserts below.
                     menu.AjustesButton.PerformClick()
                     Assert.Equal({True, False}, vistos)
                     Assert.True(nieveParada, "La nieve siguió con el diálogo abierto")
                     ' Reload reads what was saved, which shows that Guardar stored both values
                     ' rather than just changing them in memory.
                     Programa.Settings.Reload()
                     Assert.True(Programa.Settings.forceXmas)
                     Assert.True(Programa.Settings.debug_reinstall)
                     Dim ultimo As Image = menu.BackgroundImage
                     ' After the dialog closes, a new background frame within 2 s shows that the
                     ' snow started again.
                     Assert.True(Esperar(Function() menu.BackgroundImage IsNot ultimo, 2), "La nieve no volvió")
                 End Sub)
    End Sub

    <Fact>
    Sub Amber_SeAbrePasadoElNivel5ConLaFuenteCargada()
        ' A stage past 5 makes the menu load try to open Amber.
        Programa.Settings.amberStage = 6
        EnHiloUI(Sub()
                     Dim fuente As String = Nothing
                     AlAbrirse(Of Amber)(Sub(dialogo)
                                             fuente = dialogo.Mensaje.Font.FontFamily.Name
                                             dialogo.Cerrar.PerformClick()
                                         End Sub)
                     ' Pasado el nivel 5 se vuelve al 0 (uno entre 50): la carga del menú se repite hasta que sale.
                     Dim menu As MainMenu = Programa.Forms.MainMenu
                     ' OnLoad is invoked by reflection so that the load logic runs again on the
                     ' same form without closing and reopening it.
                     Dim cargar = GetType(Form).GetMethod("OnLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                     Assert.True(Esperar(Function()
                                             cargar.Invoke(menu, {EventArgs.Empty})
                                             Return fuente IsNot Nothing
                                         End Function), "Amber no se abrió")
                     Assert.Equal(custom_font.customFont.Families(0).Name, fuente)
                     Programa.Settings.Reload()
                     ' After Amber has been shown, the reloaded setting must read 1.
                     Assert.Equal(1, Programa.Settings.amberStage)
                 End Sub)
    End Sub
End Class
