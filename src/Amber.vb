''' <summary>
''' Sets Mensaje to the font returned by custom_font.LoadCustomFont, and Cerrar plays the button
''' sound and closes the form.
''' </summary>
Public Class Amber
    Private Sub Amber_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Mensaje.Font = custom_font.LoadCustomFont()
    End Sub

    Private Sub Cerrar_Click(sender As Object, e As EventArgs) Handles Cerrar.Click
        sfx.PlaySFX(My.Resources.btn_sel)
        Me.Close()
    End Sub
End Class
