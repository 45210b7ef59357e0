Imports System.Net

Module contentCheck
    ''' <summary>
    ''' The caller's installed version in MainMenu.pc_major, pc_minor and pc_rev must already be
    ''' set. The downloaded version is written into the MainMenu *_new fields on every successful
    ''' parse, even when no update is found.
    ''' </summary>
    Function comprobarContenido(Optional ByRef errorInfo As String = "") As Integer
        ' COMPROBAR ACTUALIZACIÓN DE CONTENIDO PARA COMPATIBILIDAD
        ' Resultado estándar: -1 = Error de conexión: errorInfo's just been changed.
        '                      0 = OK
        '                      1 = Actualización encontrada: Menor.
        '                      2 = Actualización encontrada: Mayor.
        Try
            Dim dlClient As New WebClient
            ' The whole response body is taken as the version text. The checks below look for the
            ' substrings "404" and "403" anywhere in that text.
            Dim verPC As String = dlClient.DownloadString("https://updates.example/PCU/content_ver.txt")
            If Not verPC.Contains("404") And Not verPC.Contains("403") Then
                'Si no se ha devuelto 404 ni 403, el servidor ha respondido y la página existe.
                ' Separación en componentes de versión
                Dim strComps() As String = Split(verPC, ".")

                ' The text must hold at least three dot-separated integers. Fewer parts or a
                ' non-numeric part throws, and the Catch turns that into -1. Any parts after the
                ' third are ignored.
                MainMenu.pc_major_new = Convert.ToInt32(strComps(0))
                MainMenu.pc_minor_new = Convert.ToInt32(strComps(1))
                MainMenu.pc_rev_new = Convert.ToInt32(strComps(2))
                ' Comprobación de actualización Mayor o Menor disponible.
                If MainMenu.pc_major_new > MainMenu.pc_major Then
                    ' The major number alone decides here. For example, 3.0.0 against 2.9.9
                    ' returns 2 whatever the minor and revision are.
                    Return 2 ' Actualización Mayor
                ElseIf MainMenu.pc_major_new = MainMenu.pc_major And (MainMenu.pc_minor_new > MainMenu.pc_minor Or (MainMenu.pc_minor_new = MainMenu.pc_minor And MainMenu.pc_rev_new > MainMenu.pc_rev)) Then
                    ' Minor is compared before revision. Against an installed 2.0.5, the version
                    ' 2.1.0 returns 1 from the minor check, 2.0.6 returns 1 from the revision
                    ' check, and 2.0.5 falls through to 0.
                    Return 1 ' Actualización Menor
                End If
            Else
                ' Error
                If verPC.Contains("404") Then
                    ' If both substrings appear, the 403 message below overwrites this one.
                    errorInfo = "La dirección establecida como repositorio a devuelto 404."
                End If
                If verPC.Contains("403") Then
                    errorInfo = "La dirección establecida como repositorio a devuelto 403."
                End If
                ' Returns -1 only after errorInfo has been set from the matched status substring.
                Return -1
            End If
        Catch ex As Exception
            ' Connection failures, parse failures and missing version parts all end here with the
            ' same -1 code.
            errorInfo = ex.Message & " " & ex.Source & " " & ex.StackTrace
            Return -1
        End Try
        ' Reached when the published version is equal to or older than the installed one.
        Return 0


    End Function

    ''' <summary>
    ''' tipo 0 downloads the minor package and 1 the major one. This is not the 1 and 2 numbering
    ''' that comprobarContenido returns, so callers must map those results. The return value reports
    ''' only whether the download was started.
    ''' </summary>
    Public Function descargarActualizacion(ByVal tipo As Integer, Optional ByRef errorInfo As String = "") As Integer
        Try
            Dim pcUrl As String = ""
            Dim pcZip As String = ""
            If tipo = 0 Then
                pcUrl = "https://updates.example/PCU/PC_minor.zip"
                pcZip = Application.StartupPath & "/PC_minor.zip"
            ElseIf tipo = 1 Then
                pcUrl = "https://updates.example/PCU/PC_major.zip"
                pcZip = Application.StartupPath & "/PC_major.zip"
            Else
                errorInfo = "Parámetro de entrada 'tipo' fuera de lo esperado"
                Return -1
            End If

            ' A leftover zip from an earlier run is removed first, so the file at that path can
            ' only come from this download.
            If My.Computer.FileSystem.FileExists(pcZip) Then
                My.Computer.FileSystem.DeleteFile(pcZip)
            End If
            'Descargar archivos desde Internet
            Dim myWebClient As New WebClient
            'Subscribir a la Actualización de Progreso
            AddHandler myWebClient.DownloadProgressChanged, Sub(s, e) MainMenu.updateProgbar(e.ProgressPercentage)
            ' This runs after the function has already returned 0. Success or failure is therefore
            ' reported only through MainMenu.updateDownloaded, and the client is disposed here
            ' rather than in the caller.
            AddHandler myWebClient.DownloadFileCompleted, Sub(s, e)
                                                              myWebClient.Dispose()
                                                              If e.Error IsNot Nothing Then
                                                                  MainMenu.updateDownloaded(False, e.Error.Message & " " & e.Error.Source & " " & e.Error.StackTrace)
                                                              ElseIf e.Cancelled Then
                                                                  MainMenu.updateDownloaded(False, "Descarga cancelada.")
                                                              Else
                                                                  MainMenu.updateDownloaded(True, "El asincrónico no aportó información")
                                                              End If
                                                          End Sub

            ' Returns at once; the progress and completion handlers above carry the rest of the
            ' download.
            myWebClient.DownloadFileAsync(New Uri(pcUrl), pcZip)

            Return 0
        Catch ex As Exception
            errorInfo = ex.Message & " " & ex.Source & " " & ex.StackTrace
            Return -1

        End Try
    End Function

    ' Listings for Blacklist
    Public Function getBlacklist(ByVal updateType As Integer, Optional ByRef errorInfo As String = "") As String()
        ' Only 0 selects the short list. Every other value, including out-of-range ones, gets the
        ' full list. errorInfo is never assigned in this function.
        If updateType = 0 Then
            Dim blacklist() As String = {
                "winhttp.dll",
                "mods.yml",
                "changelog.txt",
                "BepInEx",
                "doorstop_config.ini",
                ".doorstop_version",
                "_state"
            }
            Return blacklist
        Else
            Dim blacklist() As String = {
                "_CommonRedist",
                "_state",
                "BepInEx",
                "Lethal Company_Data",
                "Mirage",
                "MonoBleedingEdge",
                ".doorstop_version",
                "changelog.txt",
                "dlllist.txt",
                "doorstop_config.ini",
                "Lethal Company.exe",
                "mods.yml",
                "nvngx_dlss.dll",
                "nvngx.dll",
                "NVUnityPlugin.dll",
                "OnlineFix.ini",
                "OnlineFix64.dll",
                "SteamOverlay64.dll",
                "UnityCrashHandler64.exe",
                "UnityPlayer.dll",
                "winhttp.dll",
                "winmm.dll"
            }
            Return blacklist
        End If

    End Function
End Module
