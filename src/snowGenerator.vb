''' <summary>
''' Simulates falling snowflakes and renders them into bitmaps for forms to show as a background.
''' While started, rollSnowChance may add a flake along the top edge, requestFrame moves every flake
''' down by its speed, drops those past the bottom and draws a new frame, and getLastFrame hands
''' that frame out. Stopping freezes both adding and drawing, so getLastFrame keeps returning the
''' same bitmap. The three bitmap fields decide disposal: a drawn frame that was never handed out is
''' freed when the next one is drawn, and a handed-out frame is freed only after two newer ones have
''' been handed out, so the frame a form shows and the one before it stay valid. Dispose stops the
''' generator and frees all three.
''' </summary>
Public Class snowGenerator
    Implements IDisposable

    Private Class Copo
        Public X As Single
        Public Y As Single
        Public Velocidad As Single
        Public Tamano As Single
    End Class

    Private ancho As Integer
    Private alto As Integer
    Private activo As Boolean = False
    Private copos As New List(Of Copo)
    Private azar As New Random()

    'El último frame dibujado, el último entregado a un formulario y el entregado antes que ese
    Private ultimoFrame As Bitmap
    Private frameEntregado As Bitmap
    Private frameAnterior As Bitmap

    Public Sub New(ancho As Integer, alto As Integer)
        Me.ancho = ancho
        Me.alto = alto
        ' Drawing a first, all-black frame here means getLastFrame has a bitmap to return before
        ' startProcess is ever called.
        ultimoFrame = dibujarFrame()
    End Sub

    Public ReadOnly Property isXmas As Boolean
        Get
            Return Date.Now.Month = 12
        End Get
    End Property

    Public Sub startProcess()
        activo = True
    End Sub

    Public Sub stopProcess()
        activo = False
    End Sub

    Public Sub rollSnowChance()
        ' azar.Next(0, 4) yields 0 to 3, so about one call in four adds a flake, with a speed from
        ' 1 up to just under 3 pixels per frame and a size of 2, 3 or 4 pixels.
        If activo AndAlso azar.Next(0, 4) = 0 Then
            copos.Add(New Copo With {.X = azar.Next(0, ancho), .Y = 0, .Velocidad = 1 + CSng(azar.NextDouble() * 2), .Tamano = azar.Next(2, 5)})
        End If
    End Sub

    Public Sub requestFrame()
        If Not activo Then
            Exit Sub
        End If

        For Each c In copos
            c.Y += c.Velocidad
        Next
        copos.RemoveAll(Function(c) c.Y > alto)

        'Un frame que nunca se entregó no lo muestra nadie
        If ultimoFrame IsNot frameEntregado Then
            ultimoFrame.Dispose()
        End If
        ultimoFrame = dibujarFrame()
    End Sub

    Public Function getLastFrame() As Bitmap
        'El frame anterior al entregado ya no lo muestra ningún formulario
        If ultimoFrame IsNot frameEntregado Then
            If frameAnterior IsNot Nothing Then
                frameAnterior.Dispose()
            End If
            frameAnterior = frameEntregado
            frameEntregado = ultimoFrame
        End If
        Return ultimoFrame
    End Function

    Private Function dibujarFrame() As Bitmap
        Dim bmp As New Bitmap(ancho, alto)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.Black)
            For Each c In copos
                g.FillEllipse(Brushes.White, c.X, c.Y, c.Tamano, c.Tamano)
            Next
        End Using
        Return bmp
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        activo = False
        copos.Clear()
        For Each frame In {ultimoFrame, frameEntregado, frameAnterior}
            If frame IsNot Nothing Then
                frame.Dispose()
            End If
        Next
    End Sub
End Class
