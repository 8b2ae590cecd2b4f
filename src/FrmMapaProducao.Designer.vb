<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMapaProducao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMapaProducao))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.bt_Imp = New System.Windows.Forms.Button()
        Me.Bt_Ecra = New System.Windows.Forms.Button()
        Me.Bt_Excel = New System.Windows.Forms.Button()
        Me.btCancGerar = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Cb_Terminadas = New System.Windows.Forms.CheckBox()
        Me.Cb_Pendentes = New System.Windows.Forms.CheckBox()
        Me.bt_Atual = New System.Windows.Forms.Button()
        Me.Tb_Decap = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Tb_Cor = New System.Windows.Forms.TextBox()
        Me.Tb_RefJan = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Tb_Tamanho = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Tb_Matricula = New System.Windows.Forms.TextBox()
        Me.Tb_Modelo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Tb_Marca = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Bt_Lista_Vend_Fim = New System.Windows.Forms.Button()
        Me.Tb_Ven_Fim = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Bt_Lista_Vend_Ini = New System.Windows.Forms.Button()
        Me.Tb_Ven_Ini = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Bt_Lista_Cl_Fim = New System.Windows.Forms.Button()
        Me.Tb_Cl_Fim = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Bt_Lista_Cl_Ini = New System.Windows.Forms.Button()
        Me.Tb_Cl_Ini = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lb_UltData = New System.Windows.Forms.Label()
        Me.lb_PrData = New System.Windows.Forms.Label()
        Me.dtp_UltData = New System.Windows.Forms.DateTimePicker()
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(1453, 17)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(119, 14)
        Me.Label6.TabIndex = 831
        Me.Label6.Text = "Pasta"
        '
        'bt_Imp
        '
        Me.bt_Imp.Enabled = False
        Me.bt_Imp.Location = New System.Drawing.Point(86, 672)
        Me.bt_Imp.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bt_Imp.Name = "bt_Imp"
        Me.bt_Imp.Size = New System.Drawing.Size(74, 23)
        Me.bt_Imp.TabIndex = 845
        Me.bt_Imp.Text = "&Imprimir"
        Me.bt_Imp.UseVisualStyleBackColor = True
        '
        'Bt_Ecra
        '
        Me.Bt_Ecra.Enabled = False
        Me.Bt_Ecra.Location = New System.Drawing.Point(6, 672)
        Me.Bt_Ecra.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Ecra.Name = "Bt_Ecra"
        Me.Bt_Ecra.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Ecra.TabIndex = 844
        Me.Bt_Ecra.Text = "&Ecrã"
        Me.Bt_Ecra.UseVisualStyleBackColor = True
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Enabled = False
        Me.Bt_Excel.Location = New System.Drawing.Point(168, 672)
        Me.Bt_Excel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Excel.TabIndex = 843
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'btCancGerar
        '
        Me.btCancGerar.Location = New System.Drawing.Point(248, 672)
        Me.btCancGerar.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(74, 23)
        Me.btCancGerar.TabIndex = 842
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(1518, 672)
        Me.Bt_sair.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(74, 23)
        Me.Bt_sair.TabIndex = 846
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grid.Location = New System.Drawing.Point(5, 109)
        Me.Grid.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(1587, 557)
        Me.Grid.TabIndex = 847
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Cb_Terminadas)
        Me.GroupBox1.Controls.Add(Me.Cb_Pendentes)
        Me.GroupBox1.Controls.Add(Me.bt_Atual)
        Me.GroupBox1.Controls.Add(Me.Tb_Decap)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Tb_Cor)
        Me.GroupBox1.Controls.Add(Me.Tb_RefJan)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Tb_Tamanho)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Tb_Matricula)
        Me.GroupBox1.Controls.Add(Me.Tb_Modelo)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Tb_Marca)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Vend_Fim)
        Me.GroupBox1.Controls.Add(Me.Tb_Ven_Fim)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Vend_Ini)
        Me.GroupBox1.Controls.Add(Me.Tb_Ven_Ini)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Cl_Fim)
        Me.GroupBox1.Controls.Add(Me.Tb_Cl_Fim)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Cl_Ini)
        Me.GroupBox1.Controls.Add(Me.Tb_Cl_Ini)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lb_UltData)
        Me.GroupBox1.Controls.Add(Me.lb_PrData)
        Me.GroupBox1.Controls.Add(Me.dtp_UltData)
        Me.GroupBox1.Controls.Add(Me.dtp_PrData)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(1587, 99)
        Me.GroupBox1.TabIndex = 848
        Me.GroupBox1.TabStop = False
        '
        'Cb_Terminadas
        '
        Me.Cb_Terminadas.AutoSize = True
        Me.Cb_Terminadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Cb_Terminadas.Location = New System.Drawing.Point(1280, 65)
        Me.Cb_Terminadas.Name = "Cb_Terminadas"
        Me.Cb_Terminadas.Size = New System.Drawing.Size(96, 17)
        Me.Cb_Terminadas.TabIndex = 867
        Me.Cb_Terminadas.Text = "Terminadas     "
        Me.Cb_Terminadas.UseVisualStyleBackColor = True
        '
        'Cb_Pendentes
        '
        Me.Cb_Pendentes.AutoSize = True
        Me.Cb_Pendentes.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Cb_Pendentes.Location = New System.Drawing.Point(1152, 65)
        Me.Cb_Pendentes.Name = "Cb_Pendentes"
        Me.Cb_Pendentes.Size = New System.Drawing.Size(95, 17)
        Me.Cb_Pendentes.TabIndex = 866
        Me.Cb_Pendentes.Text = "Pendentes      "
        Me.Cb_Pendentes.UseVisualStyleBackColor = True
        '
        'bt_Atual
        '
        Me.bt_Atual.Location = New System.Drawing.Point(1152, 12)
        Me.bt_Atual.Name = "bt_Atual"
        Me.bt_Atual.Size = New System.Drawing.Size(75, 23)
        Me.bt_Atual.TabIndex = 862
        Me.bt_Atual.Text = "&Atualizar"
        Me.bt_Atual.UseVisualStyleBackColor = True
        '
        'Tb_Decap
        '
        Me.Tb_Decap.Location = New System.Drawing.Point(1076, 65)
        Me.Tb_Decap.MaxLength = 50
        Me.Tb_Decap.Name = "Tb_Decap"
        Me.Tb_Decap.Size = New System.Drawing.Size(29, 20)
        Me.Tb_Decap.TabIndex = 861
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(1009, 65)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 20)
        Me.Label13.TabIndex = 860
        Me.Label13.Text = "Decapagem"
        '
        'Tb_Cor
        '
        Me.Tb_Cor.Location = New System.Drawing.Point(809, 65)
        Me.Tb_Cor.MaxLength = 50
        Me.Tb_Cor.Name = "Tb_Cor"
        Me.Tb_Cor.Size = New System.Drawing.Size(185, 20)
        Me.Tb_Cor.TabIndex = 859
        '
        'Tb_RefJan
        '
        Me.Tb_RefJan.Location = New System.Drawing.Point(809, 40)
        Me.Tb_RefJan.MaxLength = 50
        Me.Tb_RefJan.Name = "Tb_RefJan"
        Me.Tb_RefJan.Size = New System.Drawing.Size(185, 20)
        Me.Tb_RefJan.TabIndex = 858
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(748, 65)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 20)
        Me.Label10.TabIndex = 857
        Me.Label10.Text = "Cor"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(748, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(61, 20)
        Me.Label11.TabIndex = 856
        Me.Label11.Text = "Ref.Jantes"
        '
        'Tb_Tamanho
        '
        Me.Tb_Tamanho.Location = New System.Drawing.Point(809, 15)
        Me.Tb_Tamanho.MaxLength = 50
        Me.Tb_Tamanho.Name = "Tb_Tamanho"
        Me.Tb_Tamanho.Size = New System.Drawing.Size(185, 20)
        Me.Tb_Tamanho.TabIndex = 855
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(748, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(55, 20)
        Me.Label12.TabIndex = 854
        Me.Label12.Text = "Tamanho"
        '
        'Tb_Matricula
        '
        Me.Tb_Matricula.Location = New System.Drawing.Point(532, 65)
        Me.Tb_Matricula.MaxLength = 50
        Me.Tb_Matricula.Name = "Tb_Matricula"
        Me.Tb_Matricula.Size = New System.Drawing.Size(185, 20)
        Me.Tb_Matricula.TabIndex = 853
        '
        'Tb_Modelo
        '
        Me.Tb_Modelo.Location = New System.Drawing.Point(532, 40)
        Me.Tb_Modelo.MaxLength = 50
        Me.Tb_Modelo.Name = "Tb_Modelo"
        Me.Tb_Modelo.Size = New System.Drawing.Size(185, 20)
        Me.Tb_Modelo.TabIndex = 852
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(471, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 20)
        Me.Label9.TabIndex = 851
        Me.Label9.Text = "Matrícula"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(471, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 20)
        Me.Label8.TabIndex = 850
        Me.Label8.Text = "Modelo"
        '
        'Tb_Marca
        '
        Me.Tb_Marca.Location = New System.Drawing.Point(532, 15)
        Me.Tb_Marca.MaxLength = 50
        Me.Tb_Marca.Name = "Tb_Marca"
        Me.Tb_Marca.Size = New System.Drawing.Size(185, 20)
        Me.Tb_Marca.TabIndex = 849
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(471, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 20)
        Me.Label7.TabIndex = 848
        Me.Label7.Text = "Marca"
        '
        'Bt_Lista_Vend_Fim
        '
        Me.Bt_Lista_Vend_Fim.CausesValidation = False
        Me.Bt_Lista_Vend_Fim.Location = New System.Drawing.Point(417, 65)
        Me.Bt_Lista_Vend_Fim.Name = "Bt_Lista_Vend_Fim"
        Me.Bt_Lista_Vend_Fim.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Vend_Fim.TabIndex = 847
        Me.Bt_Lista_Vend_Fim.TabStop = False
        Me.Bt_Lista_Vend_Fim.Text = "..."
        Me.Bt_Lista_Vend_Fim.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Vend_Fim.UseVisualStyleBackColor = True
        '
        'Tb_Ven_Fim
        '
        Me.Tb_Ven_Fim.Location = New System.Drawing.Point(314, 65)
        Me.Tb_Ven_Fim.MaxLength = 15
        Me.Tb_Ven_Fim.Name = "Tb_Ven_Fim"
        Me.Tb_Ven_Fim.Size = New System.Drawing.Size(102, 20)
        Me.Tb_Ven_Fim.TabIndex = 845
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(248, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 20)
        Me.Label5.TabIndex = 846
        Me.Label5.Text = "Com. Final"
        '
        'Bt_Lista_Vend_Ini
        '
        Me.Bt_Lista_Vend_Ini.CausesValidation = False
        Me.Bt_Lista_Vend_Ini.Location = New System.Drawing.Point(179, 66)
        Me.Bt_Lista_Vend_Ini.Name = "Bt_Lista_Vend_Ini"
        Me.Bt_Lista_Vend_Ini.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Vend_Ini.TabIndex = 844
        Me.Bt_Lista_Vend_Ini.TabStop = False
        Me.Bt_Lista_Vend_Ini.Text = "..."
        Me.Bt_Lista_Vend_Ini.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Vend_Ini.UseVisualStyleBackColor = True
        '
        'Tb_Ven_Ini
        '
        Me.Tb_Ven_Ini.Location = New System.Drawing.Point(76, 66)
        Me.Tb_Ven_Ini.MaxLength = 15
        Me.Tb_Ven_Ini.Name = "Tb_Ven_Ini"
        Me.Tb_Ven_Ini.Size = New System.Drawing.Size(102, 20)
        Me.Tb_Ven_Ini.TabIndex = 842
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 20)
        Me.Label4.TabIndex = 843
        Me.Label4.Text = "Com. Inicial"
        '
        'Bt_Lista_Cl_Fim
        '
        Me.Bt_Lista_Cl_Fim.CausesValidation = False
        Me.Bt_Lista_Cl_Fim.Location = New System.Drawing.Point(417, 40)
        Me.Bt_Lista_Cl_Fim.Name = "Bt_Lista_Cl_Fim"
        Me.Bt_Lista_Cl_Fim.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Cl_Fim.TabIndex = 841
        Me.Bt_Lista_Cl_Fim.TabStop = False
        Me.Bt_Lista_Cl_Fim.Text = "..."
        Me.Bt_Lista_Cl_Fim.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Cl_Fim.UseVisualStyleBackColor = True
        '
        'Tb_Cl_Fim
        '
        Me.Tb_Cl_Fim.Location = New System.Drawing.Point(314, 40)
        Me.Tb_Cl_Fim.MaxLength = 15
        Me.Tb_Cl_Fim.Name = "Tb_Cl_Fim"
        Me.Tb_Cl_Fim.Size = New System.Drawing.Size(102, 20)
        Me.Tb_Cl_Fim.TabIndex = 840
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(248, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 839
        Me.Label2.Text = "Cliente Final"
        '
        'Bt_Lista_Cl_Ini
        '
        Me.Bt_Lista_Cl_Ini.CausesValidation = False
        Me.Bt_Lista_Cl_Ini.Location = New System.Drawing.Point(179, 40)
        Me.Bt_Lista_Cl_Ini.Name = "Bt_Lista_Cl_Ini"
        Me.Bt_Lista_Cl_Ini.Size = New System.Drawing.Size(21, 21)
        Me.Bt_Lista_Cl_Ini.TabIndex = 838
        Me.Bt_Lista_Cl_Ini.TabStop = False
        Me.Bt_Lista_Cl_Ini.Text = "..."
        Me.Bt_Lista_Cl_Ini.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Cl_Ini.UseVisualStyleBackColor = True
        '
        'Tb_Cl_Ini
        '
        Me.Tb_Cl_Ini.Location = New System.Drawing.Point(76, 40)
        Me.Tb_Cl_Ini.MaxLength = 15
        Me.Tb_Cl_Ini.Name = "Tb_Cl_Ini"
        Me.Tb_Cl_Ini.Size = New System.Drawing.Size(102, 20)
        Me.Tb_Cl_Ini.TabIndex = 836
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 20)
        Me.Label3.TabIndex = 837
        Me.Label3.Text = "Cliente Inicial"
        '
        'lb_UltData
        '
        Me.lb_UltData.Location = New System.Drawing.Point(248, 16)
        Me.lb_UltData.Name = "lb_UltData"
        Me.lb_UltData.Size = New System.Drawing.Size(55, 20)
        Me.lb_UltData.TabIndex = 835
        Me.lb_UltData.Text = "Data Final"
        '
        'lb_PrData
        '
        Me.lb_PrData.Location = New System.Drawing.Point(7, 17)
        Me.lb_PrData.Name = "lb_PrData"
        Me.lb_PrData.Size = New System.Drawing.Size(65, 20)
        Me.lb_PrData.TabIndex = 834
        Me.lb_PrData.Text = "Data Inicial"
        '
        'dtp_UltData
        '
        Me.dtp_UltData.Checked = False
        Me.dtp_UltData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_UltData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_UltData.Location = New System.Drawing.Point(314, 15)
        Me.dtp_UltData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_UltData.Name = "dtp_UltData"
        Me.dtp_UltData.Size = New System.Drawing.Size(102, 20)
        Me.dtp_UltData.TabIndex = 833
        '
        'dtp_PrData
        '
        Me.dtp_PrData.Checked = False
        Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_PrData.Location = New System.Drawing.Point(76, 15)
        Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_PrData.Name = "dtp_PrData"
        Me.dtp_PrData.Size = New System.Drawing.Size(102, 20)
        Me.dtp_PrData.TabIndex = 832
        '
        'FrmMapaProducao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1599, 702)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.bt_Imp)
        Me.Controls.Add(Me.Bt_Ecra)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.btCancGerar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMapaProducao"
        Me.Text = "Mapa de Produção"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents bt_Imp As System.Windows.Forms.Button
    Friend WithEvents Bt_Ecra As System.Windows.Forms.Button
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents btCancGerar As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_Lista_Vend_Ini As System.Windows.Forms.Button
    Friend WithEvents Tb_Ven_Ini As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Bt_Lista_Cl_Fim As System.Windows.Forms.Button
    Friend WithEvents Tb_Cl_Fim As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Bt_Lista_Cl_Ini As System.Windows.Forms.Button
    Friend WithEvents Tb_Cl_Ini As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lb_UltData As System.Windows.Forms.Label
    Friend WithEvents lb_PrData As System.Windows.Forms.Label
    Friend WithEvents dtp_UltData As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtp_PrData As System.Windows.Forms.DateTimePicker
    Friend WithEvents Bt_Lista_Vend_Fim As System.Windows.Forms.Button
    Friend WithEvents Tb_Ven_Fim As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Tb_Cor As System.Windows.Forms.TextBox
    Friend WithEvents Tb_RefJan As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Tb_Tamanho As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Tb_Matricula As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Modelo As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Tb_Marca As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Tb_Decap As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents bt_Atual As System.Windows.Forms.Button
    Friend WithEvents Cb_Pendentes As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_Terminadas As System.Windows.Forms.CheckBox
End Class
