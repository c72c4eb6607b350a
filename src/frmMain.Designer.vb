Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdEditWTF = New System.Windows.Forms.Button
        Me.cmdSaveWTF = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdWTFOptions = New System.Windows.Forms.Button
        Me.cmdAboutWTF = New System.Windows.Forms.Button
        Me.cmdFindDownloadsDir = New System.Windows.Forms.Button
        Me.cmdFindThumbDir = New System.Windows.Forms.Button
        Me.cmdDeleteWTF = New System.Windows.Forms.Button
        Me.cmdRenameWTF = New System.Windows.Forms.Button
        Me.cmdCommitRenameWTF = New System.Windows.Forms.Button
        Me.cmdCancelRenameWTF = New System.Windows.Forms.Button
        Me.cmdLoadDir = New System.Windows.Forms.Button
        Me.rdoMisc = New System.Windows.Forms.RadioButton
        Me.rdoPoured = New System.Windows.Forms.RadioButton
        Me.rdoBrick = New System.Windows.Forms.RadioButton
        Me.rdoTile = New System.Windows.Forms.RadioButton
        Me.rdoStone = New System.Windows.Forms.RadioButton
        Me.rdoLino = New System.Windows.Forms.RadioButton
        Me.rdoWood = New System.Windows.Forms.RadioButton
        Me.rdoCarpet = New System.Windows.Forms.RadioButton
        Me.rdoPanelWall = New System.Windows.Forms.RadioButton
        Me.rdoTileWall = New System.Windows.Forms.RadioButton
        Me.rdoWallPaper = New System.Windows.Forms.RadioButton
        Me.rdoPaintWall = New System.Windows.Forms.RadioButton
        Me.rdoPouredWall = New System.Windows.Forms.RadioButton
        Me.rdoSidingWall = New System.Windows.Forms.RadioButton
        Me.rdoMasonWall = New System.Windows.Forms.RadioButton
        Me.rdoBrickWall = New System.Windows.Forms.RadioButton
        Me.txtIndexSize = New System.Windows.Forms.TextBox
        Me.txtResourceCount = New System.Windows.Forms.TextBox
        Me.lstSize = New System.Windows.Forms.ListBox
        Me.lstOffset = New System.Windows.Forms.ListBox
        Me.lstResources = New System.Windows.Forms.ListBox
        Me.lstGroups = New System.Windows.Forms.ListBox
        Me.lstInstance = New System.Windows.Forms.ListBox
        Me.lstInstance2 = New System.Windows.Forms.ListBox
        Me.txtPackagePath = New System.Windows.Forms.TextBox
        Me.lstDatFileNames = New System.Windows.Forms.ListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblBatchRename = New System.Windows.Forms.Label
        Me.cmdBatchRename = New System.Windows.Forms.Button
        Me.lblMakeCache = New System.Windows.Forms.Label
        Me.cmdMakeCache = New System.Windows.Forms.Button
        Me.cmdCloseWTFOptions = New System.Windows.Forms.Button
        Me.txtThumbDir = New System.Windows.Forms.TextBox
        Me.lblExplainThumbDir = New System.Windows.Forms.Label
        Me.chkWarningOff = New System.Windows.Forms.CheckBox
        Me.lblExplainWarnings = New System.Windows.Forms.Label
        Me.lblExplainDefaultDir = New System.Windows.Forms.Label
        Me.txtDownloadsDir = New System.Windows.Forms.TextBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.cdlOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.cdlSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.DriveListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.DirListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lstRecursive = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPrice = New System.Windows.Forms.TextBox
        Me.lblFloorSound = New System.Windows.Forms.Label
        Me.cmbFloorSound = New System.Windows.Forms.ComboBox
        Me.lstXOBJ = New System.Windows.Forms.ListBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lblNewWTFName = New System.Windows.Forms.Label
        Me.lblOldWTFName = New System.Windows.Forms.Label
        Me.txtNewWTFName = New System.Windows.Forms.TextBox
        Me.txtOldWTFName = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdEditWTF
        '
        Me.cmdEditWTF.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditWTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditWTF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditWTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditWTF.Image = CType(resources.GetObject("cmdEditWTF.Image"), System.Drawing.Image)
        Me.cmdEditWTF.Location = New System.Drawing.Point(8, 8)
        Me.cmdEditWTF.Name = "cmdEditWTF"
        Me.cmdEditWTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditWTF.Size = New System.Drawing.Size(67, 67)
        Me.cmdEditWTF.TabIndex = 9
        Me.cmdEditWTF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdEditWTF, "Edit This Wall Or Floor")
        '
        'cmdSaveWTF
        '
        Me.cmdSaveWTF.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveWTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveWTF.Enabled = False
        Me.cmdSaveWTF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveWTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveWTF.Image = CType(resources.GetObject("cmdSaveWTF.Image"), System.Drawing.Image)
        Me.cmdSaveWTF.Location = New System.Drawing.Point(568, 480)
        Me.cmdSaveWTF.Name = "cmdSaveWTF"
        Me.cmdSaveWTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveWTF.Size = New System.Drawing.Size(67, 67)
        Me.cmdSaveWTF.TabIndex = 7
        Me.cmdSaveWTF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdSaveWTF, "Save Current Wall/Floor/Terrain Paint")
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Location = New System.Drawing.Point(8, 480)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(67, 67)
        Me.cmdExit.TabIndex = 6
        Me.cmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdExit, "Exit This Program")
        '
        'cmdWTFOptions
        '
        Me.cmdWTFOptions.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWTFOptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWTFOptions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWTFOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWTFOptions.Image = CType(resources.GetObject("cmdWTFOptions.Image"), System.Drawing.Image)
        Me.cmdWTFOptions.Location = New System.Drawing.Point(80, 8)
        Me.cmdWTFOptions.Name = "cmdWTFOptions"
        Me.cmdWTFOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWTFOptions.Size = New System.Drawing.Size(67, 67)
        Me.cmdWTFOptions.TabIndex = 52
        Me.cmdWTFOptions.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdWTFOptions, "Configuration Options")
        '
        'cmdAboutWTF
        '
        Me.cmdAboutWTF.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAboutWTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAboutWTF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAboutWTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAboutWTF.Image = CType(resources.GetObject("cmdAboutWTF.Image"), System.Drawing.Image)
        Me.cmdAboutWTF.Location = New System.Drawing.Point(80, 480)
        Me.cmdAboutWTF.Name = "cmdAboutWTF"
        Me.cmdAboutWTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAboutWTF.Size = New System.Drawing.Size(67, 67)
        Me.cmdAboutWTF.TabIndex = 53
        Me.cmdAboutWTF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdAboutWTF, "About This Program")
        '
        'cmdFindDownloadsDir
        '
        Me.cmdFindDownloadsDir.Location = New System.Drawing.Point(424, 24)
        Me.cmdFindDownloadsDir.Name = "cmdFindDownloadsDir"
        Me.cmdFindDownloadsDir.Size = New System.Drawing.Size(24, 24)
        Me.cmdFindDownloadsDir.TabIndex = 2
        Me.cmdFindDownloadsDir.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdFindDownloadsDir, "Browse for a directory")
        '
        'cmdFindThumbDir
        '
        Me.cmdFindThumbDir.Location = New System.Drawing.Point(424, 128)
        Me.cmdFindThumbDir.Name = "cmdFindThumbDir"
        Me.cmdFindThumbDir.Size = New System.Drawing.Size(24, 24)
        Me.cmdFindThumbDir.TabIndex = 9
        Me.cmdFindThumbDir.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdFindThumbDir, "Browse for a directory")
        '
        'cmdDeleteWTF
        '
        Me.cmdDeleteWTF.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteWTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteWTF.Enabled = False
        Me.cmdDeleteWTF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteWTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteWTF.Image = CType(resources.GetObject("cmdDeleteWTF.Image"), System.Drawing.Image)
        Me.cmdDeleteWTF.Location = New System.Drawing.Point(432, 480)
        Me.cmdDeleteWTF.Name = "cmdDeleteWTF"
        Me.cmdDeleteWTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteWTF.Size = New System.Drawing.Size(67, 67)
        Me.cmdDeleteWTF.TabIndex = 77
        Me.cmdDeleteWTF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdDeleteWTF, "Delete This Wall/Floor/Terrain Paint")
        '
        'cmdRenameWTF
        '
        Me.cmdRenameWTF.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRenameWTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRenameWTF.Enabled = False
        Me.cmdRenameWTF.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRenameWTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRenameWTF.Image = CType(resources.GetObject("cmdRenameWTF.Image"), System.Drawing.Image)
        Me.cmdRenameWTF.Location = New System.Drawing.Point(500, 480)
        Me.cmdRenameWTF.Name = "cmdRenameWTF"
        Me.cmdRenameWTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRenameWTF.Size = New System.Drawing.Size(67, 67)
        Me.cmdRenameWTF.TabIndex = 78
        Me.ToolTip1.SetToolTip(Me.cmdRenameWTF, "Rename the Filename of This Wall/Floor/Terrain Paint")
        '
        'cmdCommitRenameWTF
        '
        Me.cmdCommitRenameWTF.Image = CType(resources.GetObject("cmdCommitRenameWTF.Image"), System.Drawing.Image)
        Me.cmdCommitRenameWTF.Location = New System.Drawing.Point(248, 120)
        Me.cmdCommitRenameWTF.Name = "cmdCommitRenameWTF"
        Me.cmdCommitRenameWTF.Size = New System.Drawing.Size(43, 43)
        Me.cmdCommitRenameWTF.TabIndex = 51
        Me.ToolTip1.SetToolTip(Me.cmdCommitRenameWTF, "Rename This File")
        '
        'cmdCancelRenameWTF
        '
        Me.cmdCancelRenameWTF.Image = CType(resources.GetObject("cmdCancelRenameWTF.Image"), System.Drawing.Image)
        Me.cmdCancelRenameWTF.Location = New System.Drawing.Point(320, 120)
        Me.cmdCancelRenameWTF.Name = "cmdCancelRenameWTF"
        Me.cmdCancelRenameWTF.Size = New System.Drawing.Size(43, 43)
        Me.cmdCancelRenameWTF.TabIndex = 52
        Me.ToolTip1.SetToolTip(Me.cmdCancelRenameWTF, "Cancel Rename")
        '
        'cmdLoadDir
        '
        Me.cmdLoadDir.Location = New System.Drawing.Point(8, 208)
        Me.cmdLoadDir.Name = "cmdLoadDir"
        Me.cmdLoadDir.Size = New System.Drawing.Size(136, 24)
        Me.cmdLoadDir.TabIndex = 80
        Me.cmdLoadDir.Text = "Pick Selected Directory"
        Me.ToolTip1.SetToolTip(Me.cmdLoadDir, "Look for walls and floors in this directory")
        '
        'rdoMisc
        '
        Me.rdoMisc.Image = CType(resources.GetObject("rdoMisc.Image"), System.Drawing.Image)
        Me.rdoMisc.Location = New System.Drawing.Point(72, 96)
        Me.rdoMisc.Name = "rdoMisc"
        Me.rdoMisc.Size = New System.Drawing.Size(64, 40)
        Me.rdoMisc.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.rdoMisc, "Miscellaneous")
        '
        'rdoPoured
        '
        Me.rdoPoured.Image = CType(resources.GetObject("rdoPoured.Image"), System.Drawing.Image)
        Me.rdoPoured.Location = New System.Drawing.Point(8, 96)
        Me.rdoPoured.Name = "rdoPoured"
        Me.rdoPoured.Size = New System.Drawing.Size(64, 40)
        Me.rdoPoured.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.rdoPoured, "Poured")
        '
        'rdoBrick
        '
        Me.rdoBrick.Image = CType(resources.GetObject("rdoBrick.Image"), System.Drawing.Image)
        Me.rdoBrick.Location = New System.Drawing.Point(136, 56)
        Me.rdoBrick.Name = "rdoBrick"
        Me.rdoBrick.Size = New System.Drawing.Size(64, 40)
        Me.rdoBrick.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.rdoBrick, "Brick")
        '
        'rdoTile
        '
        Me.rdoTile.Image = CType(resources.GetObject("rdoTile.Image"), System.Drawing.Image)
        Me.rdoTile.Location = New System.Drawing.Point(72, 56)
        Me.rdoTile.Name = "rdoTile"
        Me.rdoTile.Size = New System.Drawing.Size(64, 40)
        Me.rdoTile.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.rdoTile, "Tile")
        '
        'rdoStone
        '
        Me.rdoStone.Image = CType(resources.GetObject("rdoStone.Image"), System.Drawing.Image)
        Me.rdoStone.Location = New System.Drawing.Point(8, 56)
        Me.rdoStone.Name = "rdoStone"
        Me.rdoStone.Size = New System.Drawing.Size(64, 40)
        Me.rdoStone.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.rdoStone, "Stone")
        '
        'rdoLino
        '
        Me.rdoLino.Image = CType(resources.GetObject("rdoLino.Image"), System.Drawing.Image)
        Me.rdoLino.Location = New System.Drawing.Point(136, 16)
        Me.rdoLino.Name = "rdoLino"
        Me.rdoLino.Size = New System.Drawing.Size(64, 40)
        Me.rdoLino.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.rdoLino, "Linoleum")
        '
        'rdoWood
        '
        Me.rdoWood.Image = CType(resources.GetObject("rdoWood.Image"), System.Drawing.Image)
        Me.rdoWood.Location = New System.Drawing.Point(72, 16)
        Me.rdoWood.Name = "rdoWood"
        Me.rdoWood.Size = New System.Drawing.Size(64, 40)
        Me.rdoWood.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.rdoWood, "Wood")
        '
        'rdoCarpet
        '
        Me.rdoCarpet.Image = CType(resources.GetObject("rdoCarpet.Image"), System.Drawing.Image)
        Me.rdoCarpet.Location = New System.Drawing.Point(8, 16)
        Me.rdoCarpet.Name = "rdoCarpet"
        Me.rdoCarpet.Size = New System.Drawing.Size(64, 40)
        Me.rdoCarpet.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.rdoCarpet, "Carpet")
        '
        'rdoPanelWall
        '
        Me.rdoPanelWall.Image = CType(resources.GetObject("rdoPanelWall.Image"), System.Drawing.Image)
        Me.rdoPanelWall.Location = New System.Drawing.Point(72, 96)
        Me.rdoPanelWall.Name = "rdoPanelWall"
        Me.rdoPanelWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoPanelWall.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.rdoPanelWall, "Paneling")
        '
        'rdoTileWall
        '
        Me.rdoTileWall.Image = CType(resources.GetObject("rdoTileWall.Image"), System.Drawing.Image)
        Me.rdoTileWall.Location = New System.Drawing.Point(8, 96)
        Me.rdoTileWall.Name = "rdoTileWall"
        Me.rdoTileWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoTileWall.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.rdoTileWall, "Tile")
        '
        'rdoWallPaper
        '
        Me.rdoWallPaper.Image = CType(resources.GetObject("rdoWallPaper.Image"), System.Drawing.Image)
        Me.rdoWallPaper.Location = New System.Drawing.Point(136, 56)
        Me.rdoWallPaper.Name = "rdoWallPaper"
        Me.rdoWallPaper.Size = New System.Drawing.Size(64, 40)
        Me.rdoWallPaper.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.rdoWallPaper, "Wallpaper")
        '
        'rdoPaintWall
        '
        Me.rdoPaintWall.Image = CType(resources.GetObject("rdoPaintWall.Image"), System.Drawing.Image)
        Me.rdoPaintWall.Location = New System.Drawing.Point(72, 56)
        Me.rdoPaintWall.Name = "rdoPaintWall"
        Me.rdoPaintWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoPaintWall.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.rdoPaintWall, "Paint")
        '
        'rdoPouredWall
        '
        Me.rdoPouredWall.Image = CType(resources.GetObject("rdoPouredWall.Image"), System.Drawing.Image)
        Me.rdoPouredWall.Location = New System.Drawing.Point(8, 56)
        Me.rdoPouredWall.Name = "rdoPouredWall"
        Me.rdoPouredWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoPouredWall.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.rdoPouredWall, "Poured")
        '
        'rdoSidingWall
        '
        Me.rdoSidingWall.Image = CType(resources.GetObject("rdoSidingWall.Image"), System.Drawing.Image)
        Me.rdoSidingWall.Location = New System.Drawing.Point(136, 16)
        Me.rdoSidingWall.Name = "rdoSidingWall"
        Me.rdoSidingWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoSidingWall.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.rdoSidingWall, "Siding")
        '
        'rdoMasonWall
        '
        Me.rdoMasonWall.Image = CType(resources.GetObject("rdoMasonWall.Image"), System.Drawing.Image)
        Me.rdoMasonWall.Location = New System.Drawing.Point(72, 16)
        Me.rdoMasonWall.Name = "rdoMasonWall"
        Me.rdoMasonWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoMasonWall.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.rdoMasonWall, "Masonry")
        '
        'rdoBrickWall
        '
        Me.rdoBrickWall.Image = CType(resources.GetObject("rdoBrickWall.Image"), System.Drawing.Image)
        Me.rdoBrickWall.Location = New System.Drawing.Point(8, 16)
        Me.rdoBrickWall.Name = "rdoBrickWall"
        Me.rdoBrickWall.Size = New System.Drawing.Size(64, 40)
        Me.rdoBrickWall.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.rdoBrickWall, "Brick")
        '
        'txtIndexSize
        '
        Me.txtIndexSize.Location = New System.Drawing.Point(648, 192)
        Me.txtIndexSize.Name = "txtIndexSize"
        Me.txtIndexSize.Size = New System.Drawing.Size(72, 20)
        Me.txtIndexSize.TabIndex = 43
        Me.txtIndexSize.Text = ""
        '
        'txtResourceCount
        '
        Me.txtResourceCount.Location = New System.Drawing.Point(648, 168)
        Me.txtResourceCount.Name = "txtResourceCount"
        Me.txtResourceCount.Size = New System.Drawing.Size(72, 20)
        Me.txtResourceCount.TabIndex = 42
        Me.txtResourceCount.Text = ""
        '
        'lstSize
        '
        Me.lstSize.BackColor = System.Drawing.SystemColors.Window
        Me.lstSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSize.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSize.ItemHeight = 14
        Me.lstSize.Location = New System.Drawing.Point(648, 216)
        Me.lstSize.Name = "lstSize"
        Me.lstSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSize.Size = New System.Drawing.Size(73, 74)
        Me.lstSize.TabIndex = 41
        '
        'lstOffset
        '
        Me.lstOffset.BackColor = System.Drawing.SystemColors.Window
        Me.lstOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstOffset.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstOffset.ItemHeight = 14
        Me.lstOffset.Location = New System.Drawing.Point(648, 296)
        Me.lstOffset.Name = "lstOffset"
        Me.lstOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstOffset.Size = New System.Drawing.Size(73, 74)
        Me.lstOffset.TabIndex = 40
        '
        'lstResources
        '
        Me.lstResources.ItemHeight = 14
        Me.lstResources.Location = New System.Drawing.Point(648, 88)
        Me.lstResources.Name = "lstResources"
        Me.lstResources.Size = New System.Drawing.Size(72, 74)
        Me.lstResources.TabIndex = 44
        '
        'lstGroups
        '
        Me.lstGroups.ItemHeight = 14
        Me.lstGroups.Location = New System.Drawing.Point(648, 8)
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.Size = New System.Drawing.Size(72, 74)
        Me.lstGroups.TabIndex = 45
        '
        'lstInstance
        '
        Me.lstInstance.ItemHeight = 14
        Me.lstInstance.Location = New System.Drawing.Point(648, 376)
        Me.lstInstance.Name = "lstInstance"
        Me.lstInstance.Size = New System.Drawing.Size(72, 74)
        Me.lstInstance.TabIndex = 46
        '
        'lstInstance2
        '
        Me.lstInstance2.ItemHeight = 14
        Me.lstInstance2.Location = New System.Drawing.Point(648, 456)
        Me.lstInstance2.Name = "lstInstance2"
        Me.lstInstance2.Size = New System.Drawing.Size(72, 74)
        Me.lstInstance2.TabIndex = 47
        '
        'txtPackagePath
        '
        Me.txtPackagePath.Location = New System.Drawing.Point(152, 456)
        Me.txtPackagePath.Name = "txtPackagePath"
        Me.txtPackagePath.Size = New System.Drawing.Size(488, 20)
        Me.txtPackagePath.TabIndex = 48
        Me.txtPackagePath.Text = ""
        Me.txtPackagePath.Visible = False
        '
        'lstDatFileNames
        '
        Me.lstDatFileNames.ItemHeight = 14
        Me.lstDatFileNames.Location = New System.Drawing.Point(152, 480)
        Me.lstDatFileNames.Name = "lstDatFileNames"
        Me.lstDatFileNames.Size = New System.Drawing.Size(264, 60)
        Me.lstDatFileNames.TabIndex = 50
        Me.lstDatFileNames.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblBatchRename)
        Me.GroupBox1.Controls.Add(Me.cmdBatchRename)
        Me.GroupBox1.Controls.Add(Me.lblMakeCache)
        Me.GroupBox1.Controls.Add(Me.cmdMakeCache)
        Me.GroupBox1.Controls.Add(Me.cmdCloseWTFOptions)
        Me.GroupBox1.Controls.Add(Me.cmdFindThumbDir)
        Me.GroupBox1.Controls.Add(Me.txtThumbDir)
        Me.GroupBox1.Controls.Add(Me.lblExplainThumbDir)
        Me.GroupBox1.Controls.Add(Me.chkWarningOff)
        Me.GroupBox1.Controls.Add(Me.lblExplainWarnings)
        Me.GroupBox1.Controls.Add(Me.cmdFindDownloadsDir)
        Me.GroupBox1.Controls.Add(Me.lblExplainDefaultDir)
        Me.GroupBox1.Controls.Add(Me.txtDownloadsDir)
        Me.GroupBox1.Location = New System.Drawing.Point(96, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 384)
        Me.GroupBox1.TabIndex = 54
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options Menu"
        Me.GroupBox1.Visible = False
        '
        'lblBatchRename
        '
        Me.lblBatchRename.Location = New System.Drawing.Point(16, 248)
        Me.lblBatchRename.Name = "lblBatchRename"
        Me.lblBatchRename.Size = New System.Drawing.Size(200, 56)
        Me.lblBatchRename.TabIndex = 14
        Me.lblBatchRename.Text = "You can rename all files so that they have the same filename as their internal ga" & _
            "me name. Choose the directory then push this button."
        '
        'cmdBatchRename
        '
        Me.cmdBatchRename.Location = New System.Drawing.Point(224, 264)
        Me.cmdBatchRename.Name = "cmdBatchRename"
        Me.cmdBatchRename.Size = New System.Drawing.Size(104, 24)
        Me.cmdBatchRename.TabIndex = 13
        Me.cmdBatchRename.Text = "Batch Rename"
        '
        'lblMakeCache
        '
        Me.lblMakeCache.Location = New System.Drawing.Point(16, 168)
        Me.lblMakeCache.Name = "lblMakeCache"
        Me.lblMakeCache.Size = New System.Drawing.Size(200, 80)
        Me.lblMakeCache.TabIndex = 12
        Me.lblMakeCache.Text = "You can force the program to generate cache for the currently selected directory." & _
            " WARNING: This may take a LONG time if you have a lot of walls, floors, and terr" & _
            "ains, but it will improve performance greatly once it's done."
        '
        'cmdMakeCache
        '
        Me.cmdMakeCache.Location = New System.Drawing.Point(224, 192)
        Me.cmdMakeCache.Name = "cmdMakeCache"
        Me.cmdMakeCache.Size = New System.Drawing.Size(104, 24)
        Me.cmdMakeCache.TabIndex = 11
        Me.cmdMakeCache.Text = "Make Cache"
        '
        'cmdCloseWTFOptions
        '
        Me.cmdCloseWTFOptions.Location = New System.Drawing.Point(184, 352)
        Me.cmdCloseWTFOptions.Name = "cmdCloseWTFOptions"
        Me.cmdCloseWTFOptions.Size = New System.Drawing.Size(104, 24)
        Me.cmdCloseWTFOptions.TabIndex = 10
        Me.cmdCloseWTFOptions.Text = "OK"
        '
        'txtThumbDir
        '
        Me.txtThumbDir.Location = New System.Drawing.Point(224, 128)
        Me.txtThumbDir.Name = "txtThumbDir"
        Me.txtThumbDir.Size = New System.Drawing.Size(192, 20)
        Me.txtThumbDir.TabIndex = 8
        Me.txtThumbDir.Text = ""
        '
        'lblExplainThumbDir
        '
        Me.lblExplainThumbDir.Location = New System.Drawing.Point(16, 104)
        Me.lblExplainThumbDir.Name = "lblExplainThumbDir"
        Me.lblExplainThumbDir.Size = New System.Drawing.Size(200, 64)
        Me.lblExplainThumbDir.TabIndex = 7
        Me.lblExplainThumbDir.Text = "Thumbnail Packages Directory - This is the directory that your thumbnail pacakge" & _
            "s are located in. Normally located in your My Documents\EA Games\The Sims 2\Thumbn" & _
            "ails folder."
        '
        'chkWarningOff
        '
        Me.chkWarningOff.Location = New System.Drawing.Point(224, 80)
        Me.chkWarningOff.Name = "chkWarningOff"
        Me.chkWarningOff.Size = New System.Drawing.Size(104, 16)
        Me.chkWarningOff.TabIndex = 4
        Me.chkWarningOff.Text = "Yes"
        '
        'lblExplainWarnings
        '
        Me.lblExplainWarnings.Location = New System.Drawing.Point(16, 72)
        Me.lblExplainWarnings.Name = "lblExplainWarnings"
        Me.lblExplainWarnings.Size = New System.Drawing.Size(200, 32)
        Me.lblExplainWarnings.TabIndex = 3
        Me.lblExplainWarnings.Text = "Turn Off Warning Dialogs - Warning dialogs will not show."
        '
        'lblExplainDefaultDir
        '
        Me.lblExplainDefaultDir.Location = New System.Drawing.Point(16, 24)
        Me.lblExplainDefaultDir.Name = "lblExplainDefaultDir"
        Me.lblExplainDefaultDir.Size = New System.Drawing.Size(200, 48)
        Me.lblExplainDefaultDir.TabIndex = 1
        Me.lblExplainDefaultDir.Text = "Default Downloads Directory - This is where the program will go automatically whe" & _
            "n you start the program to load walls and floors from."
        '
        'txtDownloadsDir
        '
        Me.txtDownloadsDir.Location = New System.Drawing.Point(224, 24)
        Me.txtDownloadsDir.Name = "txtDownloadsDir"
        Me.txtDownloadsDir.Size = New System.Drawing.Size(192, 20)
        Me.txtDownloadsDir.TabIndex = 0
        Me.txtDownloadsDir.Text = ""
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'cdlSaveFile
        '
        Me.cdlSaveFile.DefaultExt = "package"
        '
        'DriveListBox1
        '
        Me.DriveListBox1.Location = New System.Drawing.Point(8, 80)
        Me.DriveListBox1.Name = "DriveListBox1"
        Me.DriveListBox1.Size = New System.Drawing.Size(136, 21)
        Me.DriveListBox1.TabIndex = 60
        '
        'DirListBox1
        '
        Me.DirListBox1.IntegralHeight = False
        Me.DirListBox1.Location = New System.Drawing.Point(8, 104)
        Me.DirListBox1.Name = "DirListBox1"
        Me.DirListBox1.Size = New System.Drawing.Size(136, 104)
        Me.DirListBox1.TabIndex = 61
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(424, 32)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(208, 20)
        Me.txtName.TabIndex = 62
        Me.txtName.Text = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(424, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 24)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Name: "
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Location = New System.Drawing.Point(160, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(256, 512)
        Me.PictureBox1.TabIndex = 64
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(160, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "Image: "
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(424, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 24)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "Description: "
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(424, 80)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(208, 72)
        Me.txtDesc.TabIndex = 67
        Me.txtDesc.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.rdoMisc)
        Me.GroupBox2.Controls.Add(Me.rdoPoured)
        Me.GroupBox2.Controls.Add(Me.rdoBrick)
        Me.GroupBox2.Controls.Add(Me.rdoTile)
        Me.GroupBox2.Controls.Add(Me.rdoStone)
        Me.GroupBox2.Controls.Add(Me.rdoLino)
        Me.GroupBox2.Controls.Add(Me.rdoWood)
        Me.GroupBox2.Controls.Add(Me.rdoCarpet)
        Me.GroupBox2.Location = New System.Drawing.Point(424, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 144)
        Me.GroupBox2.TabIndex = 68
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Floor Category:"
        Me.GroupBox2.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.rdoPanelWall)
        Me.GroupBox3.Controls.Add(Me.rdoTileWall)
        Me.GroupBox3.Controls.Add(Me.rdoWallPaper)
        Me.GroupBox3.Controls.Add(Me.rdoPaintWall)
        Me.GroupBox3.Controls.Add(Me.rdoPouredWall)
        Me.GroupBox3.Controls.Add(Me.rdoSidingWall)
        Me.GroupBox3.Controls.Add(Me.rdoMasonWall)
        Me.GroupBox3.Controls.Add(Me.rdoBrickWall)
        Me.GroupBox3.Location = New System.Drawing.Point(424, 184)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 144)
        Me.GroupBox3.TabIndex = 69
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Wall Category:"
        Me.GroupBox3.Visible = False
        '
        'lstRecursive
        '
        Me.lstRecursive.ItemHeight = 14
        Me.lstRecursive.Location = New System.Drawing.Point(8, 232)
        Me.lstRecursive.Name = "lstRecursive"
        Me.lstRecursive.Size = New System.Drawing.Size(136, 242)
        Me.lstRecursive.TabIndex = 71
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(424, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 24)
        Me.Label4.TabIndex = 72
        Me.Label4.Text = "Price: "
        '
        'txtPrice
        '
        Me.txtPrice.Location = New System.Drawing.Point(472, 160)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(160, 20)
        Me.txtPrice.TabIndex = 73
        Me.txtPrice.Text = ""
        '
        'lblFloorSound
        '
        Me.lblFloorSound.BackColor = System.Drawing.Color.Transparent
        Me.lblFloorSound.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFloorSound.Location = New System.Drawing.Point(424, 336)
        Me.lblFloorSound.Name = "lblFloorSound"
        Me.lblFloorSound.Size = New System.Drawing.Size(80, 40)
        Me.lblFloorSound.TabIndex = 74
        Me.lblFloorSound.Text = "Floor Sound Type:"
        Me.lblFloorSound.Visible = False
        '
        'cmbFloorSound
        '
        Me.cmbFloorSound.CausesValidation = False
        Me.cmbFloorSound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFloorSound.Items.AddRange(New Object() {"Cement", "Carpet", "Wood Deck", "Linoleum", "Marble", "Wood", "Gravel"})
        Me.cmbFloorSound.Location = New System.Drawing.Point(512, 336)
        Me.cmbFloorSound.Name = "cmbFloorSound"
        Me.cmbFloorSound.Size = New System.Drawing.Size(120, 22)
        Me.cmbFloorSound.TabIndex = 75
        Me.cmbFloorSound.Visible = False
        '
        'lstXOBJ
        '
        Me.lstXOBJ.ItemHeight = 14
        Me.lstXOBJ.Location = New System.Drawing.Point(424, 376)
        Me.lstXOBJ.Name = "lstXOBJ"
        Me.lstXOBJ.Size = New System.Drawing.Size(216, 74)
        Me.lstXOBJ.TabIndex = 76
        Me.lstXOBJ.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblNewWTFName)
        Me.GroupBox4.Controls.Add(Me.lblOldWTFName)
        Me.GroupBox4.Controls.Add(Me.cmdCancelRenameWTF)
        Me.GroupBox4.Controls.Add(Me.cmdCommitRenameWTF)
        Me.GroupBox4.Controls.Add(Me.txtNewWTFName)
        Me.GroupBox4.Controls.Add(Me.txtOldWTFName)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(624, 176)
        Me.GroupBox4.TabIndex = 79
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Rename a File"
        Me.GroupBox4.Visible = False
        '
        'lblNewWTFName
        '
        Me.lblNewWTFName.Location = New System.Drawing.Point(8, 88)
        Me.lblNewWTFName.Name = "lblNewWTFName"
        Me.lblNewWTFName.Size = New System.Drawing.Size(85, 16)
        Me.lblNewWTFName.TabIndex = 54
        Me.lblNewWTFName.Text = "New Filename:"
        '
        'lblOldWTFName
        '
        Me.lblOldWTFName.Location = New System.Drawing.Point(8, 40)
        Me.lblOldWTFName.Name = "lblOldWTFName"
        Me.lblOldWTFName.Size = New System.Drawing.Size(85, 16)
        Me.lblOldWTFName.TabIndex = 53
        Me.lblOldWTFName.Text = "Old Filename:"
        '
        'txtNewWTFName
        '
        Me.txtNewWTFName.Location = New System.Drawing.Point(96, 88)
        Me.txtNewWTFName.Name = "txtNewWTFName"
        Me.txtNewWTFName.Size = New System.Drawing.Size(520, 20)
        Me.txtNewWTFName.TabIndex = 50
        Me.txtNewWTFName.Text = ""
        '
        'txtOldWTFName
        '
        Me.txtOldWTFName.Location = New System.Drawing.Point(96, 40)
        Me.txtOldWTFName.Name = "txtOldWTFName"
        Me.txtOldWTFName.Size = New System.Drawing.Size(520, 20)
        Me.txtOldWTFName.TabIndex = 49
        Me.txtOldWTFName.Text = ""
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(642, 552)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cmdLoadDir)
        Me.Controls.Add(Me.cmdSaveWTF)
        Me.Controls.Add(Me.cmdRenameWTF)
        Me.Controls.Add(Me.cmdDeleteWTF)
        Me.Controls.Add(Me.lstXOBJ)
        Me.Controls.Add(Me.cmbFloorSound)
        Me.Controls.Add(Me.lblFloorSound)
        Me.Controls.Add(Me.txtPrice)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtPackagePath)
        Me.Controls.Add(Me.txtIndexSize)
        Me.Controls.Add(Me.txtResourceCount)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lstDatFileNames)
        Me.Controls.Add(Me.lstRecursive)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DirListBox1)
        Me.Controls.Add(Me.DriveListBox1)
        Me.Controls.Add(Me.cmdAboutWTF)
        Me.Controls.Add(Me.cmdWTFOptions)
        Me.Controls.Add(Me.lstInstance2)
        Me.Controls.Add(Me.lstInstance)
        Me.Controls.Add(Me.lstGroups)
        Me.Controls.Add(Me.lstResources)
        Me.Controls.Add(Me.lstSize)
        Me.Controls.Add(Me.lstOffset)
        Me.Controls.Add(Me.cmdEditWTF)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(168, 100)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "The Sims 2 WTF Editor (Wall, Terrain, and Floor of Course.)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rdoBrickWall As System.Windows.Forms.RadioButton
    Friend WithEvents lstRecursive As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents lstXOBJ As System.Windows.Forms.ListBox
    Friend WithEvents lblFloorSound As System.Windows.Forms.Label
    Friend WithEvents cmbFloorSound As System.Windows.Forms.ComboBox
    Public WithEvents cmdSaveWTF As System.Windows.Forms.Button
    Public WithEvents cmdWTFOptions As System.Windows.Forms.Button
    Friend WithEvents cmdCloseWTFOptions As System.Windows.Forms.Button
    Public WithEvents cmdAboutWTF As System.Windows.Forms.Button
    Public WithEvents cmdDeleteWTF As System.Windows.Forms.Button
    Public WithEvents cmdRenameWTF As System.Windows.Forms.Button
    Friend WithEvents lblExplainThumbDir As System.Windows.Forms.Label
    Friend WithEvents cmdFindDownloadsDir As System.Windows.Forms.Button
    Friend WithEvents lblExplainDefaultDir As System.Windows.Forms.Label
    Friend WithEvents lblExplainWarnings As System.Windows.Forms.Label
    Friend WithEvents txtDownloadsDir As System.Windows.Forms.TextBox
    Public WithEvents cmdEditWTF As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOldWTFName As System.Windows.Forms.TextBox
    Friend WithEvents txtNewWTFName As System.Windows.Forms.TextBox
    Friend WithEvents cmdCommitRenameWTF As System.Windows.Forms.Button
    Friend WithEvents cmdCancelRenameWTF As System.Windows.Forms.Button
    Friend WithEvents lblOldWTFName As System.Windows.Forms.Label
    Friend WithEvents lblNewWTFName As System.Windows.Forms.Label
    Friend WithEvents cmdMakeCache As System.Windows.Forms.Button
    Friend WithEvents lblMakeCache As System.Windows.Forms.Label
    Friend WithEvents cmdLoadDir As System.Windows.Forms.Button
    Friend WithEvents cmdBatchRename As System.Windows.Forms.Button
    Friend WithEvents lblBatchRename As System.Windows.Forms.Label

End Class
