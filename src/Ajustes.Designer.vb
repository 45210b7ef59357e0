<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Ajustes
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
        Me.Titulo = New System.Windows.Forms.Label()
        Me.ForzarNavidad = New System.Windows.Forms.CheckBox()
        Me.Reinstalar = New System.Windows.Forms.CheckBox()
        Me.Guardar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Titulo
        '
        Me.Titulo.Font = New System.Drawing.Font("Segoe UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titulo.Location = New System.Drawing.Point(12, 9)
        Me.Titulo.Name = "Titulo"
        Me.Titulo.Size = New System.Drawing.Size(356, 25)
        Me.Titulo.TabIndex = 0
        Me.Titulo.Text = "AJUSTES"
        Me.Titulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ForzarNavidad
        '
        Me.ForzarNavidad.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForzarNavidad.Location = New System.Drawing.Point(30, 45)
        Me.ForzarNavidad.Name = "ForzarNavidad"
        Me.ForzarNavidad.Size = New System.Drawing.Size(320, 24)
        Me.ForzarNavidad.TabIndex = 1
        Me.ForzarNavidad.Text = "FORZAR NAVIDAD"
        '
        'Reinstalar
        '
        Me.Reinstalar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Reinstalar.Location = New System.Drawing.Point(30, 75)
        Me.Reinstalar.Name = "Reinstalar"
        Me.Reinstalar.Size = New System.Drawing.Size(320, 24)
        Me.Reinstalar.TabIndex = 2
        Me.Reinstalar.Text = "REINSTALAR EL JUEGO AL INICIAR"
        '
        'Guardar
        '
        Me.Guardar.BackColor = System.Drawing.Color.Black
        Me.Guardar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Guardar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Guardar.Location = New System.Drawing.Point(130, 112)
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(120, 32)
        Me.Guardar.TabIndex = 3
        Me.Guardar.Text = "GUARDAR"
        Me.Guardar.UseVisualStyleBackColor = False
        '
        'Ajustes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(380, 156)
        Me.Controls.Add(Me.Guardar)
        Me.Controls.Add(Me.Reinstalar)
        Me.Controls.Add(Me.ForzarNavidad)
        Me.Controls.Add(Me.Titulo)
        Me.ForeColor = System.Drawing.Color.OrangeRed
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Ajustes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ajustes"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Titulo As Label
    Friend WithEvents ForzarNavidad As CheckBox
    Friend WithEvents Reinstalar As CheckBox
    Friend WithEvents Guardar As Button
End Class
