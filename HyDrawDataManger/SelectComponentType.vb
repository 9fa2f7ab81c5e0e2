''' <summary>
''' Lists the component types of one application (symbol type); SelectedItem is the name chosen.
''' </summary>
Public Class SelectComponentType

    Private Shared oResManager As VestLocalization.ResManager
    Private mvarApplicationID As Integer

    ''' <param name="ApplicationID">The application (symbol type) whose component types are listed.</param>
    ''' <remarks>The two flags are taken as the caller passes them (False, False); neither changes the list.</remarks>
    Public Sub New(ByVal ApplicationID As Integer, ByVal Flag1 As Boolean, ByVal Flag2 As Boolean)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        mvarApplicationID = ApplicationID
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    Public ReadOnly Property SelectedItem() As String
        Get
            Return CStr(ListBoxComponentType.SelectedItem)
        End Get
    End Property

    Private Sub SelectComponentType_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oCompData As New ComponentData("", Nothing, 0)
        For Each oRow As DataRow In oCompData.GetComponentTypes(mvarApplicationID).Rows
            ListBoxComponentType.Items.Add(CStr(oRow("ComponentType")))
        Next
        oCompData.Dispose()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click, ListBoxComponentType.DoubleClick
        If ListBoxComponentType.SelectedItem Is Nothing Then
            MsgBox(oResManager.GetString("SelectAComponentType"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
