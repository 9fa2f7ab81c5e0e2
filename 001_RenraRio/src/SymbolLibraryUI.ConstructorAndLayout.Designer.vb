Partial Class SymbolLibraryUI
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SplitContnrMain As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelLibrary As System.Windows.Forms.Panel
    Friend WithEvents SplitContnrLibSearch As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewHyDwExplorer As RenraRio.TreeViewCustom
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Public Sub New(IsSubSystem As Boolean)
        MyBase.New()
        mvarIsSubSystem = IsSubSystem
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ListViewHyDwExplorer.ListViewItemSorter = New ListViewIndexComparer
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        oResManager.UpdateContexControls(ContextMenuSymbols)
        oResManager.UpdateContexControls(ContextMenuFolder)
        oResManager.UpdateContexControls(ContextMenuLinkedModels)
        oResManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        ToolTip1.SetToolTip(butManageLibrary, oResManager.GetString("ManageSymbolLibrary"))
        ToolTip1.SetToolTip(btnSelectDate, oResManager.GetString("SelectModifiedDate"))
        DIALOUGEMESSAGE = oResManager.GetString("HydrawLibraryManager")
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub
    Friend WithEvents SplitContainerListView As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelListView As System.Windows.Forms.Panel
    Friend WithEvents ListViewHyDwExplorer As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainerLinkedModels As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelCompWHeader As System.Windows.Forms.Panel
    Friend WithEvents LabelInsertTo As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents dgvLinkedModels As System.Windows.Forms.DataGridView
    Friend WithEvents tbFolders As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCreateNewFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRenameFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDeleteFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSymols As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDeleteSymbol As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAddNewSymbol As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents AddNewSymbolDrpDwn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbBuildNewSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbConfigureDCValve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbLinkedModels As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDeleteLink As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbLinkModel As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents LinkAnExistingModeldropdwn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCreateNewModelAndLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmboLibrary As System.Windows.Forms.ComboBox
    Friend WithEvents EditModelProperties1 As HyDrawDataManger.EditModelProperties
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbsSaveData As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tbsSaveDataDropDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbsSaveAsNewModel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuFolder As System.Windows.Forms.ContextMenuStrip
End Class
