''' <summary>
''' Sets the component type (in a subsystem library: the subsystem type) of all the symbols of
''' a folder of a library file.
''' </summary>
Public Class EditComponentType

    Protected Shared oResManager As VestLocalization.ResManager
    Private mvarFolderID As Integer
    Private mvarDatabasePath As String

    Public Sub New(ByVal FolderID As Integer, ByVal DatabasePath As String, ByVal IsSubSystem As Boolean)
        InitializeComponent()
        If IsSubSystem Then Me.Text = "EditSubSystemType"
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        If IsSubSystem Then LabelComponentType.Text = oResManager.GetString("SubSystemType")
        mvarFolderID = FolderID
        mvarDatabasePath = DatabasePath
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    ''' <summary>
    ''' Lists the component types of the application of the first symbol to set, selecting
    ''' that symbol's type; with no symbol there is none to set.
    ''' </summary>
    Private Sub EditComponentType_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oLibData As New LibrariesData(mvarDatabasePath)
        Dim oSymbols As DataTable = GetSymbols(oLibData)
        oLibData.Dispose()
        If oSymbols.Rows.Count = 0 Then Exit Sub
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim oTypes As DataTable = oCompData.GetComponentTypes(CInt(oSymbols.Rows(0)("ApplicationID")))
        oCompData.Dispose()
        ComboComponentType.DisplayMember = "ComponentType"
        ComboComponentType.ValueMember = "ComponentTypeID"
        ComboComponentType.DataSource = oTypes
        For i As Integer = 0 To oTypes.Rows.Count - 1
            If CInt(oTypes.Rows(i)("ComponentTypeID")) = CInt(oSymbols.Rows(0)("ComponentTypeID")) Then ComboComponentType.SelectedIndex = i
        Next
    End Sub

    ''' <summary>The symbols whose type is set: those of the folder.</summary>
    Protected Overridable Function GetSymbols(ByVal oLibData As LibrariesData) As DataTable
        Return oLibData.GetSymbolListForNodeID(mvarFolderID)
    End Function

    Protected Overridable Sub SetComponentType(ByVal oLibData As LibrariesData, ByVal ComponentTypeID As Integer)
        oLibData.UpdateFolderComponentType(mvarFolderID, ComponentTypeID)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If ComboComponentType.SelectedValue IsNot Nothing Then
            Dim oLibData As New LibrariesData(mvarDatabasePath)
            SetComponentType(oLibData, CInt(ComboComponentType.SelectedValue))
            oLibData.Dispose()
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
