<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapaAnual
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MapaAnual))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Tb_Ano = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
        Me.Bt_sair = New System.Windows.Forms.Button
        Me.btCancGerar = New System.Windows.Forms.Button
        Me.Bt_Excel = New System.Windows.Forms.Button
        Me.bt_Imp = New System.Windows.Forms.Button
        Me.Bt_Ecra = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Tb_Ano)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(1469, 46)
        Me.GroupBox1.TabIndex = 828
        Me.GroupBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(1361, 20)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 14)
        Me.Label6.TabIndex = 830
        Me.Label6.Text = "Pasta"
        '
        'Tb_Ano
        '
        Me.Tb_Ano.Location = New System.Drawing.Point(43, 16)
        Me.Tb_Ano.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Tb_Ano.MaxLength = 4
        Me.Tb_Ano.Name = "Tb_Ano"
        Me.Tb_Ano.Size = New System.Drawing.Size(52, 20)
        Me.Tb_Ano.TabIndex = 829
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 20)
        Me.Label3.TabIndex = 828
        Me.Label3.Text = "Ano"
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grid.Location = New System.Drawing.Point(5, 58)
        Me.Grid.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(1468, 395)
        Me.Grid.TabIndex = 829
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(1399, 462)
        Me.Bt_sair.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(74, 23)
        Me.Bt_sair.TabIndex = 830
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'btCancGerar
        '
        Me.btCancGerar.Location = New System.Drawing.Point(247, 462)
        Me.btCancGerar.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(74, 23)
        Me.btCancGerar.TabIndex = 831
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Location = New System.Drawing.Point(167, 462)
        Me.Bt_Excel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Excel.TabIndex = 832
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'bt_Imp
        '
        Me.bt_Imp.Location = New System.Drawing.Point(85, 462)
        Me.bt_Imp.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bt_Imp.Name = "bt_Imp"
        Me.bt_Imp.Size = New System.Drawing.Size(74, 23)
        Me.bt_Imp.TabIndex = 841
        Me.bt_Imp.Text = "&Imprimir"
        Me.bt_Imp.UseVisualStyleBackColor = True
        '
        'Bt_Ecra
        '
        Me.Bt_Ecra.Location = New System.Drawing.Point(5, 462)
        Me.Bt_Ecra.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Ecra.Name = "Bt_Ecra"
        Me.Bt_Ecra.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Ecra.TabIndex = 840
        Me.Bt_Ecra.Text = "&Ecrã"
        Me.Bt_Ecra.UseVisualStyleBackColor = True
        '
        'MapaAnual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1477, 493)
        Me.Controls.Add(Me.bt_Imp)
        Me.Controls.Add(Me.Bt_Ecra)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MapaAnual"
        Me.Text = "Mapa Anual Custos"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Tb_Ano As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents btCancGerar As System.Windows.Forms.Button
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents bt_Imp As System.Windows.Forms.Button
    Friend WithEvents Bt_Ecra As System.Windows.Forms.Button
End Class
