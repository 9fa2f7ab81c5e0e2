' Shows a dialog listing the component types the caller reports as missing, lets the user map each
' one to an existing component type, and returns the mappings as type IDs. AssignComponentTypes
' stores the missing list and then opens the form modally. The Load handler adds one grid row per
' entry, and the assign button fills the selected row's second cell from a SelectComponentType
' picker. The shared resource manager must be set through SetResourceManager before construction,
' because the constructor localizes the controls with it.
Imports VestLocalization

Public Class AssignComponentType
    Private mvarMissingCompTypes As Collection
    Private Shared mResManager As ResManager
    Private oApplicationType As Integer = 1

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        mResManager = oResourceManager
    End Sub
    Private Sub AssignComponentType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim n As Integer
        ' The VB Collection is 1-based, so rows are added for items 1 through Count. The empty
        ' second cell lets the OK check call ToString without meeting a null.
        n = mvarMissingCompTypes.Count
        For i = 1 To n
            Dim index As Integer = dgvComponentTypes.Rows.Add()

            Me.dgvComponentTypes.Rows(index).Cells(0).Value = mvarMissingCompTypes(i)
            Me.dgvComponentTypes.Rows(index).Cells(1).Value = String.Empty
        Next i
    End Sub
    Private Sub BtnAssignCompType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAssignCompType.Click

        Dim CompTypeFrm As HyDrawDataManger.SelectComponentType

        Call HyDrawDataManger.SelectComponentType.SetResourceManager(mResManager)
        CompTypeFrm = New HyDrawDataManger.SelectComponentType(oApplicationType, False, False)

        If CompTypeFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.dgvComponentTypes.SelectedRows(0).Cells(1).Value = CompTypeFrm.SelectedItem
        End If

        CompTypeFrm.Dispose()
        CompTypeFrm = Nothing

        ' OK stays disabled until every row has an assigned type, so the caller only reads
        ' complete mappings.
        For i As Integer = 0 To Me.dgvComponentTypes.Rows.Count - 1
            If Me.dgvComponentTypes.Rows(i).Cells(1).Value.ToString = String.Empty Then
                Me.butOK.Enabled = False
                Exit Sub
            End If
        Next

        Me.butOK.Enabled = True
    End Sub
    Public Function AssignComponentTypes(ByRef AssignedCompTypes As Collection, ByVal ApplicationID As Integer, ByVal missingCompTypes As Collection) As Boolean
        Dim mComponentType As String
        Dim mEquivalentCompType As String
        Dim mComponentData As HyDrawDataManger.ComponentData

        mvarMissingCompTypes = missingCompTypes

        If ShowDialog() = Windows.Forms.DialogResult.OK Then
            mComponentData = New HyDrawDataManger.ComponentData("", Nothing, 0)
            For i As Integer = 0 To Me.dgvComponentTypes.Rows.Count - 1
                mComponentType = Me.dgvComponentTypes.Rows(i).Cells(0).Value
                mEquivalentCompType = Me.dgvComponentTypes.Rows(i).Cells(1).Value
                ' Each ID is keyed by the original missing type name, so a repeated name makes
                ' Collection.Add raise an error.
                AssignedCompTypes.Add(mComponentData.GetCompTypeIDFromCompType(mEquivalentCompType, ApplicationID), mComponentType)
            Next
            mComponentData.Dispose()
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub New(oAppType As Integer)
        InitializeComponent()
        Me.oApplicationType = oAppType

        mResManager.UpdateFromResourceFile(Controls, Text)
    End Sub
End Class
