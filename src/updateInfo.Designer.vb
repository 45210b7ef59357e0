<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class updateInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(updateInfo))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.corner = New System.Windows.Forms.Button()
        Me.GeneralLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GeneralGrid = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.copos = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(766, 40)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Actualización PCU v?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'corner
        '
        Me.corner.BackColor = System.Drawing.Color.Transparent
        Me.corner.Enabled = False
        Me.corner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.corner.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.corner.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.corner.Location = New System.Drawing.Point(4, 4)
        Me.corner.Name = "corner"
        Me.corner.Size = New System.Drawing.Size(784, 509)
        Me.corner.TabIndex = 15
        Me.corner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.corner.UseVisualStyleBackColor = False
        '
        'GeneralLabel
        '
        Me.GeneralLabel.AutoSize = True
        Me.GeneralLabel.Font = New System.Drawing.Font("Segoe UI", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralLabel.Location = New System.Drawing.Point(348, 70)
        Me.GeneralLabel.Name = "GeneralLabel"
        Me.GeneralLabel.Size = New System.Drawing.Size(96, 21)
        Me.GeneralLabel.TabIndex = 22
        Me.GeneralLabel.Text = "Novedades"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(213, 411)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(364, 21)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "ESCRIBE ""GRACIAS DORVIDEX; POR LA COMPAÑÍA"""
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.Black
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.TextBox1.Font = New System.Drawing.Font("SimSun", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TextBox1.Location = New System.Drawing.Point(154, 447)
        Me.TextBox1.MaxLength = 33
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(483, 37)
        Me.TextBox1.TabIndex = 24
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.Enabled = False
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(145, 443)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(501, 42)
        Me.Button1.TabIndex = 25
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GeneralGrid
        '
        Me.GeneralGrid.BackColor = System.Drawing.Color.Transparent
        Me.GeneralGrid.Enabled = False
        Me.GeneralGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GeneralGrid.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralGrid.Location = New System.Drawing.Point(25, 83)
        Me.GeneralGrid.Name = "GeneralGrid"
        Me.GeneralGrid.Size = New System.Drawing.Size(741, 314)
        Me.GeneralGrid.TabIndex = 21
        Me.GeneralGrid.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.GeneralGrid.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(33, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(723, 295)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'copos
        '
        Me.copos.Interval = 16
        '
        'updateInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(791, 517)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GeneralLabel)
        Me.Controls.Add(Me.GeneralGrid)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.corner)
        Me.ForeColor = System.Drawing.Color.OrangeRed
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "updateInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Información de actualización"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents corner As Button
    Friend WithEvents GeneralLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents GeneralGrid As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents copos As Timer
End Class
