<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainMenu
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenu))
        Me.Trabajar = New System.Windows.Forms.Button()
        Me.AjustesButton = New System.Windows.Forms.Button()
        Me.Consola = New System.Windows.Forms.RichTextBox()
        Me.Actualizar = New System.Windows.Forms.Button()
        Me.infoVer = New System.Windows.Forms.Label()
        Me.Musica = New System.Windows.Forms.Button()
        Me.Instalar = New System.Windows.Forms.Button()
        Me.Salir = New System.Windows.Forms.Button()
        Me.progbarOut = New System.Windows.Forms.Button()
        Me.zipExtract = New System.ComponentModel.BackgroundWorker()
        Me.Btn_sfx = New System.Windows.Forms.Button()
        Me.animController = New System.Windows.Forms.Timer(Me.components)
        Me.copos = New System.Windows.Forms.Timer(Me.components)
        Me.progbarFill = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.progbarFill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Trabajar
        '
        Me.Trabajar.BackColor = System.Drawing.Color.Black
        Me.Trabajar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Trabajar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Trabajar.Location = New System.Drawing.Point(230, 533)
        Me.Trabajar.Name = "Trabajar"
        Me.Trabajar.Size = New System.Drawing.Size(139, 39)
        Me.Trabajar.TabIndex = 2
        Me.Trabajar.Text = "TRABAJAR"
        Me.Trabajar.UseVisualStyleBackColor = False
        '
        'AjustesButton
        '
        Me.AjustesButton.BackColor = System.Drawing.Color.Black
        Me.AjustesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AjustesButton.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AjustesButton.Location = New System.Drawing.Point(9, 549)
        Me.AjustesButton.Name = "AjustesButton"
        Me.AjustesButton.Size = New System.Drawing.Size(73, 28)
        Me.AjustesButton.TabIndex = 3
        Me.AjustesButton.Text = "AJUSTES"
        Me.AjustesButton.UseVisualStyleBackColor = False
        '
        'Consola
        '
        Me.Consola.BackColor = System.Drawing.Color.Black
        Me.Consola.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Consola.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Consola.ForeColor = System.Drawing.Color.OrangeRed
        Me.Consola.Location = New System.Drawing.Point(49, 244)
        Me.Consola.Name = "Consola"
        Me.Consola.ReadOnly = True
        Me.Consola.Size = New System.Drawing.Size(718, 269)
        Me.Consola.TabIndex = 4
        Me.Consola.Text = "BIENVENIDO A LA COMPAÑIA. TOCA TURNO DE TRABAJO. LLEGA A LA CUOTA." & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Actualizar
        '
        Me.Actualizar.BackColor = System.Drawing.Color.Black
        Me.Actualizar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Actualizar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Actualizar.Location = New System.Drawing.Point(433, 533)
        Me.Actualizar.Name = "Actualizar"
        Me.Actualizar.Size = New System.Drawing.Size(139, 39)
        Me.Actualizar.TabIndex = 5
        Me.Actualizar.Text = "ACTUALIZAR"
        Me.Actualizar.UseVisualStyleBackColor = False
        '
        'infoVer
        '
        Me.infoVer.AutoSize = True
        Me.infoVer.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.infoVer.Location = New System.Drawing.Point(7, 582)
        Me.infoVer.Name = "infoVer"
        Me.infoVer.Size = New System.Drawing.Size(87, 17)
        Me.infoVer.TabIndex = 6
        Me.infoVer.Text = "LCv? - PCUv?"
        '
        'Musica
        '
        Me.Musica.BackColor = System.Drawing.Color.Black
        Me.Musica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Musica.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Musica.Location = New System.Drawing.Point(12, 12)
        Me.Musica.Name = "Musica"
        Me.Musica.Size = New System.Drawing.Size(97, 28)
        Me.Musica.TabIndex = 7
        Me.Musica.Text = "MÚSICA ✔"
        Me.Musica.UseVisualStyleBackColor = False
        '
        'Instalar
        '
        Me.Instalar.BackColor = System.Drawing.Color.Black
        Me.Instalar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Instalar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Instalar.Location = New System.Drawing.Point(274, 533)
        Me.Instalar.Name = "Instalar"
        Me.Instalar.Size = New System.Drawing.Size(248, 39)
        Me.Instalar.TabIndex = 8
        Me.Instalar.Text = "INSTALAR JUEGO"
        Me.Instalar.UseVisualStyleBackColor = False
        Me.Instalar.Visible = False
        '
        'Salir
        '
        Me.Salir.BackColor = System.Drawing.Color.Black
        Me.Salir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Salir.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Salir.Location = New System.Drawing.Point(767, 5)
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(28, 26)
        Me.Salir.TabIndex = 9
        Me.Salir.Text = "X"
        Me.Salir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Salir.UseVisualStyleBackColor = False
        '
        'progbarOut
        '
        Me.progbarOut.BackColor = System.Drawing.Color.Black
        Me.progbarOut.Enabled = False
        Me.progbarOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.progbarOut.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.progbarOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.progbarOut.Location = New System.Drawing.Point(161, 537)
        Me.progbarOut.Name = "progbarOut"
        Me.progbarOut.Size = New System.Drawing.Size(512, 34)
        Me.progbarOut.TabIndex = 10
        Me.progbarOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.progbarOut.UseVisualStyleBackColor = False
        Me.progbarOut.Visible = False
        '
        'zipExtract
        '
        '
        'Btn_sfx
        '
        Me.Btn_sfx.BackColor = System.Drawing.Color.Black
        Me.Btn_sfx.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_sfx.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_sfx.Location = New System.Drawing.Point(21, 46)
        Me.Btn_sfx.Name = "Btn_sfx"
        Me.Btn_sfx.Size = New System.Drawing.Size(79, 28)
        Me.Btn_sfx.TabIndex = 12
        Me.Btn_sfx.Text = "SFX ✔"
        Me.Btn_sfx.UseVisualStyleBackColor = False
        '
        'animController
        '
        Me.animController.Interval = 1
        '
        'copos
        '
        Me.copos.Interval = 16
        '
        'progbarFill
        '
        Me.progbarFill.BackColor = System.Drawing.Color.OrangeRed
        Me.progbarFill.Location = New System.Drawing.Point(167, 543)
        Me.progbarFill.Name = "progbarFill"
        Me.progbarFill.Size = New System.Drawing.Size(500, 22)
        Me.progbarFill.TabIndex = 11
        Me.progbarFill.TabStop = False
        Me.progbarFill.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.icon
        Me.PictureBox1.Location = New System.Drawing.Point(137, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(530, 213)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'MainMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(800, 607)
        Me.Controls.Add(Me.Btn_sfx)
        Me.Controls.Add(Me.progbarFill)
        Me.Controls.Add(Me.progbarOut)
        Me.Controls.Add(Me.Salir)
        Me.Controls.Add(Me.Instalar)
        Me.Controls.Add(Me.Musica)
        Me.Controls.Add(Me.infoVer)
        Me.Controls.Add(Me.Actualizar)
        Me.Controls.Add(Me.Consola)
        Me.Controls.Add(Me.AjustesButton)
        Me.Controls.Add(Me.Trabajar)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.OrangeRed
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainMenu"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NORVOLIA"
        CType(Me.progbarFill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Trabajar As Button
    Friend WithEvents AjustesButton As Button
    Friend WithEvents Consola As RichTextBox
    Friend WithEvents Actualizar As Button
    Friend WithEvents infoVer As Label
    Friend WithEvents Musica As Button
    Friend WithEvents Instalar As Button
    Friend WithEvents Salir As Button
    Friend WithEvents progbarOut As Button
    Friend WithEvents progbarFill As PictureBox
    Friend WithEvents zipExtract As System.ComponentModel.BackgroundWorker

    Friend WithEvents Btn_sfx As Button
    Friend WithEvents animController As Timer
    Friend WithEvents copos As Timer

End Class
