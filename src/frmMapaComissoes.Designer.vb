<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapaComissoes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMapaComissoes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_Recibo = New System.Windows.Forms.RadioButton()
        Me.Rb_Recolha = New System.Windows.Forms.RadioButton()
        Me.Lb_Com_F = New System.Windows.Forms.Label()
        Me.Lb_Com_I = New System.Windows.Forms.Label()
        Me.Bt_Com_F = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tb_Com_F = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Bt_Com_I = New System.Windows.Forms.Button()
        Me.Tb_Com_I = New System.Windows.Forms.TextBox()
        Me.Cb_Mes_F = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_Ano = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cb_Mes_I = New System.Windows.Forms.ComboBox()
        Me.Bt_Excel = New System.Windows.Forms.Button()
        Me.Bt_cancelar = New System.Windows.Forms.Button()
        Me.Bt_Ecra = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.GrelhaImp = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.bt_Imp = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GrelhaImp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_Recibo)
        Me.GroupBox1.Controls.Add(Me.Rb_Recolha)
        Me.GroupBox1.Controls.Add(Me.Lb_Com_F)
        Me.GroupBox1.Controls.Add(Me.Lb_Com_I)
        Me.GroupBox1.Controls.Add(Me.Bt_Com_F)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Tb_Com_F)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Bt_Com_I)
        Me.GroupBox1.Controls.Add(Me.Tb_Com_I)
        Me.GroupBox1.Controls.Add(Me.Cb_Mes_F)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cb_Ano)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cb_Mes_I)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(776, 154)
        Me.GroupBox1.TabIndex = 823
        Me.GroupBox1.TabStop = False
        '
        'Rb_Recibo
        '
        Me.Rb_Recibo.AutoSize = True
        Me.Rb_Recibo.Location = New System.Drawing.Point(701, 116)
        Me.Rb_Recibo.Name = "Rb_Recibo"
        Me.Rb_Recibo.Size = New System.Drawing.Size(64, 17)
        Me.Rb_Recibo.TabIndex = 831
        Me.Rb_Recibo.TabStop = True
        Me.Rb_Recibo.Text = "Recibos"
        Me.Rb_Recibo.UseVisualStyleBackColor = True
        '
        'Rb_Recolha
        '
        Me.Rb_Recolha.AutoSize = True
        Me.Rb_Recolha.Location = New System.Drawing.Point(625, 116)
        Me.Rb_Recolha.Name = "Rb_Recolha"
        Me.Rb_Recolha.Size = New System.Drawing.Size(70, 17)
        Me.Rb_Recolha.TabIndex = 830
        Me.Rb_Recolha.TabStop = True
        Me.Rb_Recolha.Text = "Recolhas"
        Me.Rb_Recolha.UseVisualStyleBackColor = True
        '
        'Lb_Com_F
        '
        Me.Lb_Com_F.Location = New System.Drawing.Point(507, 71)
        Me.Lb_Com_F.Name = "Lb_Com_F"
        Me.Lb_Com_F.Size = New System.Drawing.Size(188, 20)
        Me.Lb_Com_F.TabIndex = 829
        Me.Lb_Com_F.Text = "Grupo"
        Me.Lb_Com_F.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Com_I
        '
        Me.Lb_Com_I.Location = New System.Drawing.Point(507, 27)
        Me.Lb_Com_I.Name = "Lb_Com_I"
        Me.Lb_Com_I.Size = New System.Drawing.Size(188, 20)
        Me.Lb_Com_I.TabIndex = 828
        Me.Lb_Com_I.Text = "Grupo"
        Me.Lb_Com_I.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Com_F
        '
        Me.Bt_Com_F.CausesValidation = False
        Me.Bt_Com_F.Location = New System.Drawing.Point(441, 71)
        Me.Bt_Com_F.Name = "Bt_Com_F"
        Me.Bt_Com_F.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Com_F.TabIndex = 827
        Me.Bt_Com_F.TabStop = False
        Me.Bt_Com_F.Text = "..."
        Me.Bt_Com_F.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Com_F.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(242, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 20)
        Me.Label4.TabIndex = 826
        Me.Label4.Text = "Ult. Comercial"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Com_F
        '
        Me.Tb_Com_F.Location = New System.Drawing.Point(339, 72)
        Me.Tb_Com_F.MaxLength = 20
        Me.Tb_Com_F.Name = "Tb_Com_F"
        Me.Tb_Com_F.Size = New System.Drawing.Size(100, 20)
        Me.Tb_Com_F.TabIndex = 825
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(242, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 20)
        Me.Label3.TabIndex = 824
        Me.Label3.Text = "1º Comercial"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Com_I
        '
        Me.Bt_Com_I.CausesValidation = False
        Me.Bt_Com_I.Location = New System.Drawing.Point(441, 27)
        Me.Bt_Com_I.Name = "Bt_Com_I"
        Me.Bt_Com_I.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Com_I.TabIndex = 823
        Me.Bt_Com_I.TabStop = False
        Me.Bt_Com_I.Text = "..."
        Me.Bt_Com_I.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Com_I.UseVisualStyleBackColor = True
        '
        'Tb_Com_I
        '
        Me.Tb_Com_I.Location = New System.Drawing.Point(339, 28)
        Me.Tb_Com_I.MaxLength = 20
        Me.Tb_Com_I.Name = "Tb_Com_I"
        Me.Tb_Com_I.Size = New System.Drawing.Size(100, 20)
        Me.Tb_Com_I.TabIndex = 822
        '
        'Cb_Mes_F
        '
        Me.Cb_Mes_F.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Mes_F.FormattingEnabled = True
        Me.Cb_Mes_F.Location = New System.Drawing.Point(66, 112)
        Me.Cb_Mes_F.Name = "Cb_Mes_F"
        Me.Cb_Mes_F.Size = New System.Drawing.Size(88, 21)
        Me.Cb_Mes_F.TabIndex = 821
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(11, 113)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 20)
        Me.Label2.TabIndex = 820
        Me.Label2.Text = "Ult. Mês"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cb_Ano
        '
        Me.cb_Ano.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Ano.FormattingEnabled = True
        Me.cb_Ano.Location = New System.Drawing.Point(66, 28)
        Me.cb_Ano.Name = "cb_Ano"
        Me.cb_Ano.Size = New System.Drawing.Size(54, 21)
        Me.cb_Ano.TabIndex = 816
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 20)
        Me.Label1.TabIndex = 819
        Me.Label1.Text = "1º Mês"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(11, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 20)
        Me.Label8.TabIndex = 817
        Me.Label8.Text = "Ano"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cb_Mes_I
        '
        Me.cb_Mes_I.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Mes_I.FormattingEnabled = True
        Me.cb_Mes_I.Location = New System.Drawing.Point(66, 69)
        Me.cb_Mes_I.Name = "cb_Mes_I"
        Me.cb_Mes_I.Size = New System.Drawing.Size(88, 21)
        Me.cb_Mes_I.TabIndex = 818
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Location = New System.Drawing.Point(174, 172)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Excel.TabIndex = 834
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'Bt_cancelar
        '
        Me.Bt_cancelar.CausesValidation = False
        Me.Bt_cancelar.Location = New System.Drawing.Point(255, 172)
        Me.Bt_cancelar.Name = "Bt_cancelar"
        Me.Bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_cancelar.TabIndex = 835
        Me.Bt_cancelar.Text = "Ca&ncelar"
        Me.Bt_cancelar.UseVisualStyleBackColor = True
        '
        'Bt_Ecra
        '
        Me.Bt_Ecra.Location = New System.Drawing.Point(12, 172)
        Me.Bt_Ecra.Name = "Bt_Ecra"
        Me.Bt_Ecra.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Ecra.TabIndex = 833
        Me.Bt_Ecra.Text = "&Ecrã"
        Me.Bt_Ecra.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(713, 172)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 836
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'GrelhaImp
        '
        Me.GrelhaImp.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.GrelhaImp.BackColor = System.Drawing.SystemColors.Control
        Me.GrelhaImp.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrelhaImp.Location = New System.Drawing.Point(794, 26)
        Me.GrelhaImp.Name = "GrelhaImp"
        Me.GrelhaImp.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.GrelhaImp.Size = New System.Drawing.Size(148, 140)
        Me.GrelhaImp.TabIndex = 837
        Me.GrelhaImp.TableDescriptor.Appearance.GroupCaptionRowHeaderCell.AutoCompleteInEditMode = Syncfusion.Windows.Forms.Grid.GridComboSelectionOptions.None
        Me.GrelhaImp.Text = "GridGroupingControl1"
        Me.GrelhaImp.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
        Me.GrelhaImp.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.GrelhaImp.UseRightToLeftCompatibleTextBox = True
        Me.GrelhaImp.VersionInfo = "16.4460.0.42"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(679, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 15)
        Me.Label6.TabIndex = 838
        Me.Label6.Text = "Pasta"
        '
        'bt_Imp
        '
        Me.bt_Imp.Location = New System.Drawing.Point(93, 171)
        Me.bt_Imp.Name = "bt_Imp"
        Me.bt_Imp.Size = New System.Drawing.Size(75, 23)
        Me.bt_Imp.TabIndex = 839
        Me.bt_Imp.Text = "&Imprimir"
        Me.bt_Imp.UseVisualStyleBackColor = True
        '
        'frmMapaComissoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(793, 202)
        Me.Controls.Add(Me.bt_Imp)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GrelhaImp)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.Bt_cancelar)
        Me.Controls.Add(Me.Bt_Ecra)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMapaComissoes"
        Me.Text = "Mapa Comissões"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GrelhaImp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_Com_F As System.Windows.Forms.Label
    Friend WithEvents Lb_Com_I As System.Windows.Forms.Label
    Friend WithEvents Bt_Com_F As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tb_Com_F As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Bt_Com_I As System.Windows.Forms.Button
    Friend WithEvents Tb_Com_I As System.Windows.Forms.TextBox
    Friend WithEvents Cb_Mes_F As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cb_Ano As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cb_Mes_I As System.Windows.Forms.ComboBox
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents Bt_cancelar As System.Windows.Forms.Button
    Friend WithEvents Bt_Ecra As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents GrelhaImp As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Rb_Recibo As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Recolha As System.Windows.Forms.RadioButton
    Friend WithEvents bt_Imp As System.Windows.Forms.Button
End Class
