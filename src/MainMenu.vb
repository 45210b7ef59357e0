Imports System
Imports System.Text.Encoding
Imports Convert = System.Convert
Imports System.IO.Compression
Imports System.Diagnostics
Imports System.ComponentModel

''' <summary>
''' Main window of the tool. It plays the opening animation, reads the installed game version, and
''' drives the install and update flow. Every step is reported in the Consola text box through
''' EnviarConsola. currentUpdateTypeInProgress carries the kind of update from the button handlers,
''' through the download callback, to extraction and cleanup.
''' </summary>
Public Class MainMenu


    ''' <summary>
    ''' Installed version, parsed from ver.txt in openingAnimation. It stays -1 when no version file
    ''' was read, and postAnimationRoutine then shows "?" in infoVer instead of numbers.
    ''' </summary>
    Public pc_major As Integer = -1
    Public pc_minor As Integer = -1
    Public pc_rev As Integer = -1

    ''' <summary>
    ''' Target version for the update in progress. This class only reads it, to print it and to
    ''' write ver.txt in finalizarActualizacion, which resets all three to -1 afterwards.
    ''' </summary>
    Public pc_major_new As Integer = -1
    Public pc_minor_new As Integer = -1
    Public pc_rev_new As Integer = -1

    ''' <summary>
    ''' -1 means no update is running, 0 a minor update and 1 a major update or full install. It
    ''' selects the music in Musica_Click, the zip name and blacklist in updateDownloaded, the
    ''' cleanup in GenerarError and the ver.txt format in finalizarActualizacion.
    ''' </summary>
    Private currentUpdateTypeInProgress As Integer = -1
    ''' <summary>
    ''' Full window size captured before the window is shrunk to 1x1; the opening animation grows
    ''' the window back until it reaches this size.
    ''' </summary>
    Private ogSize As Size
    ''' <summary>
    ''' One visibility flag per control, in GetAllControls order, recorded by sustituirPantallaFake
    ''' and replayed by revertirPantallaFake.
    ''' </summary>
    Private ogVisControl As List(Of Boolean)

    ''' <summary>
    ''' 0 grows the width, 1 grows the height, 2 means the animation is over and the tick handler no
    ''' longer resizes anything.
    ''' </summary>
    Private animStage As Integer = 0
    ''' <summary>
    ''' animSpeed is the number of pixels added per tick. It rises by animSpeedAdd after
    ''' animSpeedStep + 1 ticks; with 30 that is every 31st tick, so the width grows by 1 px per
    ''' tick for ticks 1 to 31, then by 2 px.
    ''' </summary>
    Private animSpeed As Single = 1.0
    Private animSpeedAdd As Integer = 1
    Private animSpeedStep As Integer = 30
    Private animSpeedStepCurrent As Integer = 0

    ''' <summary>
    ''' Created only in postAnimationRoutine. The handlers that read snow (music toggle, hover
    ''' colours, settings, content search) must therefore not run before the opening animation has
    ''' finished.
    ''' </summary>
    Private snow As snowGenerator

    Private Sub MainMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A leftover PCU_OLD.exe beside the program marks a self-update that swapped executables.
        If System.IO.File.Exists(Application.StartupPath + "/PCU_OLD.exe") Then

            ' When running as any other file name, the old copy is removed. My.Settings.Upgrade
            ' then carries the user settings over from the previous version's settings store.
            If System.IO.Path.GetFileName(Application.ExecutablePath) <> "PCU_OLD.exe" Then
                System.IO.File.Delete(Application.StartupPath + "/PCU_OLD.exe")
                My.Settings.Upgrade()
            Else
                ' Running the _OLD copy itself: the warning differs depending on whether a PCU.exe
                ' was also left in the folder.
                If System.IO.File.Exists(Application.StartupPath + "/PCU.exe") Then
                    EnviarConsola("Se ha detectado una actualización fallida o completada a medias." + vbCrLf +
                                   "¿Estás seguro que has abierto el ejecutable correcto? -> Abre el ejecutable sin la extensión _OLD.exe" + vbCrLf +
                                   "¿No se abre? -> Prueba actualizar de nuevo o puede que el autoactualizador esté fallando.", 3)
                Else
                    EnviarConsola("Se ha detectado una actualización fallida o completada a medias." + vbCrLf +
                                   "No parece que se haya descargado nada. ¿Puede que el autoactualizador haya fallado?", 3)
                End If
            End If

        End If

        'mensaje dorito
        Dim doritoOdds As Integer

        ' Each stage makes the dialog rarer. For example, at stage 2 Next(0, 1000) returns 0 to
        ' 999, so the dialog has a 1 in 1000 chance. A stage outside 0 to 5, such as 6 after a hit
        ' at stage 5, is reset to 0 with odds of 1 in 50.
        Select Case My.Settings.amberStage
            Case 0
                doritoOdds = 50
            Case 1
                doritoOdds = 100
            Case 2
                doritoOdds = 1000
            Case 3
                doritoOdds = 10000
            Case 4
                doritoOdds = 100000
            Case 5
                doritoOdds = 10000000
            Case Else
                My.Settings.amberStage = 0
                doritoOdds = 50
        End Select

        Debug.WriteLine(doritoOdds)

        Dim doritoGen As New Random()
        ' The upper bound of Random.Next is exclusive, so exactly one value in doritoOdds counts
        ' as a hit.
        Dim doritoGen_NextValue = doritoGen.Next(0, doritoOdds)

        Debug.WriteLine(doritoGen_NextValue)

        ' On a hit the stage is raised and saved before the modal dialog opens, so the next launch
        ' uses the rarer odds even if the program is closed from the dialog.
        If doritoGen_NextValue = 0 Then
            My.Settings.amberStage += 1
            My.Settings.Save()
            Amber.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' The animation starts on Shown rather than Load, so the size capture and the control snapshot
    ''' happen once the form is actually on screen.
    ''' </summary>
    Private Sub MainMenu_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call openingAnimation()

    End Sub

    Private Sub openingAnimation()

        'Musica de boot
        If My.Settings.music = True Then
            ' Background mode returns at once, so the boot sound overlaps the animation instead of
            ' blocking it.
            My.Computer.Audio.Play(My.Resources.boot, AudioPlayMode.Background)

        End If

        ' Both desktop folder paths are compared because either may be returned as the startup
        ' folder; a match only prints a warning and does not stop startup.
        If Application.StartupPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) Or
           Application.StartupPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) Then
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("ATENCIÓN")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("EL PROGRAMA SE ESTÁ EJECUTANDO DESDE EL ESCRITORIO. ¿ESTÁS SEGURO QUE ESTE ES EL LUGAR CORRECTO?")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("EL PROGRAMA DEBE DE EJECUTARSE DESDE UNA CARPETA VACÍA, ÚNICAMENTE CON LOS ARCHIVOS DEL JUEGO.")
            Consola.AppendText("--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
        End If


        ' The debug flag forces the major-update state so that GenerarError runs the full cleanup
        ' and leaves only the install button. The flag is cleared and saved at once, so it takes
        ' effect on one launch only.
        If My.Settings.debug_reinstall = True Then
            currentUpdateTypeInProgress = 1
            GenerarError()
            My.Settings.debug_reinstall = False
            My.Settings.Save()
        End If
        ' The game executable in the startup folder decides between the play/update buttons and
        ' the install button.
        If My.Computer.FileSystem.FileExists(Application.StartupPath + "/Lethal Company.exe") Then

            If My.Computer.FileSystem.FileExists(Application.StartupPath + "/ver.txt") Then

                Dim pc_verString As String = My.Computer.FileSystem.ReadAllText(Application.StartupPath + "/ver.txt")
                ' ver.txt is expected to hold "major.minor.rev", such as "1.4.2", which gives 1, 4
                ' and 2. Fewer than three parts fails on the array index, and a non-numeric part
                ' fails in Convert.ToInt32.
                Dim pc_verArray() As String = Split(pc_verString, ".")

                pc_major = Convert.ToInt32(pc_verArray(0))
                pc_minor = Convert.ToInt32(pc_verArray(1))
                pc_rev = Convert.ToInt32(pc_verArray(2))
                ' If the game exists but ver.txt does not, these lines are skipped, the buttons
                ' keep their designer visibility and the version stays -1.
                Instalar.Visible = False
                Actualizar.Visible = True
                Trabajar.Visible = True
            End If
        Else
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("NO SE HA ENCONTRADO EL JUEGO EN LA CARPETA DE EJECUCIÓN.")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("POR FAVOR, CIERRE LA APLICACIÓN, MUEVA EL EJECUTABLE A LA CARPETA DEL JUEGO Y VUELVA A ABRIR EL PROGRAMA.")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("DE LO CONTRARIO, PULSE EN <<INSTALAR JUEGO>> PARA COMENZAR LA INSTALACIÓN.")
            Consola.AppendText(Environment.NewLine)
            Consola.AppendText("-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            Consola.AppendText(Environment.NewLine)
            Instalar.Visible = True
            Actualizar.Visible = False
            Trabajar.Visible = False
        End If
        'fakes la pantalla y la dejas medio transparente para animar el opening

        ogSize = Me.Size
        ' The size is captured and the snapshot taken before the shrink, because
        ' sustituirPantallaFake sizes its bitmap from the current form Size and the animation
        ' grows back toward ogSize.
        ogVisControl = sustituirPantallaFake()

        ' From 1x1 the tick handler first grows the width, then the height.
        Me.Size = New Size(1, 1)


        'FADE IN NO FUNCIONA
        Me.Opacity = 100.0

        'EMPIEZA LA ANIM
        animController.Start()

    End Sub

    ''' <summary>
    ''' Depth-first, pre-order walk: each control is added before its children. Both screen-snapshot
    ''' methods rely on this order being the same on each call, so the control tree must not change
    ''' between them.
    ''' </summary>
    Private Function GetAllControls(ByVal container As Control) As List(Of Control)

        Dim controlList As New List(Of Control)

        For Each childControl As Control In container.Controls
            controlList.Add(childControl)

            If childControl.HasChildren Then
                controlList.AddRange(GetAllControls(childControl))
            End If
        Next

        Return controlList

    End Function

    ''' <summary>
    ''' Paints every visible control onto one black bitmap, sets it as the form background and hides
    ''' the real controls, so the resizing window shows a still image. The returned list holds True
    ''' for each control that was hidden.
    ''' </summary>
    Private Function sustituirPantallaFake() As List(Of Boolean)

        Dim retList As New List(Of Boolean)


        ' The bitmap takes the form's size at call time, which is why it is called before the
        ' window shrinks.
        Dim bmp = New Bitmap(Size.Width, Size.Height)
        Dim g = Graphics.FromImage(bmp)
        g.Clear(Color.Black)
        Dim boundsOfNewBitmap As Rectangle
        For Each c In GetAllControls(Me)
            Try
                If c.Visible Then
                    ' The target rectangle starts at the control's own Location, which is relative
                    ' to its parent, and spans the whole form size.
                    boundsOfNewBitmap = New Rectangle(c.Location, Size)
                    c.DrawToBitmap(bmp, boundsOfNewBitmap)
                    retList.Add(True)
                    ' The control is hidden after it has been drawn, so the live control does not
                    ' cover its own image during the animation.
                    c.Visible = False
                Else
                    retList.Add(False)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
        g.Dispose()
        BackgroundImage = bmp

        Return retList
    End Function

    Private Sub revertirPantallaFake(listVis As List(Of Boolean))

        ' The snapshot image is dropped first, so no stale picture stays behind the restored
        ' controls.
        BackgroundImage = Nothing

        Dim indice = 0

        For Each c In GetAllControls(Me)

            ' The index advances in Finally, so a failing lookup for one control does not shift
            ' the flags for the controls after it.
            Try
                Try
                    If listVis(indice) Then
                        c.Visible = True
                    End If

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Finally
                indice += 1
            End Try

        Next


    End Sub


    Private Sub animController_Tick(sender As Object, e As EventArgs) Handles animController.Tick

        ' Re-centring on every tick keeps the growing window centred instead of extending only to
        ' the right and downward.
        CenterToScreen()

        If animStage = 0 Then
            'Anim width
            If ogSize.Width > Me.Size.Width Then
                ' Integer plus Single gives a Single, which is converted back to Integer for Size.
                Me.Size = New Size(Size.Width + animSpeed, Me.Size.Height)
            End If

            ' Overshoot is clamped. For example, with a target of 800, a width of 790 and a speed
            ' of 15, the window reaches 805 and is then set to 800.
            If ogSize.Width <= Me.Size.Width Then
                Me.Size = New Size(ogSize.Width, Me.Size.Height)
                ' The timer stops before waitAnimation, which runs the update check and then
                ' restarts this timer in stage 1.
                animController.Stop()
                waitAnimation()
            End If
        ElseIf animStage = 1 Then
            'Anim height
            If ogSize.Height > Me.Size.Height Then
                Me.Size = New Size(Me.Size.Width, Size.Height + animSpeed)
            End If

            If ogSize.Height <= Me.Size.Height Then
                Me.Size = New Size(Me.Size.Width, ogSize.Height)
                ' After the height is reached, the timer stays stopped for good, and
                ' postAnimationRoutine restores the real controls.
                animController.Stop()
                postAnimationRoutine()
            End If
        End If

        ' The speed ramp runs after the stage work on every tick, including the final one. It is
        ' harmless there because waitAnimation resets the fields.
        If animSpeedStepCurrent = animSpeedStep Then
            animSpeed += animSpeedAdd
            animSpeedStepCurrent = 0
        Else
            animSpeedStepCurrent += 1
        End If

    End Sub

    Private Sub waitAnimation()

        ' The program update check runs between the two phases, while the window is at full width
        ' but still short.
        autoupdate6.comprobarUpdate(False)

        'Musica de hoy ha abierto
        If My.Settings.music = True Then
            My.Computer.Audio.Play(My.Resources.boot_finished, AudioPlayMode.Background)

        End If

        ' Stage 1 ramps much faster. With a step of 1 and an add of 30, the counter goes 0, 1,
        ' then resets, so the speed rises by 30 on every second tick: 1, 1, 31, 31, 61.
        animStage = 1
        animSpeed = 1.0
        animSpeedAdd = 30
        animSpeedStepCurrent = 0
        animSpeedStep = 1

        animController.Start()

    End Sub

    Private Sub postAnimationRoutine()


        ' The snow generator gets the final full window size, which is only known once the
        ' animation has ended.
        snow = New snowGenerator(Me.Width, Me.Height)

        Call revertirPantallaFake(ogVisControl)

        BackgroundImage = Nothing

        ' Stage 2 makes any later tick a no-op for resizing.
        animStage = 2

        If My.Settings.music = True Then

            ' Christmas mode is on when the generator reports the season or when the forceXmas
            ' setting is set; the same test picks colours and tracks throughout the class.
            If snow.isXmas = True Or My.Settings.forceXmas Then
                My.Computer.Audio.Play(My.Resources.xmas_mainmenu, AudioPlayMode.BackgroundLoop)
            Else
                My.Computer.Audio.Play(My.Resources.mainmenu, AudioPlayMode.BackgroundLoop)
            End If
            Musica.Text = "MÚSICA ✔"
        Else
            Musica.Text = "MÚSICA ❌"
        End If

        ' If any part is -1, no valid ver.txt was read, so infoVer shows "?" instead of a partial
        ' number.
        If pc_major = -1 Or pc_minor = -1 Or pc_rev = -1 Then
            infoVer.Text = "LCv? - PCUv" + Application.ProductVersion
        Else
            infoVer.Text = "LCv" + CType(pc_major, String) + "." + CType(pc_minor, String) + "." + CType(pc_rev, String) + " - PCUv" + Application.ProductVersion
        End If


        ' The firstSetup dialog is modal, so the snow effect and colour changes below start only
        ' after it closes.
        If My.Settings.firstSetup Then
            updateInfo.ShowDialog()
        End If


        If snow.isXmas = True Or My.Settings.forceXmas Then
            snow.startProcess()
            copos.Enabled = True

            ' Only top-level controls are recoloured, unlike the recursive GetAllControls.
            ' Controls that reject ForeColor are skipped silently.
            For Each ctrl As Control In Me.Controls
                Try
                    ctrl.ForeColor = Color.White
                Catch ex As Exception
                    'No funciona
                End Try
            Next

            'Conversor de cuadrado negro a cuadrado blanco (sustitución blanca)

            Dim pbB As Bitmap = PictureBox1.Image
            ' Every non-black pixel becomes white and pure black stays. For example, (200, 30, 10)
            ' turns white, while (0, 0, 0) is kept.
            For y = 0 To (pbB.Height - 1)
                For x = 0 To (pbB.Width - 1)
                    Dim getPix = pbB.GetPixel(x, y)
                    If getPix.R <> 0 Or getPix.G <> 0 Or getPix.B <> 0 Then
                        pbB.SetPixel(x, y, Color.White)
                    End If
                Next
            Next

            ' The edited bitmap is assigned back to the picture box after the pixel loop.
            PictureBox1.Image = pbB

        End If


    End Sub


    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click

        ' Settings are saved explicitly because End terminates the process at once, without the
        ' normal form closing events.
        My.Settings.Save()
        End

    End Sub

    Private Sub Musica_Click(sender As Object, e As EventArgs) Handles Musica.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        ' Turning music off stops any track. Turning it on picks the track from the update state:
        ' the menu theme when idle, and the update or Christmas track while
        ' currentUpdateTypeInProgress is 0 or 1.
        If My.Settings.music = True Then
            My.Computer.Audio.Stop()
            My.Settings.music = False
            Musica.Text = "MÚSICA ❌"
        Else
            If currentUpdateTypeInProgress < 0 Then
                If snow.isXmas = True Or My.Settings.forceXmas Then
                    My.Computer.Audio.Play(My.Resources.xmas_mainmenu, AudioPlayMode.BackgroundLoop)
                Else
                    My.Computer.Audio.Play(My.Resources.mainmenu, AudioPlayMode.BackgroundLoop)
                End If
            ElseIf currentUpdateTypeInProgress >= 0 Then
                If snow.isXmas = True Or My.Settings.forceXmas Then
                    My.Computer.Audio.Play(My.Resources.xmas, AudioPlayMode.BackgroundLoop)
                Else
                    My.Computer.Audio.Play(My.Resources.update, AudioPlayMode.BackgroundLoop)
                End If
            End If
            Musica.Text = "MÚSICA ✔"
            My.Settings.music = True
        End If

    End Sub

    Private Sub Trabajar_Click(sender As Object, e As EventArgs) Handles Trabajar.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        Dim ProcessName As String = "steam"
        Dim ProcessPath As String = "C:\Program Files (x86)\Steam\steam.exe"

        ' The launcher is started from a fixed install path only when no process with that name
        ' runs. The game is started right after without waiting for the launcher.
        If Process.GetProcessesByName(ProcessName).Length = 0 Then
            EnviarConsola("STEAM NO ESTÁ ABIERTO, INICIANDO . . .")
            Process.Start(ProcessPath)
        End If

        'si no puedes ir directo
        Process.Start(Application.StartupPath + "\Lethal Company.exe")
        End

    End Sub

    ''' <summary>
    ''' gravedad selects the format. 0 writes the bare line; any other value frames the message
    ''' between separator lines. 2 and 3 add a marker, -1 and -2 add a heading plus errorTexto, and
    ''' -1 also restarts the menu music. For example, ("X", 2) writes a separator, "(!) X" and a
    ''' separator.
    ''' </summary>
    Private Sub EnviarConsola(cabeza As String, Optional gravedad As Integer = 0, Optional errorTexto As String = "")

        If gravedad <> 0 Then
            Consola.AppendText("----------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            Consola.AppendText(Environment.NewLine)
        End If
        Select Case gravedad
            Case 0
                Consola.AppendText(cabeza)
                Consola.AppendText(Environment.NewLine)
            ' Level 1 writes the text unmarked but framed, which is used for headline messages.
            Case 1
                Consola.AppendText(cabeza)
                Consola.AppendText(Environment.NewLine)
            Case 2
                Consola.AppendText("(!) " + cabeza)
                Consola.AppendText(Environment.NewLine)
            Case 3
                Consola.AppendText("(⚠) " + cabeza)
                Consola.AppendText(Environment.NewLine)
            Case -1
                Consola.AppendText("(❌) SE HA PRODUCIDO UNA EXCEPCIÓN EN " + cabeza + ":")
                Consola.AppendText(Environment.NewLine)
                Consola.AppendText(errorTexto)
                Consola.AppendText(Environment.NewLine)
                If My.Settings.music = True Then
                    My.Computer.Audio.Stop()
                    My.Computer.Audio.Play(My.Resources.mainmenu, AudioPlayMode.BackgroundLoop)
                End If
            Case -2
                Consola.AppendText("(⚠) ADVERTENCIA EN " + cabeza + ":")
                Consola.AppendText(Environment.NewLine)
                Consola.AppendText(errorTexto)
                Consola.AppendText(Environment.NewLine)
            ' Unknown levels are reported in the console and the music is reset, rather than
            ' throwing.
            Case Else
                Consola.AppendText("(!!!) ERROR CRÍTICO DEL SISTEMA --- Se llamó a EnviarConsola() con un valor de gravedad igual a " + CType(gravedad, String))
                Consola.AppendText(Environment.NewLine)
                If My.Settings.music = True Then
                    My.Computer.Audio.Stop()
                    My.Computer.Audio.Play(My.Resources.mainmenu, AudioPlayMode.BackgroundLoop)
                End If
        End Select
        If gravedad <> 0 Then
            Consola.AppendText("----------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            Consola.AppendText(Environment.NewLine)
        End If


    End Sub


    Private Sub Actualizar_Click(sender As Object, e As EventArgs) Handles Actualizar.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        Consola.AppendText(Environment.NewLine)
        EnviarConsola("INICIANDO BUSQUEDA DE CONTENIDO . . .")
        Consola.AppendText(Environment.NewLine)

        ' Both buttons are hidden during the search so the game cannot be launched, and a second
        ' search cannot be started, while one is running. Every failure branch below shows them
        ' again.
        Trabajar.Visible = False
        Actualizar.Visible = False

        Dim errorInfo As String = ""

        ' As handled here, the result means: -1 the search failed, 0 nothing new, 1 a minor update
        ' and 2 a major update. errorInfo is filled by reference for the failure case.
        Dim rc As Integer = contentCheck.comprobarContenido(errorInfo)

        Select Case rc
            Case -1
                EnviarConsola("LA BUSQUEDA DE CONTENIDO", -1, errorInfo)
                Trabajar.Visible = True
                Actualizar.Visible = True
            Case 0
                EnviarConsola("LA BUSQUEDA HA CONCLUIDO SIN RESULTADOS.")
                Trabajar.Visible = True
                Actualizar.Visible = True
            Case 1
                If My.Settings.music = True Then
                    My.Computer.Audio.Stop()
                    If snow.isXmas = True Or My.Settings.forceXmas Then
                        My.Computer.Audio.Play(My.Resources.xmas, AudioPlayMode.BackgroundLoop)
                    Else
                        My.Computer.Audio.Play(My.Resources.update, AudioPlayMode.BackgroundLoop)
                    End If
                End If
                EnviarConsola("⭐ SE HAN ENCONTRADO ACTUALIZACIONES MENORES (PEQUEÑAS) ⭐", 1)
                EnviarConsola("NUEVA VERSIÓN: " + CType(pc_major_new, String) + "." + CType(pc_minor_new, String) + "." + CType(pc_rev_new, String))
                EnviarConsola("VERSIÓN ACTUAL: " + CType(pc_major, String) + "." + CType(pc_minor, String) + "." + CType(pc_rev, String))
                EnviarConsola("INICIANDO DESCARGA . . .")
                progbarFill.Visible = True
                progbarOut.Visible = True
                ' The update type is set before the download starts, because updateDownloaded
                ' reads it to choose the zip name and blacklist.
                currentUpdateTypeInProgress = 0
                rc = contentCheck.descargarActualizacion(0, errorInfo)
                EnviarConsola("DESCARGANDO DE LOS SERVIDORES DE DORVITRA (PROGRESO EN BARRA)")
                ' Only an immediate failure from the download call is handled here; the rest of
                ' the flow continues in updateDownloaded.
                If rc = -1 Then
                    EnviarConsola("LA DESCARGA DE CONTENIDO", -1, errorInfo)
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                    progbarFill.Visible = False
                    progbarOut.Visible = False
                End If

            Case 2

                If My.Settings.music = True Then
                    My.Computer.Audio.Stop()
                    If snow.isXmas = True Or My.Settings.forceXmas Then
                        My.Computer.Audio.Play(My.Resources.xmas, AudioPlayMode.BackgroundLoop)
                    Else
                        My.Computer.Audio.Play(My.Resources.update, AudioPlayMode.BackgroundLoop)
                    End If
                End If

                EnviarConsola("🌟 SE HAN ENCONTRADO ACTUALIZACIONES MAYORES (GRANDES) 🌟", 1)
                EnviarConsola("NUEVA VERSIÓN: " + CType(pc_major_new, String) + "." + CType(pc_minor_new, String) + "." + CType(pc_rev_new, String))
                EnviarConsola("VERSIÓN ACTUAL: " + CType(pc_major, String) + "." + CType(pc_minor, String) + "." + CType(pc_rev, String))
                EnviarConsola("(⚠) EL JUEGO SE REINSTALARÁ A CONTINUACIÓN PARA APLICAR LA ACTUALIZACIÓN")
                EnviarConsola("INICIANDO DESCARGA . . .")
                progbarFill.Visible = True
                progbarOut.Visible = True
                ' A major update is type 1, so a later failure cleans up with the major blacklist
                ' and offers the install button.
                currentUpdateTypeInProgress = 1
                rc = contentCheck.descargarActualizacion(1, errorInfo)
                EnviarConsola("DESCARGANDO DE LOS SERVIDORES DE DORVITRA (PROGRESO EN BARRA)")
                If rc = -1 Then
                    EnviarConsola("LA DESCARGA DE CONTENIDO", -1, errorInfo)
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                    progbarFill.Visible = False
                    progbarOut.Visible = False
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Maps 0 to 100 onto a 500 px bar. For example, 37 gives 500 * 37 / 100.0 = 185 px. The
    ''' console is rewritten only when the width actually changes.
    ''' </summary>
    Public Sub updateProgbar(prog As Integer)

        Dim newSize As New Size(500 * prog / 100.0, progbarFill.Size.Height)

        If newSize <> progbarFill.Size Then
            progbarFill.Size = newSize

            ' The last two lines are dropped: the empty trailing line after the final newline, and
            ' the previous progress line. The re-append then replaces that line instead of
            ' stacking a new "DESCARGANDO..." line on each update.
            Dim lineas = Consola.Lines.ToList()
            If lineas.Count > 1 Then
                lineas.RemoveAt(lineas.Count - 1)
                lineas.RemoveAt(lineas.Count - 1)
                Consola.Lines = lineas.ToArray()
                Consola.Refresh()
            End If

            EnviarConsola("")
            EnviarConsola("DESCARGANDO... (" + CType(prog, String) + "%)")

        End If

    End Sub

    ''' <summary>
    ''' Continues an update once the package is reported downloaded. It protects the user's config
    ''' files, deletes the listed old entries and starts extraction on the background worker. When
    ''' resultado is False it reports errorInfo and restores the buttons for the current update
    ''' type.
    ''' </summary>
    Public Sub updateDownloaded(resultado As Boolean, Optional ByRef errorInfo As String = "El asincrónico no aportó información")
        ' Passing 1 shrinks the fill to 5 px and rewrites the progress line, which marks the end
        ' of the download phase on screen.
        updateProgbar(1)

        If resultado = True Then
            EnviarConsola("DESCARGA REALIZADA CORRECTAMENTE")

            Dim destZip As String
            Dim destZipExtract As String = Application.StartupPath

            Dim lBlackErrorText As String = ""

            EnviarConsola("COMPROBANDO SI HAY QUE PROTEGER ALGÚN ARCHIVO . . .")
            'archivos a gestionar: HDLethalCompany.cfg y Zaggy1024.OpenBodyCams.cfg y Rozebud.FovAdjust.cfg
            If System.IO.File.Exists(Application.StartupPath + "/BepInEx/config/HDLethalCompany.cfg") Then
                EnviarConsola("Protegiendo /BepInEx/config/HDLethalCompany.cfg ...")
                System.IO.File.Copy(Application.StartupPath + "/BepInEx/config/HDLethalCompany.cfg", Application.StartupPath + "/HDLethalCompany.cfg", True)
            End If
            If System.IO.File.Exists(Application.StartupPath + "/BepInEx/config/Zaggy1024.OpenBodyCams.cfg") Then
                EnviarConsola("Protegiendo /BepInEx/config/Zaggy1024.OpenBodyCams.cfg ...")
                System.IO.File.Copy(Application.StartupPath + "/BepInEx/config/Zaggy1024.OpenBodyCams.cfg", Application.StartupPath + "/Zaggy1024.OpenBodyCams.cfg", True)
            End If
            If System.IO.File.Exists(Application.StartupPath + "/BepInEx/config/Rozebud.FovAdjust.cfg") Then
                EnviarConsola("Protegiendo /BepInEx/config/Rozebud.FovAdjust.cfg ...")
                System.IO.File.Copy(Application.StartupPath + "/BepInEx/config/Rozebud.FovAdjust.cfg", Application.StartupPath + "/Rozebud.FovAdjust.cfg", True)
            End If

            EnviarConsola("PREPARANDO PARA ELIMINAR ARCHIVOS . . .")

            EnviarConsola("OBTENIENDO LISTAS DE ELIMINACIÓN DEL SERVIDOR . . .")

            Dim blacklist() As String

            ' The update type decides both the zip file name and which blacklist is requested. A
            ' major update that fails here runs the full cleanup, while a minor one only restores
            ' the buttons.
            If currentUpdateTypeInProgress = 0 Then
                destZip = Application.StartupPath + "\PC_minor.zip"
                blacklist = contentCheck.getBlacklist(0, lBlackErrorText)
                If lBlackErrorText <> "" Then
                    EnviarConsola("LA DESCARGA DE LISTA NEGRA (MINOR)", -1, lBlackErrorText)
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                    progbarFill.Visible = False
                    progbarOut.Visible = False
                    Exit Sub
                End If
            ElseIf currentUpdateTypeInProgress = 1 Then
                destZip = Application.StartupPath + "\PC_major.zip"
                blacklist = contentCheck.getBlacklist(1, lBlackErrorText)
                If lBlackErrorText <> "" Then
                    EnviarConsola("LA DESCARGA DE LISTA NEGRA (MAJOR)", -1, lBlackErrorText)
                    GenerarError()
                    Exit Sub
                End If
            Else
                ' Any other type value stops here, before any file is touched.
                EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
                Exit Sub
            End If

            EnviarConsola("COMPROBANDO LISTAS DE ELIMINACIÓN LOCALMENTE . . .")

            Try
                ' The whole list is validated before anything is deleted, so one bad entry aborts
                ' the step with nothing removed.
                For Each del In blacklist

                    ' Entries must be bare names with no separator and must resolve inside the
                    ' startup folder, so only top-level files or folders of the game can be
                    ' listed.
                    If del.Contains("/") Or del.Contains("\") Or Not rutaDentroDeJuego(del) Then
                        Throw New ArgumentException("Se encontró un carácter ilegal en la cadena del elemento " + del + " (exploit)")
                    End If

                Next
            Catch ex As Exception
                EnviarConsola("LA COMPROBACIÓN LOCAL DE ERRORES DE LISTA DE ELIMINACIÓN", -2, ex.Message + " " + ex.Source + " " + ex.StackTrace)
                progbarFill.Visible = False
                progbarOut.Visible = False
                If currentUpdateTypeInProgress = 0 Then
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                ElseIf currentUpdateTypeInProgress = 1 Then
                    Instalar.Visible = True
                Else
                    EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
                    Exit Sub
                End If
                Exit Sub
            End Try

            EnviarConsola("LISTAS DE ELIMINACIÓN CORRECTAS. PREPARANDO PARA ELIMINAR ARCHIVOS . . .")

            Try
                For Each del In blacklist
                    EnviarConsola("ELIMINANDO " + del + " ...")
                    If My.Computer.FileSystem.FileExists(Application.StartupPath + "/" + del) Then
                        ' Deleted items go to the recycle bin rather than being removed
                        ' permanently, and a cancel in the shell dialog throws, which lands in the
                        ' catch below.
                        My.Computer.FileSystem.DeleteFile(Application.StartupPath + "/" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                    End If
                    ' Each entry is checked both as a file and as a folder, so one list can name
                    ' either.
                    If My.Computer.FileSystem.DirectoryExists(Application.StartupPath + "\" + del) Then
                        My.Computer.FileSystem.DeleteDirectory(Application.StartupPath + "\" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                    End If
                Next
            Catch ex As Exception
                EnviarConsola("LA ELIMINACIÓN DE ARCHIVOS ANTIGUOS", -1, ex.Message + " " + ex.Source + " " + ex.StackTrace)
                progbarFill.Visible = False
                progbarOut.Visible = False
                If currentUpdateTypeInProgress = 0 Then
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                ElseIf currentUpdateTypeInProgress = 1 Then
                    Instalar.Visible = True
                Else
                    EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
                    Exit Sub
                End If
                Exit Sub
            End Try

            EnviarConsola("PREPARANDO PARA EXTRAER ACTUALIZACIÓN . . .")

            Try
                ' The argument list order must match zipExtract_DoWork: zip path, destination
                ' folder, then the encoding used for entry names.
                Dim zipExtractParams As List(Of Object) = New List(Of Object)()
                zipExtractParams.Add(destZip)
                zipExtractParams.Add(destZipExtract)
                zipExtractParams.Add(UTF8)
                EnviarConsola("DESCOMPRIMIENDO ACTUALIZACIÓN . . .")
                ' The listed entries are deleted before extraction because this
                ' ZipFile.ExtractToDirectory overload throws an IOException when a file it
                ' extracts already exists.
                zipExtract.RunWorkerAsync(zipExtractParams)

            Catch ex As Exception
                Dim messages As String = ex.Message + " " + ex.Source + " " + ex.StackTrace
                EnviarConsola("LA EXTRACCIÓN DE DATOS (PREPARACIÓN)", -2, messages)
                progbarFill.Visible = False
                progbarOut.Visible = False
                If currentUpdateTypeInProgress = 0 Then
                    Trabajar.Visible = True
                    Actualizar.Visible = True
                ElseIf currentUpdateTypeInProgress = 1 Then
                    Instalar.Visible = True
                Else
                    EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
                    Exit Sub
                End If
            End Try

        Else
            ' Download failure: the user gets back the buttons for the type that was running, the
            ' play and update buttons for minor, or the install button for major.
            EnviarConsola("LA DESCARGA DE CONTENIDO (ASINCRÓNICA)", -1, errorInfo)
            progbarFill.Visible = False
            progbarOut.Visible = False
            If currentUpdateTypeInProgress = 0 Then
                Trabajar.Visible = True
                Actualizar.Visible = True
            ElseIf currentUpdateTypeInProgress = 1 Then
                Instalar.Visible = True
            Else
                EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls. Any exception is stored in e.Result
    ''' instead of propagating, and the zip is deleted only after a successful extraction.
    ''' </summary>
    Private Sub zipExtract_DoWork(sender As Object, e As DoWorkEventArgs) Handles zipExtract.DoWork
        Try
            Dim zipParams As List(Of Object) = e.Argument
            ZipFile.ExtractToDirectory(zipParams(0), zipParams(1), zipParams(2))
            My.Computer.FileSystem.DeleteFile(zipParams(0))
        Catch ex As Exception
            e.Result = ex
        End Try
    End Sub

    Private Sub zipExtract_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles zipExtract.RunWorkerCompleted

        ' A Nothing result means DoWork finished without an exception.
        If e.Result IsNot Nothing AndAlso TypeOf e.Result Is Exception Then
            Dim ex As Exception = CType(e.Result, Exception)
            Dim exMessage = ex.Message + " " + ex.Source + " " + ex.StackTrace
            EnviarConsola("LA EXTRACCIÓN DE DATOS (BACKGROUNDWORKER_RUNWORKER)", -1, exMessage)
            ' An extraction failure undoes the partial update through GenerarError, which uses the
            ' blacklist for the current type.
            GenerarError()

        Else
            EnviarConsola("ACTUALIZACIÓN INSTALADA. FINALIZANDO . . .")

            Call finalizarActualizacion()

        End If

    End Sub

    Private Sub finalizarActualizacion()


        progbarFill.Visible = False
        progbarOut.Visible = False

        ' A minor update writes the exact new version. A major one writes only the major number,
        ' such as "5.0.0" for a new major of 5, whatever the minor and revision parts were. The
        ' pending values then go back to -1.
        If currentUpdateTypeInProgress = 0 Then
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/ver.txt", CType(pc_major_new, String) + "." + CType(pc_minor_new, String) + "." + CType(pc_rev_new, String), False)
            pc_major = pc_major_new
            pc_minor = pc_minor_new
            pc_rev = pc_rev_new
            pc_major_new = -1
            pc_minor_new = -1
            pc_rev_new = -1
        Else
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/ver.txt", CType(pc_major_new, String) + ".0.0", False)
            pc_major = pc_major_new
            pc_minor = 0
            pc_rev = 0
            pc_major_new = -1
            pc_minor_new = -1
            pc_rev_new = -1
        End If

        ' Copies the protected config files back over whatever the extracted package placed in the
        ' config folder.
        EnviarConsola("COMPROBANDO SI HAY QUE RECUPERAR ALGÚN ARCHIVO . . .")
        'archivos a recuperar: HDLethalCompany.cfg y Zaggy1024.OpenBodyCams.cfg y Rozebud.FovAdjust.cfg
        If System.IO.File.Exists(Application.StartupPath + "/HDLethalCompany.cfg") Then
            EnviarConsola("Recuperando HDLethalCompany.cfg ...")
            System.IO.File.Copy(Application.StartupPath + "/HDLethalCompany.cfg", Application.StartupPath + "/BepInEx/config/HDLethalCompany.cfg", True)
        End If
        If System.IO.File.Exists(Application.StartupPath + "/Zaggy1024.OpenBodyCams.cfg") Then
            EnviarConsola("Recuperando Zaggy1024.OpenBodyCams.cfg ...")
            System.IO.File.Copy(Application.StartupPath + "/Zaggy1024.OpenBodyCams.cfg", Application.StartupPath + "/BepInEx/config/Zaggy1024.OpenBodyCams.cfg", True)
        End If
        If System.IO.File.Exists(Application.StartupPath + "/Rozebud.FovAdjust.cfg") Then
            EnviarConsola("Recuperando Rozebud.FovAdjust.cfg ...")
            System.IO.File.Copy(Application.StartupPath + "/Rozebud.FovAdjust.cfg", Application.StartupPath + "/BepInEx/config/Rozebud.FovAdjust.cfg", True)
        End If

        ' This config file is not restored but removed outright after each update.
        If System.IO.File.Exists(Application.StartupPath + "/BepInEx/config/cryptoc1.lethalcompany.doom.cfg") Then
            EnviarConsola("PARCHEANDO DOOM ...")
            System.IO.File.Delete(Application.StartupPath + "/BepInEx/config/cryptoc1.lethalcompany.doom.cfg")
        End If


        'Musica de hoy ha abierto
        If My.Settings.music = True Then
            My.Computer.Audio.Stop()
            My.Computer.Audio.Play(My.Resources.mainmenu, AudioPlayMode.BackgroundLoop)

        End If

        EnviarConsola("(✔) LA ACTUALIZACIÓN SE HA COMPLETADO CORRECTAMENTE", 1)
        EnviarConsola("AHORA, VUELVA AL TRABAJO. LLEGUE A LA CUOTA.")
        Trabajar.Visible = True
        Actualizar.Visible = True
        ' The state is reset before the click is simulated, so the new search starts from idle and
        ' can chain straight into a further update. Actualizar must be visible first, because
        ' PerformClick does nothing on a control that cannot be selected.
        currentUpdateTypeInProgress = -1
        'Retrigger
        Actualizar.PerformClick()


    End Sub

    ''' <summary>
    ''' Full install from an empty folder: only a major result (2) can proceed. A failed search, no
    ''' result or a minor-only result are all shown as errors, and the install button comes back.
    ''' </summary>
    Private Sub Instalar_Click(sender As Object, e As EventArgs) Handles Instalar.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        Instalar.Visible = False

        Consola.AppendText(Environment.NewLine)
        EnviarConsola("CONECTANDO CON SERVIDORES DE DORVITRA . . .")
        Consola.AppendText(Environment.NewLine)

        Trabajar.Visible = False
        Actualizar.Visible = False

        Dim errorInfo As String = ""

        Dim rc As Integer = contentCheck.comprobarContenido(errorInfo)

        Select Case rc
            Case -1
                EnviarConsola("LA BUSQUEDA DE CONTENIDO", -1, errorInfo)
                Instalar.Visible = True
            Case 0
                EnviarConsola("LA BUSQUEDA DE CONTENIDO", -1, "LA BUSQUEDA HA CONCLUIDO SIN RESULTADOS.")
                Instalar.Visible = True
            Case 1
                EnviarConsola("LA BUSQUEDA DE CONTENIDO", -1, "SE HAN ENCONTRADO ACTUALIZACIONES MENORES (PEQUEÑAS), PERO NO MAYORES (GRANDES). IMPOSIBLE CONTINUAR.")
                Instalar.Visible = True
            Case 2
                EnviarConsola("SE HAN ENCONTRADO LOS DATOS NECESARIOS.")
                EnviarConsola("NUEVA VERSIÓN: " + CType(pc_major_new, String) + "." + CType(pc_minor_new, String) + "." + CType(pc_rev_new, String))
                EnviarConsola("(⚠) EL JUEGO SE INSTALARÁ A CONTINUACIÓN")
                EnviarConsola("INICIANDO DESCARGA . . .")
                progbarFill.Visible = True
                progbarOut.Visible = True
                ' An install is treated as a major update, so ver.txt is written as "major.0.0"
                ' when it finishes and a failure is cleaned up with the major blacklist.
                currentUpdateTypeInProgress = 1
                rc = contentCheck.descargarActualizacion(1, errorInfo)
                EnviarConsola("DESCARGANDO DE LOS SERVIDORES DE DORVITRA (PROGRESO EN BARRA)")
                If rc = -1 Then
                    EnviarConsola("LA DESCARGA DE CONTENIDO", -1, errorInfo)
                    ' A failure to start the download runs the full major cleanup right away.
                    GenerarError()
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Removes what a failed update left behind, using the blacklist for the current type, then
    ''' resets the buttons and deletes any downloaded zip. If the blacklist cannot be fetched, or
    ''' the type is neither 0 nor 1, it returns early and leaves the zips.
    ''' </summary>
    Private Sub GenerarError()


        If currentUpdateTypeInProgress = 1 Then

            EnviarConsola("ELIMINANDO RESIDUOS DE ACTUALIZACIÓN FALLIDA . . .")

            Dim lBlackErrorText As String = ""
            Dim blacklist() As String

            blacklist = contentCheck.getBlacklist(1, lBlackErrorText)
            If lBlackErrorText <> "" Then
                EnviarConsola("OBTENCIÓN DE LISTA DE ELIMINACIÓN (RESIDUO)", -1, lBlackErrorText)
                EnviarConsola("ELIMINACIÓN DE RESIDUOS FRACASADO, ESTAMOS BASTANTE JODIDOS SINCERAMENTE.")
                EnviarConsola("SE RECOMIENDA ENCARECIDAMENTE VOLVER A DESCARGAR TODO DE CERO", 1)
                Exit Sub
            End If

            ' Unlike the check in updateDownloaded, entries outside the game folder are skipped
            ' silently here instead of aborting, so the rest of the list is still cleaned.
            For Each del In blacklist
                If Not rutaDentroDeJuego(del) Then
                    Continue For
                End If
                If My.Computer.FileSystem.FileExists(Application.StartupPath + "/" + del) Then
                    My.Computer.FileSystem.DeleteFile(Application.StartupPath + "/" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                End If
                If My.Computer.FileSystem.DirectoryExists(Application.StartupPath + "/" + del) Then
                    My.Computer.FileSystem.DeleteDirectory(Application.StartupPath + "/" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                End If
            Next

            ' After a major failure the game is considered not installed, so only the install
            ' button is offered.
            Trabajar.Visible = False
            Actualizar.Visible = False
            progbarFill.Visible = False
            progbarOut.Visible = False
            Instalar.Visible = True

        ElseIf currentUpdateTypeInProgress = 0 Then

            EnviarConsola("ELIMINANDO RESIDUOS DE ACTUALIZACIÓN FALLIDA . . .")

            Dim lBlackErrorText As String = ""
            Dim blacklist() As String

            blacklist = contentCheck.getBlacklist(0, lBlackErrorText)
            If lBlackErrorText <> "" Then
                EnviarConsola("OBTENCIÓN DE LISTA DE ELIMINACIÓN (RESIDUO)", -1, lBlackErrorText)
                EnviarConsola("ELIMINACIÓN DE RESIDUOS FRACASADO, ESTAMOS BASTANTE JODIDOS SINCERAMENTE.")
                EnviarConsola("SE RECOMIENDA ENCARECIDAMENTE VOLVER A DESCARGAR TODO DE CERO", 1)
                Exit Sub
            End If

            For Each del In blacklist
                If Not rutaDentroDeJuego(del) Then
                    Continue For
                End If
                If My.Computer.FileSystem.FileExists(Application.StartupPath + "/" + del) Then
                    My.Computer.FileSystem.DeleteFile(Application.StartupPath + "/" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                End If
                If My.Computer.FileSystem.DirectoryExists(Application.StartupPath + "/" + del) Then
                    My.Computer.FileSystem.DeleteDirectory(Application.StartupPath + "/" + del, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                End If
            Next

            ' After a minor failure the previous installation is kept, so play and update stay
            ' available.
            Trabajar.Visible = True
            Actualizar.Visible = True
            progbarFill.Visible = False
            progbarOut.Visible = False
            Instalar.Visible = False

        Else
            EnviarConsola("(!!!) ERROR CRÍTICO DEL SISTEMA --- currentUpdateTypeInProgress fue " + CType(currentUpdateTypeInProgress, String))
            Exit Sub
        End If

        ' Both zip names are checked whatever the update type, so a leftover from either kind is
        ' removed.
        If System.IO.File.Exists(Application.StartupPath + "/PC_major.zip") Then
            System.IO.File.Delete(Application.StartupPath + "/PC_major.zip")
        End If
        If System.IO.File.Exists(Application.StartupPath + "/PC_minor.zip") Then
            System.IO.File.Delete(Application.StartupPath + "/PC_minor.zip")
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when del resolves strictly inside the startup folder. With a startup
    ''' folder of C:\G, "..\x" gives C:\x and fails, while "" gives C:\G\, which only equals the
    ''' base and fails. A path that GetFullPath rejects also returns False.
    ''' </summary>
    Private Function rutaDentroDeJuego(del As String) As Boolean
        ' The base ends in exactly one separator, so a sibling folder such as C:\Game2 cannot pass
        ' a prefix test against C:\Game.
        Dim basePath As String = System.IO.Path.GetFullPath(Application.StartupPath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar
        Dim fullPath As String
        Try
            fullPath = System.IO.Path.GetFullPath(Application.StartupPath + "/" + del)
        Catch ex As Exception
            Return False
        End Try
        ' The comparison ignores case, as Windows paths do.
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
    End Function

    Private Sub Consola_TextChanged(sender As Object, e As EventArgs) Handles Consola.TextChanged
        ' AppendText leaves the caret at the end, so each change scrolls the console to the newest
        ' line.
        Consola.ScrollToCaret()
    End Sub

    Private Sub Btn_sfx_Click(sender As Object, e As EventArgs) Handles Btn_sfx.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        ' When sound effects are turned on, the click sound plays a second time after the setting
        ' changes, as an audible confirmation.
        If My.Settings.sfx = True Then
            My.Settings.sfx = False
            Btn_sfx.Text = "SFX ❌"
        Else
            Btn_sfx.Text = "SFX ✔"
            My.Settings.sfx = True
            sfx.PlaySFX(My.Resources.btn_sel)
        End If

    End Sub


    Private Sub AjustesButton_Click(sender As Object, e As EventArgs) Handles AjustesButton.Click

        sfx.PlaySFX(My.Resources.btn_sel)

        Dim formAjustes As New Ajustes
        ' The snow effect pauses while the modal settings window is open and resumes after the
        ' form is disposed.
        snow.stopProcess()
        formAjustes.ShowDialog()

        formAjustes.Dispose()

        snow.startProcess()

    End Sub

    Private Sub Control_MouseEnter(sender As Object, e As EventArgs) Handles AjustesButton.MouseEnter, Trabajar.MouseEnter, Actualizar.MouseEnter, Instalar.MouseEnter, Salir.MouseEnter, Musica.MouseEnter, Btn_sfx.MouseEnter

        ' Every wired control must be a Button, because DirectCast throws for any other type.
        sfx.PlaySFX(My.Resources.btn_hov)

        Dim btn As Button
        btn = DirectCast(sender, Button)
        ' The hover colour follows the theme: sky blue in Christmas mode, gold otherwise.
        If snow.isXmas = True Or My.Settings.forceXmas Then
            btn.ForeColor = Color.DeepSkyBlue
        Else
            btn.ForeColor = Color.Gold
        End If

    End Sub

    Private Sub Control_MouseLeave(sender As Object, e As EventArgs) Handles AjustesButton.MouseLeave, Trabajar.MouseLeave, Actualizar.MouseLeave, Instalar.MouseLeave, Salir.MouseLeave, Musica.MouseLeave, Btn_sfx.MouseLeave

        Dim btn As Button
        btn = DirectCast(sender, Button)
        ' The leave colour restores the theme's resting text colour: white in Christmas mode,
        ' orange-red otherwise.
        If snow.isXmas = True Or My.Settings.forceXmas Then
            btn.ForeColor = Color.White
        Else
            btn.ForeColor = Color.OrangeRed
        End If

    End Sub

    Private Sub copos_Tick(sender As Object, e As EventArgs) Handles copos.Tick

        ' Each tick first shows the generator's most recent frame, then rolls for new flakes and
        ' asks for the next frame.
        Me.BackgroundImage = snow.getLastFrame()

        snow.rollSnowChance()
        snow.requestFrame()

    End Sub

End Class
