''' <summary>
''' Lists the models of the symbol's component type not yet linked to it; OK links the selected
''' ones to the symbol in the library.
''' </summary>
Public Class AddSymbolDataLink

    ''' <summary>
    ''' Shared by every instance, so SetResourceManager must be called before any instance is made:
    ''' the constructor, Load and OK all read it.
    ''' </summary>
    Private Shared oResManager As VestLocalization.ResManager
    Private mvarApplicationID As Integer
    Private mvarComponentType As String
    Private mvarLibraryID As Integer
    Private mvarSymbolPath As String

    ''' <param name="SymbolType">The symbol's application name</param>
    ''' <param name="SymbolPath">The symbol, by drawing name or by the path of its file</param>
    Public Sub New(ByVal SymbolType As String, ByVal LibraryName As String, ByVal ComponentType As String, ByVal SymbolPath As String, ByVal IsSubSystem As Boolean)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Dim oHyDrawGenData As New HyDrawGenData("", Nothing, 0)
        mvarApplicationID = oHyDrawGenData.GetApplicationID(SymbolType)
        oHyDrawGenData.Dispose()
        ' An unknown library name yields 0, the ID that stands for no library.
        mvarLibraryID = New CLibraryList().GetLibraryIDByName(LibraryName)
        mvarComponentType = ComponentType
        mvarSymbolPath = SymbolPath
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub AddSymbolDataLink_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim oModels As DataTable = oCompData.GetModelsByComponentType(oCompData.GetCompTypeIDFromCompType(mvarComponentType, mvarApplicationID))
        Dim oLinked As DataTable = oCompData.GetModelDataLinkedToSymbol(mvarSymbolPath, mvarLibraryID)
        oCompData.Dispose()
        ' Select() returns a separate array of rows, so rows can be removed from the table inside
        ' this loop.
        For Each oRow As DataRow In oModels.Select()
            ' Drops models already linked to this symbol; e.g. models 3, 5 and 8 with 5 linked
            ' leave 3 and 8 in the grid.
            If oLinked.Select("ModelCodeID=" & CInt(oRow("ModelCodeID"))).Length > 0 Then oModels.Rows.Remove(oRow)
        Next
        DataGridViewModels.DataSource = oModels
        ' The ID column is only hidden, not removed, because OK reads it from each selected row.
        DataGridViewModels.Columns("ModelCodeID").Visible = False
        For Each oColumn As DataGridViewColumn In DataGridViewModels.Columns
            oColumn.HeaderText = oResManager.GetString(oColumn.Name)
        Next
        ' Without this the grid may open with a row already selected, so the user must choose
        ' explicitly.
        DataGridViewModels.ClearSelection()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If DataGridViewModels.SelectedRows.Count = 0 Then
            MsgBox(oResManager.GetString("SelectTheModelsToLink"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        Dim oCompData As New ComponentData("", Nothing, 0)
        For Each oRow As DataGridViewRow In DataGridViewModels.SelectedRows
            ' Links that already exist are skipped by LinkComponentToSymbol, so no duplicate link
            ' is added.
            oCompData.LinkComponentToSymbol(mvarSymbolPath, CInt(oRow.Cells("ModelCodeID").Value), mvarLibraryID)
        Next
        oCompData.Dispose()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
