Partial Class frmMain
    Inherits System.Windows.Forms.Form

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
