Imports System.Net

Module autoupdate6
    ''' <summary>
    ''' avisar only decides whether a connection failure or an up-to-date result shows a message; a
    ''' failed update always shows one, and a successful one ends the program at End instead of
    ''' returning.
    ''' </summary>
    Sub comprobarUpdate(avisar As Boolean)
        ' COMPROBAR ACTUALIZACIÓN DEL PROPIO PCU
        ' Sin versión nueva o sin conexión, solo se avisa si avisar = True
        Dim versionNueva As Version
        Try
            Dim dlClient As New WebClient
            ' The text is trimmed and parsed as a Version, so "1.2.3" followed by a line break
            ' reads as 1.2.3; text that is not a version throws and is handled like a connection
            ' failure.
            versionNueva = New Version(dlClient.DownloadString("https://updates.example/PCU/PCU_ver.txt").Trim())
        Catch ex As Exception
            If avisar Then
                MsgBox("NO SE HA PODIDO CONECTAR CON EL SERVIDOR DE ACTUALIZACIONES DE PCU." + vbCrLf + ex.Message, MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End Try

        ' Version compares part by part: server 1.2.10 against installed 1.2.9 is newer and goes
        ' on, while an equal or lower version returns.
        If versionNueva <= My.Application.Info.Version Then
            If avisar Then
                MsgBox("PCU YA ESTÁ ACTUALIZADO. NO HAY NINGUNA VERSIÓN NUEVA.", MsgBoxStyle.Information)
            End If
            Exit Sub
        End If

        ' El nuevo PCU.exe borra PCU_OLD.exe al iniciar (MainMenu_Load)
        Try
            ' Renaming the running executable frees the PCU.exe name for the download; True
            ' overwrites any PCU_OLD.exe already there.
            My.Computer.FileSystem.MoveFile(Application.ExecutablePath, Application.StartupPath & "/PCU_OLD.exe", True)
            Dim dlClient As New WebClient
            dlClient.DownloadFile("https://updates.example/PCU/PCU.exe", Application.StartupPath & "/PCU.exe")
            Process.Start(Application.StartupPath & "/PCU.exe")
        Catch ex As Exception
            MsgBox("LA ACTUALIZACIÓN DE PCU HA FALLADO." + vbCrLf + ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try
        End

    End Sub
End Module
