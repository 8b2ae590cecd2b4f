<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMapaDetalhe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMapaDetalhe))
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Excel = New System.Windows.Forms.Button()
        Me.bt_Imp = New System.Windows.Forms.Button()
        Me.Bt_Ecra = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 5)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(950, 419)
        Me.Grid.TabIndex = 0
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(880, 436)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 831
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Location = New System.Drawing.Point(164, 436)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Excel.TabIndex = 833
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'bt_Imp
        '
        Me.bt_Imp.Location = New System.Drawing.Point(85, 436)
        Me.bt_Imp.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bt_Imp.Name = "bt_Imp"
        Me.bt_Imp.Size = New System.Drawing.Size(74, 23)
        Me.bt_Imp.TabIndex = 843
        Me.bt_Imp.Text = "&Imprimir"
        Me.bt_Imp.UseVisualStyleBackColor = True
        '
        'Bt_Ecra
        '
        Me.Bt_Ecra.Location = New System.Drawing.Point(5, 436)
        Me.Bt_Ecra.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Ecra.Name = "Bt_Ecra"
        Me.Bt_Ecra.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Ecra.TabIndex = 842
        Me.Bt_Ecra.Text = "&Ecrã"
        Me.Bt_Ecra.UseVisualStyleBackColor = True
        '
        'FrmMapaDetalhe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 468)
        Me.Controls.Add(Me.bt_Imp)
        Me.Controls.Add(Me.Bt_Ecra)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMapaDetalhe"
        Me.Text = "FrmMapaDetalhe"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents bt_Imp As System.Windows.Forms.Button
    Friend WithEvents Bt_Ecra As System.Windows.Forms.Button
End Class
