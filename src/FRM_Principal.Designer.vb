Partial Class FRM_Principal
    Inherits System.Windows.Forms.Form

    'O Form substitui o método dispose para limpar a lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnAfrac = New System.Windows.Forms.Button
        Me.btnBematech = New System.Windows.Forms.Button
        Me.btnSweda = New System.Windows.Forms.Button
        Me.btnZPM = New System.Windows.Forms.Button
        Me.btnEpson = New System.Windows.Forms.Button
        Me.btnElgin = New System.Windows.Forms.Button
        Me.btnDaruma = New System.Windows.Forms.Button
        Me.btnSair = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnAfrac
        '
        Me.btnAfrac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAfrac.Location = New System.Drawing.Point(24, 16)
        Me.btnAfrac.Name = "btnAfrac"
        Me.btnAfrac.Size = New System.Drawing.Size(152, 32)
        Me.btnAfrac.TabIndex = 5
        Me.btnAfrac.Text = "AFRAC"
        '
        'btnBematech
        '
        Me.btnBematech.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBematech.Location = New System.Drawing.Point(208, 16)
        Me.btnBematech.Name = "btnBematech"
        Me.btnBematech.Size = New System.Drawing.Size(152, 32)
        Me.btnBematech.TabIndex = 6
        Me.btnBematech.Text = "BEMATECH"
        '
        'btnSweda
        '
        Me.btnSweda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSweda.Location = New System.Drawing.Point(208, 112)
        Me.btnSweda.Name = "btnSweda"
        Me.btnSweda.Size = New System.Drawing.Size(152, 32)
        Me.btnSweda.TabIndex = 7
        Me.btnSweda.Text = "SWEDA"
        '
        'btnZPM
        '
        Me.btnZPM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZPM.Location = New System.Drawing.Point(24, 160)
        Me.btnZPM.Name = "btnZPM"
        Me.btnZPM.Size = New System.Drawing.Size(152, 32)
        Me.btnZPM.TabIndex = 8
        Me.btnZPM.Text = "ZPM"
        '
        'btnEpson
        '
        Me.btnEpson.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEpson.Location = New System.Drawing.Point(24, 112)
        Me.btnEpson.Name = "btnEpson"
        Me.btnEpson.Size = New System.Drawing.Size(152, 32)
        Me.btnEpson.TabIndex = 9
        Me.btnEpson.Text = "EPSON"
        '
        'btnElgin
        '
        Me.btnElgin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnElgin.Location = New System.Drawing.Point(208, 64)
        Me.btnElgin.Name = "btnElgin"
        Me.btnElgin.Size = New System.Drawing.Size(152, 32)
        Me.btnElgin.TabIndex = 10
        Me.btnElgin.Text = "ELGIN"
        '
        'btnDaruma
        '
        Me.btnDaruma.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDaruma.Location = New System.Drawing.Point(24, 64)
        Me.btnDaruma.Name = "btnDaruma"
        Me.btnDaruma.Size = New System.Drawing.Size(152, 32)
        Me.btnDaruma.TabIndex = 11
        Me.btnDaruma.Text = "DARUMA"
        '
        'btnSair
        '
        Me.btnSair.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSair.Location = New System.Drawing.Point(208, 160)
        Me.btnSair.Name = "btnSair"
        Me.btnSair.Size = New System.Drawing.Size(152, 32)
        Me.btnSair.TabIndex = 12
        Me.btnSair.Text = "Sair"
        '
        'FRM_Principal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 208)
        Me.Controls.Add(Me.btnSair)
        Me.Controls.Add(Me.btnDaruma)
        Me.Controls.Add(Me.btnElgin)
        Me.Controls.Add(Me.btnEpson)
        Me.Controls.Add(Me.btnZPM)
        Me.Controls.Add(Me.btnSweda)
        Me.Controls.Add(Me.btnBematech)
        Me.Controls.Add(Me.btnAfrac)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FRM_Principal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ".: Registro da CAT-52 :."
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnAfrac As System.Windows.Forms.Button
    Friend WithEvents btnBematech As System.Windows.Forms.Button
    Friend WithEvents btnSweda As System.Windows.Forms.Button
    Friend WithEvents btnZPM As System.Windows.Forms.Button
    Friend WithEvents btnEpson As System.Windows.Forms.Button
    Friend WithEvents btnElgin As System.Windows.Forms.Button
    Friend WithEvents btnDaruma As System.Windows.Forms.Button
    Friend WithEvents btnSair As System.Windows.Forms.Button
End Class
