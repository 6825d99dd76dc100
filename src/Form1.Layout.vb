Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.mlab = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.p3 = New System.Windows.Forms.Panel()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.ms = New System.Windows.Forms.MenuStrip()
        Me.fms = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDxFFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_sep = New System.Windows.Forms.ToolStripSeparator()
        Me.mi_slot1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mi_slot7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.igarc = New System.Windows.Forms.ToolStripMenuItem()
        Me.igelli = New System.Windows.Forms.ToolStripMenuItem()
        Me.igellic = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sbcm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.hcm = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.odsl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.hlent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAndEraseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveAllDisplayedPointEntitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveAllDisplayedCircleEntitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InputDrawingEntitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.DetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutMisaTroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.VisitWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rtf = New System.Windows.Forms.CheckedListBox()
        Me.p2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.llab = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tcent = New System.Windows.Forms.ListBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.olab = New System.Windows.Forms.Label()
        Me.pbar = New System.Windows.Forms.ProgressBar()
        Me.ppan = New System.Windows.Forms.Panel()
        Me.pbt = New System.Windows.Forms.Label()
        Me.pb_main = New System.Windows.Forms.PictureBox()
        Me.plab = New System.Windows.Forms.Label()
        Me.p3.SuspendLayout()
        Me.ms.SuspendLayout()
        Me.p2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ppan.SuspendLayout()
        CType(Me.pb_main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mlab
        '
        Me.mlab.BackColor = System.Drawing.Color.Transparent
        Me.mlab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mlab.ForeColor = System.Drawing.Color.Green
        Me.mlab.Location = New System.Drawing.Point(488, 2)
        Me.mlab.Name = "mlab"
        Me.mlab.Padding = New System.Windows.Forms.Padding(1)
        Me.mlab.Size = New System.Drawing.Size(296, 19)
        Me.mlab.TabIndex = 17
        Me.mlab.Text = "   "
        Me.mlab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 70)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 20)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Add as a Center Layer"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.Location = New System.Drawing.Point(5, 73)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(105, 20)
        Me.Button10.TabIndex = 18
        Me.Button10.Text = "Zoom All"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.Location = New System.Drawing.Point(5, 92)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(105, 20)
        Me.Button9.TabIndex = 16
        Me.Button9.Text = "Pick Centre"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(5, 54)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(105, 20)
        Me.Button8.TabIndex = 15
        Me.Button8.Text = "Zoom Window"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'p3
        '
        Me.p3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.p3.Controls.Add(Me.Button5)
        Me.p3.Controls.Add(Me.Button10)
        Me.p3.Controls.Add(Me.Button9)
        Me.p3.Controls.Add(Me.Button7)
        Me.p3.Controls.Add(Me.Button4)
        Me.p3.Controls.Add(Me.Button6)
        Me.p3.Controls.Add(Me.Button8)
        Me.p3.Controls.Add(Me.Button2)
        Me.p3.Controls.Add(Me.Button3)
        Me.p3.Location = New System.Drawing.Point(200, 191)
        Me.p3.Name = "p3"
        Me.p3.Size = New System.Drawing.Size(116, 115)
        Me.p3.TabIndex = 13
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(0, 14)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(25, 25)
        Me.Button5.TabIndex = 10
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.Location = New System.Drawing.Point(24, 28)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(25, 25)
        Me.Button7.TabIndex = 12
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(48, 14)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(25, 25)
        Me.Button4.TabIndex = 9
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(24, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(25, 25)
        Me.Button6.TabIndex = 11
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(73, 27)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 26)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "OUT"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(73, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 26)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "IN"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ofd
        '
        Me.ofd.FileName = "OpenFileDialog1"
        '
        'ms
        '
        Me.ms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fms, Me.ToolsToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.ToolsToolStripMenuItem2, Me.ToolsToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.ms.Location = New System.Drawing.Point(0, 0)
        Me.ms.Name = "ms"
        Me.ms.Size = New System.Drawing.Size(784, 24)
        Me.ms.TabIndex = 10
        Me.ms.Text = "MenuStrip1"
        '
        'fms
        '
        Me.fms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenDxFFileToolStripMenuItem, Me.ToolStripSeparator8, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripSeparator3, Me.ToolStripMenuItem1, Me.ToolStripSeparator2, Me.ToolStripMenuItem5, Me.ToolStripSeparator9, Me.QuitToolStripMenuItem, Me.mi_sep, Me.mi_slot1, Me.mi_slot2, Me.mi_slot3, Me.mi_slot4, Me.mi_slot5, Me.mi_slot6, Me.mi_slot7})
        Me.fms.Name = "fms"
        Me.fms.Size = New System.Drawing.Size(42, 20)
        Me.fms.Text = "Files"
        '
        'OpenDxFFileToolStripMenuItem
        '
        Me.OpenDxFFileToolStripMenuItem.Name = "OpenDxFFileToolStripMenuItem"
        Me.OpenDxFFileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenDxFFileToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.OpenDxFFileToolStripMenuItem.Text = "Import and Convert DxF File..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(269, 22)
        Me.ToolStripMenuItem3.Text = "Open Plan Builder File..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(269, 22)
        Me.ToolStripMenuItem4.Text = "Save Plan Builder File..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(269, 22)
        Me.ToolStripMenuItem1.Text = "Export as PDA aqx File..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(266, 6)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(269, 22)
        Me.ToolStripMenuItem5.Text = "Clear the File Log"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(266, 6)
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.QuitToolStripMenuItem.Text = "Quit"
        '
        'mi_sep
        '
        Me.mi_sep.Name = "mi_sep"
        Me.mi_sep.Size = New System.Drawing.Size(266, 6)
        '
        'mi_slot1
        '
        Me.mi_slot1.Name = "mi_slot1"
        Me.mi_slot1.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot1.Text = "ss1"
        '
        'mi_slot2
        '
        Me.mi_slot2.Name = "mi_slot2"
        Me.mi_slot2.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot2.Text = "ss2"
        '
        'mi_slot3
        '
        Me.mi_slot3.Name = "mi_slot3"
        Me.mi_slot3.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot3.Text = "ss3"
        '
        'mi_slot4
        '
        Me.mi_slot4.Name = "mi_slot4"
        Me.mi_slot4.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot4.Text = "ss4"
        '
        'mi_slot5
        '
        Me.mi_slot5.Name = "mi_slot5"
        Me.mi_slot5.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot5.Text = "ss5"
        '
        'mi_slot6
        '
        Me.mi_slot6.Name = "mi_slot6"
        Me.mi_slot6.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot6.Text = "ss6"
        '
        'mi_slot7
        '
        Me.mi_slot7.Name = "mi_slot7"
        Me.mi_slot7.Size = New System.Drawing.Size(269, 22)
        Me.mi_slot7.Text = "ss7"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripSeparator4, Me.ToolStripMenuItem9})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.ToolsToolStripMenuItem.Text = "Settings"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(186, 22)
        Me.ToolStripMenuItem6.Text = "Switch all Layers On"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(186, 22)
        Me.ToolStripMenuItem7.Text = "Switch all Layers Off"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(186, 22)
        Me.ToolStripMenuItem8.Text = "Invert Layer Selection"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(183, 6)
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.igarc, Me.igelli, Me.igellic})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(186, 22)
        Me.ToolStripMenuItem9.Text = "Advanced"
        '
        'igarc
        '
        Me.igarc.CheckOnClick = True
        Me.igarc.Name = "igarc"
        Me.igarc.Size = New System.Drawing.Size(240, 22)
        Me.igarc.Text = "Ignore Arc Line Conversion"
        '
        'igelli
        '
        Me.igelli.CheckOnClick = True
        Me.igelli.Name = "igelli"
        Me.igelli.Size = New System.Drawing.Size(240, 22)
        Me.igelli.Text = "Ignore Ellipse Line Conversion"
        '
        'igellic
        '
        Me.igellic.CheckOnClick = True
        Me.igellic.Name = "igellic"
        Me.igellic.Size = New System.Drawing.Size(240, 22)
        Me.igellic.Text = "Ignore Ellipse Circle Conversion"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbcm, Me.ToolStripSeparator11, Me.hcm, Me.ToolStripSeparator12, Me.odsl, Me.ToolStripSeparator13, Me.hlent})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.SettingsToolStripMenuItem.Text = "Display"
        '
        'sbcm
        '
        Me.sbcm.CheckOnClick = True
        Me.sbcm.Name = "sbcm"
        Me.sbcm.Size = New System.Drawing.Size(218, 22)
        Me.sbcm.Text = "Show Block Insert Positions"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(215, 6)
        '
        'hcm
        '
        Me.hcm.CheckOnClick = True
        Me.hcm.Name = "hcm"
        Me.hcm.Size = New System.Drawing.Size(218, 22)
        Me.hcm.Text = "Hide Tree Centre Marks"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(215, 6)
        '
        'odsl
        '
        Me.odsl.CheckOnClick = True
        Me.odsl.Name = "odsl"
        Me.odsl.Size = New System.Drawing.Size(218, 22)
        Me.odsl.Text = "Only Show Selected Layer"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(215, 6)
        '
        'hlent
        '
        Me.hlent.CheckOnClick = True
        Me.hlent.Name = "hlent"
        Me.hlent.Size = New System.Drawing.Size(218, 22)
        Me.hlent.Text = "Highlight Entities"
        '
        'ToolsToolStripMenuItem2
        '
        Me.ToolsToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectAndEraseToolStripMenuItem, Me.ToolStripSeparator5, Me.RemoveAllDisplayedPointEntitiesToolStripMenuItem, Me.RemoveAllDisplayedCircleEntitiesToolStripMenuItem})
        Me.ToolsToolStripMenuItem2.Name = "ToolsToolStripMenuItem2"
        Me.ToolsToolStripMenuItem2.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem2.Text = "Tools"
        '
        'SelectAndEraseToolStripMenuItem
        '
        Me.SelectAndEraseToolStripMenuItem.Name = "SelectAndEraseToolStripMenuItem"
        Me.SelectAndEraseToolStripMenuItem.Size = New System.Drawing.Size(262, 22)
        Me.SelectAndEraseToolStripMenuItem.Text = "Select and Erase"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(259, 6)
        '
        'RemoveAllDisplayedPointEntitiesToolStripMenuItem
        '
        Me.RemoveAllDisplayedPointEntitiesToolStripMenuItem.Name = "RemoveAllDisplayedPointEntitiesToolStripMenuItem"
        Me.RemoveAllDisplayedPointEntitiesToolStripMenuItem.Size = New System.Drawing.Size(262, 22)
        Me.RemoveAllDisplayedPointEntitiesToolStripMenuItem.Text = "Remove All Displayed Point Entities"
        '
        'RemoveAllDisplayedCircleEntitiesToolStripMenuItem
        '
        Me.RemoveAllDisplayedCircleEntitiesToolStripMenuItem.Name = "RemoveAllDisplayedCircleEntitiesToolStripMenuItem"
        Me.RemoveAllDisplayedCircleEntitiesToolStripMenuItem.Size = New System.Drawing.Size(262, 22)
        Me.RemoveAllDisplayedCircleEntitiesToolStripMenuItem.Text = "Remove All Displayed Circle Entities"
        '
        'ToolsToolStripMenuItem1
        '
        Me.ToolsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InputDrawingEntitiesToolStripMenuItem, Me.ToolStripSeparator10, Me.DetailsToolStripMenuItem})
        Me.ToolsToolStripMenuItem1.Name = "ToolsToolStripMenuItem1"
        Me.ToolsToolStripMenuItem1.Size = New System.Drawing.Size(54, 20)
        Me.ToolsToolStripMenuItem1.Text = "Details"
        '
        'InputDrawingEntitiesToolStripMenuItem
        '
        Me.InputDrawingEntitiesToolStripMenuItem.Name = "InputDrawingEntitiesToolStripMenuItem"
        Me.InputDrawingEntitiesToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.InputDrawingEntitiesToolStripMenuItem.Text = "Input Drawing Entities"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(194, 6)
        '
        'DetailsToolStripMenuItem
        '
        Me.DetailsToolStripMenuItem.Name = "DetailsToolStripMenuItem"
        Me.DetailsToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.DetailsToolStripMenuItem.Text = "Output Drawing Details"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutMisaTroToolStripMenuItem, Me.ToolStripSeparator7, Me.ToolStripMenuItem2, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripSeparator1, Me.VisitWebsiteToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutMisaTroToolStripMenuItem
        '
        Me.AboutMisaTroToolStripMenuItem.Name = "AboutMisaTroToolStripMenuItem"
        Me.AboutMisaTroToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AboutMisaTroToolStripMenuItem.Text = "About ValbeFen Plan Builder"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(226, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.ToolStripMenuItem2.Text = "Conversion Process Help"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(229, 22)
        Me.ToolStripMenuItem10.Text = "Entity Reduction Help"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(229, 22)
        Me.ToolStripMenuItem11.Text = "Limitations"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(226, 6)
        '
        'VisitWebsiteToolStripMenuItem
        '
        Me.VisitWebsiteToolStripMenuItem.Name = "VisitWebsiteToolStripMenuItem"
        Me.VisitWebsiteToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.VisitWebsiteToolStripMenuItem.Text = "Visit Website"
        '
        'rtf
        '
        Me.rtf.BackColor = System.Drawing.Color.Beige
        Me.rtf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtf.FormattingEnabled = True
        Me.rtf.HorizontalScrollbar = True
        Me.rtf.Location = New System.Drawing.Point(0, 0)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(174, 304)
        Me.rtf.TabIndex = 11
        '
        'p2
        '
        Me.p2.BackColor = System.Drawing.Color.Transparent
        Me.p2.Controls.Add(Me.rtf)
        Me.p2.Controls.Add(Me.Panel3)
        Me.p2.Controls.Add(Me.Panel6)
        Me.p2.Controls.Add(Me.Panel1)
        Me.p2.Dock = System.Windows.Forms.DockStyle.Left
        Me.p2.Location = New System.Drawing.Point(0, 24)
        Me.p2.Name = "p2"
        Me.p2.Size = New System.Drawing.Size(174, 540)
        Me.p2.TabIndex = 12
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Wheat
        Me.Panel3.Controls.Add(Me.Button14)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.llab)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 309)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(174, 93)
        Me.Panel3.TabIndex = 13
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.PapayaWhip
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button14.Location = New System.Drawing.Point(152, 66)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(16, 24)
        Me.Button14.TabIndex = 20
        Me.Button14.Text = "?"
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(39, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Selected Layer"
        '
        'llab
        '
        Me.llab.BackColor = System.Drawing.Color.White
        Me.llab.Location = New System.Drawing.Point(0, 18)
        Me.llab.Name = "llab"
        Me.llab.Size = New System.Drawing.Size(174, 45)
        Me.llab.TabIndex = 18
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Bisque
        Me.Panel6.Controls.Add(Me.Button12)
        Me.Panel6.Controls.Add(Me.Label4)
        Me.Panel6.Controls.Add(Me.tcent)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 402)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(174, 90)
        Me.Panel6.TabIndex = 14
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(2, 71)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(59, 19)
        Me.Button12.TabIndex = 21
        Me.Button12.Text = "Delete"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Centred Layers"
        '
        'tcent
        '
        Me.tcent.BackColor = System.Drawing.Color.White
        Me.tcent.FormattingEnabled = True
        Me.tcent.HorizontalScrollbar = True
        Me.tcent.Location = New System.Drawing.Point(0, 16)
        Me.tcent.Name = "tcent"
        Me.tcent.Size = New System.Drawing.Size(174, 56)
        Me.tcent.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Beige
        Me.Panel1.Controls.Add(Me.olab)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 492)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(174, 48)
        Me.Panel1.TabIndex = 15
        '
        'olab
        '
        Me.olab.BackColor = System.Drawing.Color.White
        Me.olab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.olab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.olab.ForeColor = System.Drawing.Color.DarkGreen
        Me.olab.Location = New System.Drawing.Point(0, 0)
        Me.olab.Name = "olab"
        Me.olab.Padding = New System.Windows.Forms.Padding(3)
        Me.olab.Size = New System.Drawing.Size(174, 48)
        Me.olab.TabIndex = 0
        Me.olab.Text = "Label1"
        Me.olab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(2, 74)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(411, 16)
        Me.pbar.TabIndex = 19
        '
        'ppan
        '
        Me.ppan.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ppan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ppan.Controls.Add(Me.pbt)
        Me.ppan.Controls.Add(Me.pbar)
        Me.ppan.Location = New System.Drawing.Point(196, 49)
        Me.ppan.Name = "ppan"
        Me.ppan.Size = New System.Drawing.Size(419, 95)
        Me.ppan.TabIndex = 20
        Me.ppan.Visible = False
        '
        'pbt
        '
        Me.pbt.Location = New System.Drawing.Point(4, 4)
        Me.pbt.Name = "pbt"
        Me.pbt.Size = New System.Drawing.Size(409, 67)
        Me.pbt.TabIndex = 20
        Me.pbt.Text = "Label6"
        '
        'pb_main
        '
        Me.pb_main.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pb_main.Location = New System.Drawing.Point(174, 24)
        Me.pb_main.Name = "pb_main"
        Me.pb_main.Size = New System.Drawing.Size(610, 540)
        Me.pb_main.TabIndex = 3
        Me.pb_main.TabStop = False
        '
        'plab
        '
        Me.plab.AutoSize = True
        Me.plab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.plab.Location = New System.Drawing.Point(376, 5)
        Me.plab.Name = "plab"
        Me.plab.Size = New System.Drawing.Size(28, 13)
        Me.plab.TabIndex = 8
        Me.plab.Text = "  >   "
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.mlab)
        Me.Controls.Add(Me.plab)
        Me.Controls.Add(Me.p3)
        Me.Controls.Add(Me.ppan)
        Me.Controls.Add(Me.pb_main)
        Me.Controls.Add(Me.p2)
        Me.Controls.Add(Me.ms)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.ms
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "Form1"
        Me.Text = "DXF Convertor"
        Me.p3.ResumeLayout(False)
        Me.ms.ResumeLayout(False)
        Me.ms.PerformLayout()
        Me.p2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ppan.ResumeLayout(False)
        CType(Me.pb_main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
