<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Amber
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
        Me.Mensaje = New System.Windows.Forms.Label()
        Me.Cerrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Mensaje
        '
        Me.Mensaje.Location = New System.Drawing.Point(12, 12)
        Me.Mensaje.Name = "Mensaje"
        Me.Mensaje.Size = New System.Drawing.Size(376, 90)
        Me.Mensaje.TabIndex = 0
        Me.Mensaje.Text = "AMBER TE SALUDA." & Global.Microsoft.VisualBasic.ChrW(10) & "ESTE MENSAJE APARECE MUY POCAS VECES. HOY HAS TENIDO SUERTE."
        Me.Mensaje.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cerrar
        '
        Me.Cerrar.BackColor = System.Drawing.Color.Black
        Me.Cerrar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cerrar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cerrar.Location = New System.Drawing.Point(150, 112)
        Me.Cerrar.Name = "Cerrar"
        Me.Cerrar.Size = New System.Drawing.Size(100, 32)
        Me.Cerrar.TabIndex = 1
        Me.Cerrar.Text = "CERRAR"
        Me.Cerrar.UseVisualStyleBackColor = False
        '
        'Amber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(400, 156)
        Me.Controls.Add(Me.Cerrar)
        Me.Controls.Add(Me.Mensaje)
        Me.ForeColor = System.Drawing.Color.OrangeRed
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Amber"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Amber"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Mensaje As Label
    Friend WithEvents Cerrar As Button
End Class
