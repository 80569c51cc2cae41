<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSession
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtserver As System.Windows.Forms.TextBox
    Friend WithEvents chkConfienza As System.Windows.Forms.CheckBox
    Friend WithEvents txtlogin As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtpasswd As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmbBase As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'Requerido por el Diseñador de Windows Forms
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtserver = New System.Windows.Forms.TextBox
        Me.chkConfienza = New System.Windows.Forms.CheckBox
        Me.txtlogin = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtpasswd = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdAceptar = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.cmbBase = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 20)
        Me.Label1.TabIndex = 107
        Me.Label1.Text = "Nombre Servidor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtserver
        '
        Me.txtserver.Location = New System.Drawing.Point(129, 11)
        Me.txtserver.Name = "txtserver"
        Me.txtserver.Size = New System.Drawing.Size(128, 20)
        Me.txtserver.TabIndex = 0
        Me.txtserver.Text = "SERVERNAME"
        '
        'chkConfienza
        '
        Me.chkConfienza.Enabled = False
        Me.chkConfienza.Location = New System.Drawing.Point(16, 59)
        Me.chkConfienza.Name = "chkConfienza"
        Me.chkConfienza.Size = New System.Drawing.Size(166, 24)
        Me.chkConfienza.TabIndex = 106
        Me.chkConfienza.Text = "Usar conexión de confianza"
        '
        'txtlogin
        '
        Me.txtlogin.Location = New System.Drawing.Point(129, 88)
        Me.txtlogin.Name = "txtlogin"
        Me.txtlogin.Size = New System.Drawing.Size(128, 20)
        Me.txtlogin.TabIndex = 30
        Me.txtlogin.Text = "sa"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 23)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = "Id de inicio de sesión"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtpasswd
        '
        Me.txtpasswd.Location = New System.Drawing.Point(129, 112)
        Me.txtpasswd.Name = "txtpasswd"
        Me.txtpasswd.PasswordChar = "*"c
        Me.txtpasswd.Size = New System.Drawing.Size(128, 20)
        Me.txtpasswd.TabIndex = 40
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 105
        Me.Label3.Text = "Contraseña"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAceptar
        '
        Me.cmdAceptar.CausesValidation = False
        Me.cmdAceptar.Location = New System.Drawing.Point(268, 10)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(72, 23)
        Me.cmdAceptar.TabIndex = 99
        Me.cmdAceptar.TabStop = False
        Me.cmdAceptar.Text = "Aceptar"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.CausesValidation = False
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.Location = New System.Drawing.Point(268, 34)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(72, 23)
        Me.cmdCancelar.TabIndex = 98
        Me.cmdCancelar.TabStop = False
        Me.cmdCancelar.Text = "Cancelar"
        '
        'cmbBase
        '
        Me.cmbBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBase.Items.AddRange(New Object() {"SQL-Server-2000", "SQL-Server-2005", "SQL-Server-2008", "SQL-Server-2012", "SQL-Server-2014", "SQL-Server-2016", "HANA"})
        Me.cmbBase.Location = New System.Drawing.Point(129, 36)
        Me.cmbBase.Name = "cmbBase"
        Me.cmbBase.Size = New System.Drawing.Size(128, 21)
        Me.cmbBase.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 20)
        Me.Label4.TabIndex = 101
        Me.Label4.Text = "Tipo Base Dato"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSession
        '
        Me.AcceptButton = Me.cmdAceptar
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(346, 144)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbBase)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdAceptar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtpasswd)
        Me.Controls.Add(Me.txtlogin)
        Me.Controls.Add(Me.txtserver)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkConfienza)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSession"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inicio de Sesión para SQL Server (Libros Legales)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
