<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.btnSetup = New System.Windows.Forms.Button()
        Me.pnlTotal = New System.Windows.Forms.Panel()
        Me.cbMailSize = New System.Windows.Forms.ComboBox()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.pnlView1 = New System.Windows.Forms.Panel()
        Me.lbCustomerName = New メール便計算システム.ListBoxEX()
        Me.pnltxtCustomerCD = New System.Windows.Forms.Panel()
        Me.lblCustomer = New System.Windows.Forms.Label()
        Me.txtCustomerCD = New System.Windows.Forms.TextBox()
        Me.dgvView = New メール便計算システム.DataGridViewEX()
        Me.pnlMenu.SuspendLayout()
        Me.pnlTotal.SuspendLayout()
        Me.pnlView1.SuspendLayout()
        Me.pnltxtCustomerCD.SuspendLayout()
        CType(Me.dgvView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMenu
        '
        Me.pnlMenu.Controls.Add(Me.btnHelp)
        Me.pnlMenu.Controls.Add(Me.btnExit)
        Me.pnlMenu.Controls.Add(Me.btnAbout)
        Me.pnlMenu.Controls.Add(Me.btnSetup)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlMenu.Location = New System.Drawing.Point(0, 378)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(718, 52)
        Me.pnlMenu.TabIndex = 4
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(248, 16)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(112, 24)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "ヘルプ"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(600, 16)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(112, 24)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "終了"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnAbout
        '
        Me.btnAbout.Location = New System.Drawing.Point(128, 16)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(112, 24)
        Me.btnAbout.TabIndex = 2
        Me.btnAbout.Text = "バージョン情報"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'btnSetup
        '
        Me.btnSetup.Location = New System.Drawing.Point(8, 16)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(112, 24)
        Me.btnSetup.TabIndex = 1
        Me.btnSetup.Text = "設定"
        Me.btnSetup.UseVisualStyleBackColor = True
        '
        'pnlTotal
        '
        Me.pnlTotal.Controls.Add(Me.cbMailSize)
        Me.pnlTotal.Controls.Add(Me.txtTotal)
        Me.pnlTotal.Controls.Add(Me.lblTotal)
        Me.pnlTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTotal.Location = New System.Drawing.Point(0, 336)
        Me.pnlTotal.Name = "pnlTotal"
        Me.pnlTotal.Size = New System.Drawing.Size(718, 42)
        Me.pnlTotal.TabIndex = 2
        '
        'cbMailSize
        '
        Me.cbMailSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMailSize.FormattingEnabled = True
        Me.cbMailSize.Location = New System.Drawing.Point(16, 16)
        Me.cbMailSize.Name = "cbMailSize"
        Me.cbMailSize.Size = New System.Drawing.Size(176, 20)
        Me.cbMailSize.TabIndex = 1
        '
        'txtTotal
        '
        Me.txtTotal.BackColor = System.Drawing.Color.White
        Me.txtTotal.Location = New System.Drawing.Point(600, 16)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(112, 19)
        Me.txtTotal.TabIndex = 1
        Me.txtTotal.TabStop = False
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(560, 19)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(29, 12)
        Me.lblTotal.TabIndex = 0
        Me.lblTotal.Text = "合計"
        '
        'pnlView1
        '
        Me.pnlView1.Controls.Add(Me.lbCustomerName)
        Me.pnlView1.Controls.Add(Me.pnltxtCustomerCD)
        Me.pnlView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlView1.Location = New System.Drawing.Point(0, 0)
        Me.pnlView1.Name = "pnlView1"
        Me.pnlView1.Padding = New System.Windows.Forms.Padding(16, 0, 16, 0)
        Me.pnlView1.Size = New System.Drawing.Size(208, 336)
        Me.pnlView1.TabIndex = 1
        '
        'lbCustomerName
        '
        Me.lbCustomerName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbCustomerName.FormattingEnabled = True
        Me.lbCustomerName.ItemHeight = 12
        Me.lbCustomerName.Location = New System.Drawing.Point(16, 48)
        Me.lbCustomerName.Name = "lbCustomerName"
        Me.lbCustomerName.Size = New System.Drawing.Size(176, 280)
        Me.lbCustomerName.TabIndex = 2
        '
        'pnltxtCustomerCD
        '
        Me.pnltxtCustomerCD.Controls.Add(Me.lblCustomer)
        Me.pnltxtCustomerCD.Controls.Add(Me.txtCustomerCD)
        Me.pnltxtCustomerCD.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltxtCustomerCD.Location = New System.Drawing.Point(16, 0)
        Me.pnltxtCustomerCD.Name = "pnltxtCustomerCD"
        Me.pnltxtCustomerCD.Size = New System.Drawing.Size(176, 48)
        Me.pnltxtCustomerCD.TabIndex = 1
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Location = New System.Drawing.Point(0, 8)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(29, 12)
        Me.lblCustomer.TabIndex = 2
        Me.lblCustomer.Text = "顧客"
        '
        'txtCustomerCD
        '
        Me.txtCustomerCD.Location = New System.Drawing.Point(0, 24)
        Me.txtCustomerCD.Name = "txtCustomerCD"
        Me.txtCustomerCD.Size = New System.Drawing.Size(176, 19)
        Me.txtCustomerCD.TabIndex = 1
        '
        'dgvView
        '
        Me.dgvView.AllowUserToAddRows = False
        Me.dgvView.AllowUserToDeleteRows = False
        Me.dgvView.AllowUserToResizeRows = False
        Me.dgvView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvView.Location = New System.Drawing.Point(208, 0)
        Me.dgvView.Name = "dgvView"
        Me.dgvView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvView.RowTemplate.Height = 21
        Me.dgvView.ShowCellToolTips = False
        Me.dgvView.ShowEditingIcon = False
        Me.dgvView.Size = New System.Drawing.Size(510, 336)
        Me.dgvView.TabIndex = 3
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(718, 430)
        Me.Controls.Add(Me.dgvView)
        Me.Controls.Add(Me.pnlView1)
        Me.Controls.Add(Me.pnlTotal)
        Me.Controls.Add(Me.pnlMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlTotal.ResumeLayout(False)
        Me.pnlTotal.PerformLayout()
        Me.pnlView1.ResumeLayout(False)
        Me.pnltxtCustomerCD.ResumeLayout(False)
        Me.pnltxtCustomerCD.PerformLayout()
        CType(Me.dgvView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnAbout As System.Windows.Forms.Button
    Friend WithEvents btnSetup As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents pnlTotal As System.Windows.Forms.Panel
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents pnlView1 As System.Windows.Forms.Panel
    Friend WithEvents dgvView As メール便計算システム.DataGridViewEX
    Friend WithEvents cbMailSize As System.Windows.Forms.ComboBox
    Friend WithEvents pnltxtCustomerCD As System.Windows.Forms.Panel
    Friend WithEvents txtCustomerCD As System.Windows.Forms.TextBox
    Friend WithEvents lbCustomerName As メール便計算システム.ListBoxEX
    Friend WithEvents lblCustomer As System.Windows.Forms.Label

End Class
