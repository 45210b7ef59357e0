Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Module custom_font
    Public customFont As PrivateFontCollection
    Private customFontData As IntPtr
    Public Function LoadCustomFont() As Font
        ' The font memory is freed only with the collection that uses it
        If customFont IsNot Nothing Then
            customFont.Dispose()
            Marshal.FreeCoTaskMem(customFontData)
        End If
        customFont = New PrivateFontCollection()
        ' Dirty Fix for being unable to add external font files from EMBEDDED resources
        Dim fontBytes() As Byte = My.Resources.LCFont
        customFontData = Marshal.AllocCoTaskMem(fontBytes.Length)
        Marshal.Copy(fontBytes, 0, customFontData, fontBytes.Length)
        customFont.AddMemoryFont(customFontData, fontBytes.Length)
        If customFont.Families.Length > 0 Then
            Dim fontName As String = customFont.Families(0).Name ' Change the index if necessary
            Console.WriteLine("Loaded Font Family: " & fontName)
            Return New Font(customFont.Families(0), 12, FontStyle.Regular)
        Else
            Console.WriteLine("No font family was loaded.")
            Return Nothing
        End If

    End Function

End Module
