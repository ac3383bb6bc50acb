<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class INICIO
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(INICIO))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRuta = New System.Windows.Forms.TextBox()
        Me.chkAplicaAtodosArchivos = New System.Windows.Forms.CheckBox()
        Me.listParches = New System.Windows.Forms.ListBox()
        Me.btnAplicarParche = New System.Windows.Forms.Button()
        Me.btnExaminarRuta = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnQuitarParche = New System.Windows.Forms.Button()
        Me.tmrActualizaciones = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ruta raíz del sitio web:"
        '
        'txtRuta
        '
        Me.txtRuta.Location = New System.Drawing.Point(178, 8)
        Me.txtRuta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRuta.Name = "txtRuta"
        Me.txtRuta.Size = New System.Drawing.Size(244, 27)
        Me.txtRuta.TabIndex = 1
        '
        'chkAplicaAtodosArchivos
        '
        Me.chkAplicaAtodosArchivos.AutoSize = True
        Me.chkAplicaAtodosArchivos.Checked = True
        Me.chkAplicaAtodosArchivos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAplicaAtodosArchivos.Location = New System.Drawing.Point(19, 49)
        Me.chkAplicaAtodosArchivos.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAplicaAtodosArchivos.Name = "chkAplicaAtodosArchivos"
        Me.chkAplicaAtodosArchivos.Size = New System.Drawing.Size(407, 24)
        Me.chkAplicaAtodosArchivos.TabIndex = 2
        Me.chkAplicaAtodosArchivos.Text = "Aplicar a todos los archivos html y htm de la carpeta raíz"
        Me.chkAplicaAtodosArchivos.UseVisualStyleBackColor = True
        '
        'listParches
        '
        Me.listParches.FormattingEnabled = True
        Me.listParches.ItemHeight = 20
        Me.listParches.Items.AddRange(New Object() {"Añadir icono de página en el navegador web", "Abrir todos los vínculos de una página en una pestaña nueva"})
        Me.listParches.Location = New System.Drawing.Point(15, 80)
        Me.listParches.Margin = New System.Windows.Forms.Padding(4)
        Me.listParches.Name = "listParches"
        Me.listParches.Size = New System.Drawing.Size(449, 104)
        Me.listParches.TabIndex = 3
        '
        'btnAplicarParche
        '
        Me.btnAplicarParche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAplicarParche.Location = New System.Drawing.Point(341, 205)
        Me.btnAplicarParche.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAplicarParche.Name = "btnAplicarParche"
        Me.btnAplicarParche.Size = New System.Drawing.Size(124, 29)
        Me.btnAplicarParche.TabIndex = 4
        Me.btnAplicarParche.Text = "Aplicar parche"
        Me.btnAplicarParche.UseVisualStyleBackColor = True
        '
        'btnExaminarRuta
        '
        Me.btnExaminarRuta.Location = New System.Drawing.Point(430, 8)
        Me.btnExaminarRuta.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExaminarRuta.Name = "btnExaminarRuta"
        Me.btnExaminarRuta.Size = New System.Drawing.Size(35, 29)
        Me.btnExaminarRuta.TabIndex = 5
        Me.btnExaminarRuta.Text = "..."
        Me.btnExaminarRuta.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnQuitarParche
        '
        Me.btnQuitarParche.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuitarParche.Location = New System.Drawing.Point(210, 205)
        Me.btnQuitarParche.Margin = New System.Windows.Forms.Padding(4)
        Me.btnQuitarParche.Name = "btnQuitarParche"
        Me.btnQuitarParche.Size = New System.Drawing.Size(124, 29)
        Me.btnQuitarParche.TabIndex = 6
        Me.btnQuitarParche.Text = "Quitar parche"
        Me.btnQuitarParche.UseVisualStyleBackColor = True
        '
        'tmrActualizaciones
        '
        Me.tmrActualizaciones.Enabled = True
        Me.tmrActualizaciones.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Mods para páginas web tiene una actualización."
        '
        'INICIO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(478, 249)
        Me.Controls.Add(Me.btnQuitarParche)
        Me.Controls.Add(Me.btnExaminarRuta)
        Me.Controls.Add(Me.btnAplicarParche)
        Me.Controls.Add(Me.listParches)
        Me.Controls.Add(Me.chkAplicaAtodosArchivos)
        Me.Controls.Add(Me.txtRuta)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "INICIO"
        Me.Text = "Parches para páginas webs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtRuta As TextBox
    Friend WithEvents chkAplicaAtodosArchivos As CheckBox
    Friend WithEvents listParches As ListBox
    Friend WithEvents btnAplicarParche As Button
    Friend WithEvents btnExaminarRuta As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents btnQuitarParche As Button
    Friend WithEvents tmrActualizaciones As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
End Class
