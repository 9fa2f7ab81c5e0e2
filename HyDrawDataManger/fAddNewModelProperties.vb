''' <summary>
''' Creates a model of a component type from the values typed in; NewModelID is its ID.
''' </summary>
Public Class fAddNewModelProperties

    Private Shared oResManager As VestLocalization.ResManager
    Private mvarComponentTypeID As Integer
    Public NewModelID As Integer = 0

    ''' <param name="SymbolTypeID">The application (symbol type) of the component type</param>
    Public Sub New(ByVal SymbolTypeID As Integer, ByVal ComponentType As String, ByVal IsSubSystem As Boolean)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Dim oCompData As New ComponentData("", Nothing, 0)
        mvarComponentTypeID = oCompData.GetCompTypeIDFromCompType(ComponentType, SymbolTypeID)
        oCompData.Dispose()
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub fAddNewModelProperties_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        EditModelProperties1.ShowNewModelProperties(mvarComponentTypeID)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If EditModelProperties1.SaveAsNewModel(NewModelID) Then Me.DialogResult = DialogResult.OK
    End Sub

End Class
