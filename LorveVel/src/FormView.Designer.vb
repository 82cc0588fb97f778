Partial Class FormView
    Inherits System.Windows.Forms.Form

    Friend WithEvents CtxMnuEdit As TD.SandBar.ContextMenuBarItem
    Friend WithEvents MnuItmEditProp As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditLine As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditPattern As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditGradient As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditFont As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditText As TD.SandBar.MenuButtonItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MnuItmEditCopy As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditCut As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmEditPaste As TD.SandBar.MenuButtonItem
    Friend WithEvents StatusBarSelPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarMsgPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MnuItmShadow As TD.SandBar.MenuButtonItem
    Friend WithEvents StatusBarSavePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PBSaveIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents MnuItmEditFill As TD.SandBar.MenuButtonItem
    Friend WithEvents ZoomComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PDCtl As AxPOLARDRAW20Lib.AxPOLARDraw
    Friend WithEvents FieldList As System.Windows.Forms.TreeView
    Friend WithEvents TVPalette As System.Windows.Forms.TreeView
    Friend WithEvents CtxMnuPalette As TD.SandBar.ContextMenuBarItem
    Friend WithEvents ILSchema As System.Windows.Forms.ImageList
    Friend WithEvents MBIBoundingBox As TD.SandBar.MenuButtonItem
    Friend WithEvents MBIEvents As TD.SandBar.MenuButtonItem

End Class
