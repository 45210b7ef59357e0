''' <summary>
''' Shows a version label and a text box that plays a sound on each keystroke, and refuses to close
''' until the box holds one exact phrase, which clears the first-setup flag, saves settings and
''' closes. In the Christmas season, or when a setting forces it, a form-sized snow generator
''' supplies a background frame on each timer tick, and the controls' text turns white.
''' </summary>
Public Class updateInfo
    Dim longitudAnterior As Integer = 0
    Dim leaving As Boolean = False

    Dim snow As snowGenerator

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' A text shorter than the previous one is a deletion and gets the deselect sound.
        If longitudAnterior > TextBox1.Text.Length Then
            sfx.PlaySFX(My.Resources.btn_desel)
        Else
            sfx.PlaySFX(My.Resources.btn_sel)
        End If
        longitudAnterior = TextBox1.Text.Length

        If TextBox1.Text = "GRACIAS DORVIDEX; POR LA COMPAÑÍA" Then
            My.Settings.firstSetup = False
            My.Settings.Save()
            sfx.PlaySFX(My.Resources.boot_finished)
            sfx.PlaySFX(My.Resources.Mic2)
            ' Must be set before Close, or the Closing handler cancels the close.
            leaving = True
            Me.Close()
        End If
    End Sub

    Private Sub updateInfo_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not leaving Then
            e.Cancel = True
        Else
            snow.Dispose()
        End If

    End Sub

    Private Sub copos_Tick(sender As Object, e As EventArgs) Handles copos.Tick
        ' Shows the frame requested on the previous tick, then asks for the next one.
        Me.BackgroundImage = snow.getLastFrame
        snow.rollSnowChance()
        snow.requestFrame()
    End Sub

    Private Sub updateInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = "Actualización PCU v" & My.Application.Info.Version.Major.ToString & "." &
                  My.Application.Info.Version.Minor.ToString & "." &
                  My.Application.Info.Version.Build.ToString

        snow = New snowGenerator(Me.Width, Me.Height)
        If snow.isXmas Or My.Settings.forceXmas Then
            snow.startProcess()
            Me.copos.Enabled = True
            For Each ctrl As Control In Me.Controls
                Try
                    ctrl.ForeColor = Color.White
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub
End Class
