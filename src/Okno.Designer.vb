Partial Public Class Okno
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Okno))
        Me.ControlPanel = New System.Windows.Forms.Panel()
        Me.Status = New System.Windows.Forms.Label()
        Me.Seznam_DMS = New System.Windows.Forms.ListView()
        Me.Sloupec_Handle = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Sloupec_Typ = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Sloupec_SN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Sloupec_FW = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Tlacitko_Update = New System.Windows.Forms.Button()
        Me.Tlacitko_Scan = New System.Windows.Forms.Button()
        Me.Obsah = New System.Windows.Forms.Panel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label_Obsah = New System.Windows.Forms.Label()
        Me.PanelHelp = New System.Windows.Forms.Panel()
        Me.LinkLabelBack = New System.Windows.Forms.LinkLabel()
        Me.Help = New System.Windows.Forms.RichTextBox()
        Me.UpdatePanel = New System.Windows.Forms.Panel()
        Me.UpdateMessage = New System.Windows.Forms.Label()
        Me.UpdateStatus = New System.Windows.Forms.Label()
        Me.UpdateProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Tlacitko_OK = New System.Windows.Forms.Button()
        Me.BW = New System.ComponentModel.BackgroundWorker()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ControlPanel.SuspendLayout()
        Me.Obsah.SuspendLayout()
        Me.PanelHelp.SuspendLayout()
        Me.UpdatePanel.SuspendLayout()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'ControlPanel
        '
        Me.ControlPanel.Controls.Add(Me.Status)
        Me.ControlPanel.Controls.Add(Me.Seznam_DMS)
        Me.ControlPanel.Controls.Add(Me.Tlacitko_Update)
        Me.ControlPanel.Controls.Add(Me.Tlacitko_Scan)
        Me.ControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlPanel.Location = New System.Drawing.Point(5, 5)
        Me.ControlPanel.Name = "ControlPanel"
        Me.ControlPanel.Size = New System.Drawing.Size(406, 277)
        Me.ControlPanel.TabIndex = 0
        '
        'Status
        '
        Me.Status.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Status.BackColor = System.Drawing.SystemColors.Window
        Me.Status.Location = New System.Drawing.Point(5, 147)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(396, 13)
        Me.Status.TabIndex = 4
        Me.Status.Text = "str_refreshing"
        Me.Status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Seznam_DMS
        '
        Me.Seznam_DMS.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Seznam_DMS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Sloupec_Handle, Me.Sloupec_Typ, Me.Sloupec_SN, Me.Sloupec_FW})
        Me.Seznam_DMS.FullRowSelect = True
        Me.Seznam_DMS.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Seznam_DMS.HideSelection = False
        Me.Seznam_DMS.Location = New System.Drawing.Point(0, 49)
        Me.Seznam_DMS.MultiSelect = False
        Me.Seznam_DMS.Name = "Seznam_DMS"
        Me.Seznam_DMS.Scrollable = False
        Me.Seznam_DMS.Size = New System.Drawing.Size(406, 180)
        Me.Seznam_DMS.TabIndex = 3
        Me.Seznam_DMS.UseCompatibleStateImageBehavior = False
        Me.Seznam_DMS.View = System.Windows.Forms.View.Details
        '
        'Sloupec_Handle
        '
        Me.Sloupec_Handle.DisplayIndex = 3
        Me.Sloupec_Handle.Text = "Handle"
        Me.Sloupec_Handle.Width = 0
        '
        'Sloupec_Typ
        '
        Me.Sloupec_Typ.DisplayIndex = 0
        Me.Sloupec_Typ.Text = "str_Type"
        Me.Sloupec_Typ.Width = 136
        '
        'Sloupec_SN
        '
        Me.Sloupec_SN.DisplayIndex = 1
        Me.Sloupec_SN.Text = "str_SN"
        Me.Sloupec_SN.Width = 136
        '
        'Sloupec_FW
        '
        Me.Sloupec_FW.DisplayIndex = 2
        Me.Sloupec_FW.Text = "str_FW"
        Me.Sloupec_FW.Width = 136
        '
        'Tlacitko_Update
        '
        Me.Tlacitko_Update.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Tlacitko_Update.Enabled = False
        Me.Tlacitko_Update.Location = New System.Drawing.Point(123, 242)
        Me.Tlacitko_Update.Name = "Tlacitko_Update"
        Me.Tlacitko_Update.Size = New System.Drawing.Size(160, 23)
        Me.Tlacitko_Update.TabIndex = 1
        Me.Tlacitko_Update.TabStop = False
        Me.Tlacitko_Update.Text = "str_UPDATE"
        Me.Tlacitko_Update.UseVisualStyleBackColor = True
        '
        'Tlacitko_Scan
        '
        Me.Tlacitko_Scan.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Tlacitko_Scan.Location = New System.Drawing.Point(123, 13)
        Me.Tlacitko_Scan.Name = "Tlacitko_Scan"
        Me.Tlacitko_Scan.Size = New System.Drawing.Size(160, 23)
        Me.Tlacitko_Scan.TabIndex = 0
        Me.Tlacitko_Scan.TabStop = False
        Me.Tlacitko_Scan.Text = "str_SCAN"
        Me.Tlacitko_Scan.UseVisualStyleBackColor = True
        '
        'Obsah
        '
        Me.Obsah.BackColor = System.Drawing.SystemColors.Window
        Me.Obsah.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Obsah.Controls.Add(Me.LinkLabel4)
        Me.Obsah.Controls.Add(Me.LinkLabel3)
        Me.Obsah.Controls.Add(Me.LinkLabel2)
        Me.Obsah.Controls.Add(Me.LinkLabel1)
        Me.Obsah.Controls.Add(Me.Label_Obsah)
        Me.Obsah.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Obsah.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Obsah.Location = New System.Drawing.Point(5, 5)
        Me.Obsah.Name = "Obsah"
        Me.Obsah.Size = New System.Drawing.Size(216, 277)
        Me.Obsah.TabIndex = 8
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(3, 78)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(68, 13)
        Me.LinkLabel4.TabIndex = 4
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "str_Help_4"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(3, 63)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(68, 13)
        Me.LinkLabel3.TabIndex = 3
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "str_Help_3"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(3, 48)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(68, 13)
        Me.LinkLabel2.TabIndex = 2
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "str_Help_2"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(3, 33)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(68, 13)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "str_Help_1"
        '
        'Label_Obsah
        '
        Me.Label_Obsah.AutoSize = True
        Me.Label_Obsah.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label_Obsah.Location = New System.Drawing.Point(3, 5)
        Me.Label_Obsah.Name = "Label_Obsah"
        Me.Label_Obsah.Size = New System.Drawing.Size(119, 16)
        Me.Label_Obsah.TabIndex = 0
        Me.Label_Obsah.Text = "str_Help_Obsah"
        '
        'PanelHelp
        '
        Me.PanelHelp.BackColor = System.Drawing.SystemColors.Window
        Me.PanelHelp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelHelp.Controls.Add(Me.LinkLabelBack)
        Me.PanelHelp.Controls.Add(Me.Help)
        Me.PanelHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelHelp.Location = New System.Drawing.Point(5, 5)
        Me.PanelHelp.Name = "PanelHelp"
        Me.PanelHelp.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelHelp.Size = New System.Drawing.Size(216, 277)
        Me.PanelHelp.TabIndex = 9
        '
        'LinkLabelBack
        '
        Me.LinkLabelBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LinkLabelBack.Location = New System.Drawing.Point(5, 255)
        Me.LinkLabelBack.Name = "LinkLabelBack"
        Me.LinkLabelBack.Size = New System.Drawing.Size(202, 13)
        Me.LinkLabelBack.TabIndex = 6
        Me.LinkLabelBack.TabStop = True
        Me.LinkLabelBack.Text = "str_Help_Back"
        Me.LinkLabelBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Window
        Me.Help.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.Location = New System.Drawing.Point(5, 5)
        Me.Help.Name = "Help"
        Me.Help.ReadOnly = True
        Me.Help.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Help.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.Help.Size = New System.Drawing.Size(202, 263)
        Me.Help.TabIndex = 5
        Me.Help.Text = ""
        '
        'UpdatePanel
        '
        Me.UpdatePanel.Controls.Add(Me.UpdateMessage)
        Me.UpdatePanel.Controls.Add(Me.UpdateStatus)
        Me.UpdatePanel.Controls.Add(Me.UpdateProgressBar)
        Me.UpdatePanel.Controls.Add(Me.Tlacitko_OK)
        Me.UpdatePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UpdatePanel.Location = New System.Drawing.Point(5, 5)
        Me.UpdatePanel.Name = "UpdatePanel"
        Me.UpdatePanel.Size = New System.Drawing.Size(406, 277)
        Me.UpdatePanel.TabIndex = 4
        '
        'UpdateMessage
        '
        Me.UpdateMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.UpdateMessage.ForeColor = System.Drawing.Color.DarkRed
        Me.UpdateMessage.Location = New System.Drawing.Point(10, 98)
        Me.UpdateMessage.Name = "UpdateMessage"
        Me.UpdateMessage.Size = New System.Drawing.Size(391, 133)
        Me.UpdateMessage.TabIndex = 10
        Me.UpdateMessage.Text = "str_Warning / str_Result_Ok / str_Result_Err"
        '
        'UpdateStatus
        '
        Me.UpdateStatus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UpdateStatus.AutoSize = True
        Me.UpdateStatus.Location = New System.Drawing.Point(10, 26)
        Me.UpdateStatus.Name = "UpdateStatus"
        Me.UpdateStatus.Size = New System.Drawing.Size(123, 13)
        Me.UpdateStatus.TabIndex = 9
        Me.UpdateStatus.Text = "str_Loading/str_Finished"
        '
        'UpdateProgressBar
        '
        Me.UpdateProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateProgressBar.Location = New System.Drawing.Point(10, 45)
        Me.UpdateProgressBar.Name = "UpdateProgressBar"
        Me.UpdateProgressBar.Size = New System.Drawing.Size(391, 23)
        Me.UpdateProgressBar.TabIndex = 8
        '
        'Tlacitko_OK
        '
        Me.Tlacitko_OK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Tlacitko_OK.Location = New System.Drawing.Point(123, 242)
        Me.Tlacitko_OK.Name = "Tlacitko_OK"
        Me.Tlacitko_OK.Size = New System.Drawing.Size(160, 23)
        Me.Tlacitko_OK.TabIndex = 7
        Me.Tlacitko_OK.TabStop = False
        Me.Tlacitko_OK.Text = "OK"
        Me.Tlacitko_OK.UseVisualStyleBackColor = True
        '
        'BW
        '
        Me.BW.WorkerReportsProgress = True
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.ControlPanel)
        Me.SplitContainer.Panel1.Controls.Add(Me.UpdatePanel)
        Me.SplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(5)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer.Panel2.Controls.Add(Me.Obsah)
        Me.SplitContainer.Panel2.Controls.Add(Me.PanelHelp)
        Me.SplitContainer.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer.Size = New System.Drawing.Size(643, 287)
        Me.SplitContainer.SplitterDistance = 416
        Me.SplitContainer.SplitterWidth = 1
        Me.SplitContainer.TabIndex = 8
        Me.SplitContainer.TabStop = False
        '
        'Okno
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(643, 287)
        Me.Controls.Add(Me.SplitContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Okno"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "str_Titulek"
        Me.ControlPanel.ResumeLayout(False)
        Me.Obsah.ResumeLayout(False)
        Me.Obsah.PerformLayout()
        Me.PanelHelp.ResumeLayout(False)
        Me.UpdatePanel.ResumeLayout(False)
        Me.UpdatePanel.PerformLayout()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
