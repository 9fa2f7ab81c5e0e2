''' <summary>
''' Sets the component type (in a subsystem library: the subsystem type) of one symbol of a
''' library file.
''' </summary>
Public Class EditSymbolProperties

    Private Shared oResManager As VestLocalization.ResManager
    Private mvarDrawingName As String
    Private mvarDatabasePath As String

    Public Sub New(ByVal DrawingName As String, ByVal DatabasePath As String, ByVal LibraryID As Integer, ByVal IsSubSystem As Boolean)
        InitializeComponent()
        If IsSubSystem Then Me.Text = "EditSubSystemType"
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        If IsSubSystem Then LabelComponentType.Text = oResManager.GetString("SubSystemType")
        mvarDrawingName = DrawingName
        mvarDatabasePath = DatabasePath
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub EditSymbolProperties_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oLibData As New LibrariesData(mvarDatabasePath)
        Dim oSymbol As DataTable = oLibData.GetSymbolDetailsByDrawingName(mvarDrawingName)
        oLibData.Dispose()
        If oSymbol.Rows.Count = 0 Then Exit Sub
        EditComponentType.FillComponentTypes(ComboComponentType, CInt(oSymbol.Rows(0)("ApplicationID")), CInt(oSymbol.Rows(0)("ComponentTypeID")))
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If ComboComponentType.SelectedValue IsNot Nothing Then
            Dim oLibData As New LibrariesData(mvarDatabasePath)
            oLibData.UpdateSymbolComponentType(mvarDrawingName, CInt(ComboComponentType.SelectedValue))
            oLibData.Dispose()
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
