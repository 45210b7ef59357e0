''' <summary>
''' Shows two settings as check boxes: on load ForzarNavidad and Reinstalar take forceXmas and
''' debug_reinstall, and Guardar plays the button sound, writes both back, saves the settings and
''' closes the form.
''' </summary>
Public Class Ajustes
    Private Sub Ajustes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ForzarNavidad.Checked = My.Settings.forceXmas
        Reinstalar.Checked = My.Settings.debug_reinstall
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        sfx.PlaySFX(My.Resources.btn_sel)
        My.Settings.forceXmas = ForzarNavidad.Checked
        My.Settings.debug_reinstall = Reinstalar.Checked
        My.Settings.Save()
        Me.Close()
    End Sub
End Class
