' Declares the designer-generated half of a Windows Forms window. It lists the controls the window
' hosts, the private state fields its methods share, a Win32 SendMessage binding with two
' tree-view extended-style constants, and the release of the designer's component container.
' Because the control fields are WithEvents, event handlers declared with Handles clauses attach
' to whatever control each field holds. Shared members exist once for the whole class, while every
' other field belongs to a single window.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VestLocalization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UpdateLibrary
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new control to a WithEvents field detaches Handles-based handlers from the old
    ''' control and attaches them to the new one, so replacing a control at run time keeps its event
    ''' wiring.
    ''' </summary>
    Friend WithEvents PanelBtm As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnWholeLib As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents TStripStsLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContextMenuSelect As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateSymbolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabMod As System.Windows.Forms.TabPage
    Friend WithEvents TVModify As System.Windows.Forms.TreeView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnUpSelectedSymbols As System.Windows.Forms.ToolStripButton
    Friend WithEvents butSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents CompareButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents statuslbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLasteUpdated As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents PanelUpdates As System.Windows.Forms.Panel
    Friend WithEvents TabAdd As System.Windows.Forms.TabPage
    Friend WithEvents TVAdd As System.Windows.Forms.TreeView
    Friend WithEvents RadDwg As System.Windows.Forms.RadioButton
    Friend WithEvents RadVisio As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkExclude As System.Windows.Forms.CheckBox
    Friend WithEvents CompareSelectedSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailsOfSelectedSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LstViewImages As System.Windows.Forms.ListView
    Friend WithEvents LblNoModifySymbols As System.Windows.Forms.Label
    Friend WithEvents butCheckUpdates As System.Windows.Forms.Button
    Friend WithEvents PanelNoModifySymbol As System.Windows.Forms.Panel
    Friend WithEvents LblNoNewSymbols As System.Windows.Forms.Label
    Friend WithEvents PanelNoNewSymbol As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LblListViewExcludeSymbol As System.Windows.Forms.Label

    Private LastUpdateDateStored As Date
    Private oLibList As CLibraryList
    Private symbolLibPath As String
    '******to store the drawings names from database **********
    Private tmpTableForTreeVw As DataTable
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection indexes items from 1, not 0. This field and the other
    ''' reference fields here stay Nothing until something assigns them.
    ''' </summary>
    Private DrawingNamesColl As Collection
    Private CollDrgNames As Collection
    Private HighlightedDrName As String

    Private oCNodeData As CNodeData
    Private IsNewSymbol As Boolean
    ''' <summary>
    ''' Shared, so one reference is kept for the whole class rather than one per window.
    ''' </summary>
    Private Shared myInstance As UpdateLibrary
    Private PrgrssBarCounter As Integer
    Private ExcludeForAnotherNode As Integer
    Private CountForCheck As Integer
    Private IncludeCount As Integer
    Private RCount As Integer
    Private DrName1 As String
    Private cnt As Integer
    Private CntForExclude As Integer
    Private ExistSymbol As Boolean
    Private EnableRep As Integer
    Private CollForRemoveFromListViewImages As List(Of String)
    Private CntSel As Integer
    Private MouseX As Integer
    Private ModeForbackgrndWorker As Integer

    Private ComLibraryName As String

    ''' <summary>
    ''' Declared WithEvents so that handlers using Handles clauses bind to whichever
    ''' BackgroundWorker is assigned to this field.
    ''' </summary>
    Friend WithEvents backgrndWorker As BackgroundWorker
    Private AssignedComponnentTypesHyd As Collection
    Private AssignedComponnentTypesPneum As Collection
    Private AssignedComponnentTypesElect As Collection
    Private LastModifiedServerDate As DateTime
    Private NumberOfNewAndModifiedSymbols As Integer
    Private isStopClick As Boolean
    Private ApplicationTypeID As Integer
    Private isFormClosed As Boolean
    Private IsVisioFile As Boolean

#Region "Multi language Addition"

    ''' <summary>
    ''' Shared, so every instance of the form uses the same localization resource manager.
    ''' </summary>
    Private Shared resManager As ResManager

    ''' <summary>
    ''' ExactSpelling makes the runtime bind to the SendMessageA entry point exactly as written,
    ''' without probing for A or W variants. SetLastError lets callers read the Win32 error code
    ''' through Marshal.GetLastWin32Error after the call.
    ''' </summary>
    <DllImport("User32", EntryPoint:="SendMessageA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function SendMessageA(hWnd As IntPtr, m As Int32, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Sending TVM_SETEXTENDEDSTYLE to a tree view's handle, with TVS_EX_DOUBLEBUFFER passed as
    ''' both the mask (wParam) and the value (lParam), turns on double-buffered painting. This
    ''' reduces flicker when many nodes are redrawn.
    ''' </summary>
    Private Const TVM_SETEXTENDEDSTYLE As Integer = &H112C
    Private Const TVS_EX_DOUBLEBUFFER As Integer = &H4

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, which is the explicit
        ' Dispose path. On the finalizer path, those objects may already have been collected.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must always run, because it releases the window handle and disposes the
        ' child controls the form owns.
        MyBase.Dispose(disposing)
    End Sub

End Class
