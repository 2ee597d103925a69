Partial Class toolForm2
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button01 = New System.Windows.Forms.Button()
        Me.Button03 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button06 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button05 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button02 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button09 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button04 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.dgv2 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.reg_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveFromRegistryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BrowseThisFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToClipboardAndSaveLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.hosts_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenWithNotepadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToClipboardAndSaveLogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.event_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToClipboardAndSaveLogToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.blank_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToClipboardAndSaveLogToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.dgv2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.reg_menu.SuspendLayout()
        Me.hosts_menu.SuspendLayout()
        Me.event_menu.SuspendLayout()
        Me.blank_menu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dgv2, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(984, 561)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button21, Me.Button01, Me.Button03, Me.Button17, Me.Button06, Me.Button18, Me.Button05, Me.Button12, Me.Button02, Me.Button11, Me.Button10, Me.Button09, Me.Button20, Me.Button14, Me.Button04, Me.Button19, Me.Button15, Me.TextBox1})
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(978, 64)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'Button21
        '
        Me.Button21.Name = "Button21"
        Me.Button21.TabIndex = 0
        Me.Button21.Text = "System Information"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button01
        '
        Me.Button01.Name = "Button01"
        Me.Button01.TabIndex = 1
        Me.Button01.Text = "Uninstall"
        Me.Button01.UseVisualStyleBackColor = True
        '
        'Button03
        '
        Me.Button03.Name = "Button03"
        Me.Button03.TabIndex = 2
        Me.Button03.Text = "Drivers"
        Me.Button03.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Name = "Button17"
        Me.Button17.TabIndex = 3
        Me.Button17.Text = "Known DLLs"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button06
        '
        Me.Button06.Name = "Button06"
        Me.Button06.TabIndex = 4
        Me.Button06.Text = "Taskbar Toolbars"
        Me.Button06.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Name = "Button18"
        Me.Button18.TabIndex = 5
        Me.Button18.Text = "Protocol Handlers"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button05
        '
        Me.Button05.Name = "Button05"
        Me.Button05.TabIndex = 6
        Me.Button05.Text = "MSConfig Startup"
        Me.Button05.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Name = "Button12"
        Me.Button12.TabIndex = 7
        Me.Button12.Text = "NameSpace"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button02
        '
        Me.Button02.Name = "Button02"
        Me.Button02.TabIndex = 8
        Me.Button02.Text = "Hosts"
        Me.Button02.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Name = "Button11"
        Me.Button11.TabIndex = 9
        Me.Button11.Text = "Zone Map"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Name = "Button10"
        Me.Button10.TabIndex = 10
        Me.Button10.Text = "Allowed Pop-ups"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button09
        '
        Me.Button09.Name = "Button09"
        Me.Button09.TabIndex = 11
        Me.Button09.Text = "ActiveX"
        Me.Button09.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Name = "Button20"
        Me.Button20.TabIndex = 12
        Me.Button20.Text = "IE Add-ons (Ext)"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Name = "Button14"
        Me.Button14.TabIndex = 13
        Me.Button14.Text = "Send To"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button04
        '
        Me.Button04.Name = "Button04"
        Me.Button04.TabIndex = 14
        Me.Button04.Text = "Firewall Rules"
        Me.Button04.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Name = "Button19"
        Me.Button19.TabIndex = 15
        Me.Button19.Text = "Winsock"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Name = "Button15"
        Me.Button15.TabIndex = 16
        Me.Button15.Text = "TCP Connections"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 21)
        Me.TextBox1.TabIndex = 17
        '
        'dgv2
        '
        Me.dgv2.AllowUserToAddRows = False
        Me.dgv2.AllowUserToDeleteRows = False
        Me.dgv2.BackgroundColor = System.Drawing.Color.White
        Me.dgv2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.dgv2.ContextMenuStrip = Me.reg_menu
        Me.dgv2.Location = New System.Drawing.Point(3, 73)
        Me.dgv2.MultiSelect = False
        Me.dgv2.Name = "dgv2"
        Me.dgv2.ReadOnly = True
        Me.dgv2.RowHeadersVisible = False
        Me.dgv2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv2.Size = New System.Drawing.Size(978, 485)
        Me.dgv2.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.DefaultCellStyle.NullValue = Nothing
        Me.Column1.HeaderText = ""
        Me.Column1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 24
        '
        'reg_menu
        '
        Me.reg_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveFromRegistryToolStripMenuItem, Me.BrowseThisFileToolStripMenuItem, Me.ToolStripSeparator1, Me.CopyToClipboardAndSaveLogToolStripMenuItem})
        Me.reg_menu.Name = "reg_menu"
        '
        'RemoveFromRegistryToolStripMenuItem
        '
        Me.RemoveFromRegistryToolStripMenuItem.Name = "RemoveFromRegistryToolStripMenuItem"
        Me.RemoveFromRegistryToolStripMenuItem.Text = "Remove from Registry"
        '
        'BrowseThisFileToolStripMenuItem
        '
        Me.BrowseThisFileToolStripMenuItem.Name = "BrowseThisFileToolStripMenuItem"
        Me.BrowseThisFileToolStripMenuItem.Text = "Browse this file"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'CopyToClipboardAndSaveLogToolStripMenuItem
        '
        Me.CopyToClipboardAndSaveLogToolStripMenuItem.Name = "CopyToClipboardAndSaveLogToolStripMenuItem"
        Me.CopyToClipboardAndSaveLogToolStripMenuItem.Text = "Copy to Clipboard and Save Log"
        '
        'hosts_menu
        '
        Me.hosts_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenWithNotepadToolStripMenuItem, Me.ToolStripSeparator2, Me.CopyToClipboardAndSaveLogToolStripMenuItem1})
        Me.hosts_menu.Name = "hosts_menu"
        '
        'OpenWithNotepadToolStripMenuItem
        '
        Me.OpenWithNotepadToolStripMenuItem.Name = "OpenWithNotepadToolStripMenuItem"
        Me.OpenWithNotepadToolStripMenuItem.Text = "Open with Notepad"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'CopyToClipboardAndSaveLogToolStripMenuItem1
        '
        Me.CopyToClipboardAndSaveLogToolStripMenuItem1.Name = "CopyToClipboardAndSaveLogToolStripMenuItem1"
        Me.CopyToClipboardAndSaveLogToolStripMenuItem1.Text = "Copy to Clipboard and Save Log"
        '
        'event_menu
        '
        Me.event_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator3, Me.CopyToClipboardAndSaveLogToolStripMenuItem2})
        Me.event_menu.Name = "event_menu"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Clear All Event Log"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'CopyToClipboardAndSaveLogToolStripMenuItem2
        '
        Me.CopyToClipboardAndSaveLogToolStripMenuItem2.Name = "CopyToClipboardAndSaveLogToolStripMenuItem2"
        Me.CopyToClipboardAndSaveLogToolStripMenuItem2.Text = "Copy to Clipboard and Save Log"
        '
        'blank_menu
        '
        Me.blank_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardAndSaveLogToolStripMenuItem4})
        Me.blank_menu.Name = "blank_menu"
        '
        'CopyToClipboardAndSaveLogToolStripMenuItem4
        '
        Me.CopyToClipboardAndSaveLogToolStripMenuItem4.Name = "CopyToClipboardAndSaveLogToolStripMenuItem4"
        Me.CopyToClipboardAndSaveLogToolStripMenuItem4.Text = "Copy to Clipboard and Save Log"
        '
        'toolForm2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "toolForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Extension Tools"
        Me.reg_menu.ResumeLayout(False)
        Me.hosts_menu.ResumeLayout(False)
        Me.event_menu.ResumeLayout(False)
        Me.blank_menu.ResumeLayout(False)
        CType(Me.dgv2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
