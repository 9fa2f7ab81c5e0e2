''' <summary>
''' Sets the component type (in a subsystem library: the subsystem type) of all the symbols of
''' a folder of a library file.
''' </summary>
Public Class EditComponentType

    Private Shared oResManager As VestLocalization.ResManager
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
    ''' Lists the component types of the application of the folder's first symbol, selecting
    ''' that symbol's type; an empty folder has none to set.
    ''' </summary>
    Private Sub EditComponentType_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oLibData As New LibrariesData(mvarDatabasePath)
        Dim oSymbols As DataTable = oLibData.GetSymbolListForNodeID(mvarFolderID)
        oLibData.Dispose()
        If oSymbols.Rows.Count > 0 Then
            FillComponentTypes(ComboComponentType, CInt(oSymbols.Rows(0)("ApplicationID")), CInt(oSymbols.Rows(0)("ComponentTypeID")))
        End If
    End Sub

    ''' <summary>
    ''' Fills a combo with the component types of an application and selects the type
    ''' ComponentTypeID.
    ''' </summary>
    Friend Shared Sub FillComponentTypes(ByVal oCombo As ComboBox, ByVal ApplicationID As Integer, ByVal ComponentTypeID As Integer)
        Dim oCompData As New ComponentData("", Nothing, 0)
        Dim oTypes As DataTable = oCompData.GetComponentTypes(ApplicationID)
        oCompData.Dispose()
        oCombo.DisplayMember = "ComponentType"
        oCombo.ValueMember = "ComponentTypeID"
        oCombo.DataSource = oTypes
        For i As Integer = 0 To oTypes.Rows.Count - 1
            If CInt(oTypes.Rows(i)("ComponentTypeID")) = ComponentTypeID Then oCombo.SelectedIndex = i
        Next
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If ComboComponentType.SelectedValue IsNot Nothing Then
            Dim oLibData As New LibrariesData(mvarDatabasePath)
            oLibData.UpdateFolderComponentType(mvarFolderID, CInt(ComboComponentType.SelectedValue))
            oLibData.Dispose()
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
