<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ppal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ppal))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblDocId = New System.Windows.Forms.Label()
        Me.txtDocId = New System.Windows.Forms.TextBox()
        Me.lblPin = New System.Windows.Forms.Label()
        Me.txtPin = New System.Windows.Forms.TextBox()
        Me.cmbIngresar = New System.Windows.Forms.Button()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblDocId)
        Me.GroupBox1.Controls.Add(Me.txtDocId)
        Me.GroupBox1.Controls.Add(Me.lblPin)
        Me.GroupBox1.Controls.Add(Me.txtPin)
        Me.GroupBox1.Controls.Add(Me.cmbIngresar)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(55, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(290, 257)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "¿Tiene reserva para?"
        '
        'lblDocId
        '
        Me.lblDocId.AutoSize = True
        Me.lblDocId.Location = New System.Drawing.Point(11, 96)
        Me.lblDocId.Name = "lblDocId"
        Me.lblDocId.Size = New System.Drawing.Size(124, 13)
        Me.lblDocId.TabIndex = 6
        Me.lblDocId.Text = "Documento de Identidad"
        Me.lblDocId.Visible = False
        '
        'txtDocId
        '
        Me.txtDocId.Location = New System.Drawing.Point(14, 122)
        Me.txtDocId.Name = "txtDocId"
        Me.txtDocId.Size = New System.Drawing.Size(141, 20)
        Me.txtDocId.TabIndex = 5
        Me.txtDocId.Visible = False
        '
        'lblPin
        '
        Me.lblPin.AutoSize = True
        Me.lblPin.Location = New System.Drawing.Point(11, 145)
        Me.lblPin.Name = "lblPin"
        Me.lblPin.Size = New System.Drawing.Size(136, 13)
        Me.lblPin.TabIndex = 4
        Me.lblPin.Text = "Copie y pegue su PIN Aquí"
        Me.lblPin.Visible = False
        '
        'txtPin
        '
        Me.txtPin.Location = New System.Drawing.Point(14, 171)
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(233, 20)
        Me.txtPin.TabIndex = 3
        Me.txtPin.Visible = False
        '
        'cmbIngresar
        '
        Me.cmbIngresar.Location = New System.Drawing.Point(100, 218)
        Me.cmbIngresar.Name = "cmbIngresar"
        Me.cmbIngresar.Size = New System.Drawing.Size(75, 23)
        Me.cmbIngresar.TabIndex = 2
        Me.cmbIngresar.Text = "Ingresar"
        Me.cmbIngresar.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(3, 65)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(266, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Clase    :  Con PIN enviado por su Profesor (e-mail )"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(3, 30)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(244, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Práctica:  (Sistema de reservas para prácticas)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Ppal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(401, 354)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Ppal"
        Me.Text = "Escritorios Remotos DALRIVIK - BrivoFen V24Abr2020"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblPin As System.Windows.Forms.Label
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents cmbIngresar As System.Windows.Forms.Button
    Friend WithEvents lblDocId As System.Windows.Forms.Label
    Friend WithEvents txtDocId As System.Windows.Forms.TextBox

End Class
