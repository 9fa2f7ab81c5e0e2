''' <summary>
''' Sets the component type (in a subsystem library: the subsystem type) of one symbol of a
''' library file: the folder dialog EditComponentType for a single symbol.
''' </summary>
Public Class EditSymbolProperties
    Inherits EditComponentType

    Private mvarDrawingName As String

    Public Sub New(ByVal DrawingName As String, ByVal DatabasePath As String, ByVal LibraryID As Integer, ByVal IsSubSystem As Boolean)
        MyBase.New(0, DatabasePath, IsSubSystem)
        If Not IsSubSystem Then Me.Text = oResManager.GetString("EditSymbolProperties")
        mvarDrawingName = DrawingName
    End Sub

    Protected Overrides Function GetSymbols(ByVal oLibData As LibrariesData) As DataTable
        Return oLibData.GetSymbolDetailsByDrawingName(mvarDrawingName)
    End Function

    Protected Overrides Sub SetComponentType(ByVal oLibData As LibrariesData, ByVal ComponentTypeID As Integer)
        oLibData.UpdateSymbolComponentType(mvarDrawingName, ComponentTypeID)
    End Sub

End Class
