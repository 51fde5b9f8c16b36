<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetup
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャ      は、Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  コード エディターーを使って、変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlView = New System.Windows.Forms.Panel()
        Me.pnlCustomer = New System.Windows.Forms.Panel()
        Me.cbCustomerName = New メール便計算システム.ComboBoxEX()
        Me.lblCustomer = New System.Windows.Forms.Label()
        Me.txtCustomerCD = New System.Windows.Forms.TextBox()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.cbCategory = New System.Windows.Forms.ComboBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.dgvView = New メール便計算システム.DataGridViewEX()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.pnlView.SuspendLayout()
        Me.pnlCustomer.SuspendLayout()
        CType(Me.dgvView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlView
        '
        Me.pnlView.Controls.Add(Me.btnAdd)
        Me.pnlView.Controls.Add(Me.pnlCustomer)
        Me.pnlView.Controls.Add(Me.lblCategory)
        Me.pnlView.Controls.Add(Me.cbCategory)
        Me.pnlView.Controls.Add(Me.btnDelete)
        Me.pnlView.Controls.Add(Me.btnExit)
        Me.pnlView.Controls.Add(Me.btnExport)
        Me.pnlView.Controls.Add(Me.btnImport)
        Me.pnlView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlView.Location = New System.Drawing.Point(0, 0)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Padding = New System.Windows.Forms.Padding(16, 16, 16, 0)
        Me.pnlView.Size = New System.Drawing.Size(208, 373)
        Me.pnlView.TabIndex = 2
        '
        'pnlCustomer
        '
        Me.pnlCustomer.Controls.Add(Me.cbCustomerName)
        Me.pnlCustomer.Controls.Add(Me.lblCustomer)
        Me.pnlCustomer.Controls.Add(Me.txtCustomerCD)
        Me.pnlCustomer.Location = New System.Drawing.Point(16, 64)
        Me.pnlCustomer.Name = "pnlCustomer"
        Me.pnlCustomer.Size = New System.Drawing.Size(176, 80)
        Me.pnlCustomer.TabIndex = 28
        '
        'cbCustomerName
        '
        Me.cbCustomerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCustomerName.FormattingEnabled = True
        Me.cbCustomerName.Location = New System.Drawing.Point(0, 56)
        Me.cbCustomerName.Name = "cbCustomerName"
        Me.cbCustomerName.Size = New System.Drawing.Size(176, 20)
        Me.cbCustomerName.TabIndex = 26
        '
        'lblCustomer
        '
        Me.lblCustomer.AutoSize = True
        Me.lblCustomer.Location = New System.Drawing.Point(0, 8)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(29, 12)
        Me.lblCustomer.TabIndex = 25
        Me.lblCustomer.Text = "顧客"
        '
        'txtCustomerCD
        '
        Me.txtCustomerCD.Location = New System.Drawing.Point(0, 32)
        Me.txtCustomerCD.Name = "txtCustomerCD"
        Me.txtCustomerCD.Size = New System.Drawing.Size(176, 19)
        Me.txtCustomerCD.TabIndex = 27
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(16, 16)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(53, 12)
        Me.lblCategory.TabIndex = 23
        Me.lblCategory.Text = "設定情報"
        '
        'cbCategory
        '
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.FormattingEnabled = True
        Me.cbCategory.Location = New System.Drawing.Point(16, 40)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Size = New System.Drawing.Size(176, 20)
        Me.cbCategory.TabIndex = 24
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(16, 216)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(176, 24)
        Me.btnDelete.TabIndex = 22
        Me.btnDelete.Text = "削除(&D)"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(16, 328)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(176, 25)
        Me.btnExit.TabIndex = 20
        Me.btnExit.Text = "終了(&X)"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(16, 288)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(176, 24)
        Me.btnExport.TabIndex = 21
        Me.btnExport.Text = "エクスポート(&E)"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(16, 256)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(176, 24)
        Me.btnImport.TabIndex = 20
        Me.btnImport.Text = "インポート(&I)"
        Me.btnImport.UseVisualStyleBackColor = True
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
        Me.dgvView.Size = New System.Drawing.Size(406, 373)
        Me.dgvView.TabIndex = 3
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(16, 184)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(176, 24)
        Me.btnAdd.TabIndex = 29
        Me.btnAdd.Text = "追加(&A)"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'dlgSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 373)
        Me.Controls.Add(Me.dgvView)
        Me.Controls.Add(Me.pnlView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定"
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        Me.pnlCustomer.ResumeLayout(False)
        Me.pnlCustomer.PerformLayout()
        CType(Me.dgvView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents cbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents dgvView As メール便計算システム.DataGridViewEX
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents cbCustomerName As メール便計算システム.ComboBoxEX
    Friend WithEvents pnlCustomer As System.Windows.Forms.Panel
    Friend WithEvents txtCustomerCD As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
End Class
