' Sustituto del juego ("Lethal Company.exe") para esta máquina: solo deja constancia de que se ha iniciado,
' en un archivo a su lado (PCU lo inicia con una ruta con "\", que MONO_IOMAP resuelve).
Module Juego
    Sub Main()
        Dim carpeta As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c))
        IO.File.AppendAllText(IO.Path.Combine(carpeta, "juego_iniciado.txt"), "JUEGO INICIADO " & Date.Now.ToString("s") & vbLf)
    End Sub
End Module
