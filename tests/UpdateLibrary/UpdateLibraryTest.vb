''' <summary>
''' Tests the update-library window, the component-type assignment dialog and the handling of
''' service exceptions, all by driving modal forms through WhenShown. WhenShown takes a snapshot of
''' the open forms, then on each Application.Idle looks for a visible form, created on this thread,
''' that was not in the snapshot. When it finds one it unhooks itself and runs the action, so each
''' call handles one form and must be registered before the call that shows that dialog. An action
''' can register a further WhenShown, which handles the next dialog opened by a button in the
''' current one. Find searches all nested containers for a control by name and casts it.
''' </summary>
Public Class UpdateLibraryTest

    ''' <summary>Runs Act on the next form this thread shows, from the loop of the modal dialog that shows it.</summary>
    Friend Shared Sub WhenShown(ByVal Act As Action(Of Form))
        Dim oOpen As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim oForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not f.InvokeRequired AndAlso Not oOpen.Contains(f))
                If oForm Is Nothing Then Return
                ' The handler is removed before Act runs, because Act may open another modal
                ' dialog whose loop raises Idle again and would otherwise rerun this handler.
                RemoveHandler Application.Idle, h
                Act(oForm)
            End Sub
        AddHandler Application.Idle, h
    End Sub

    Friend Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Indexing the first match throws when no control has that name.
        Return CType(oForm.Controls.Find(sName, True)(0), T)
    End Function

    <Fact>
    Public Sub OpensTheUpdateLibraryWindow()
        Using oForm As New Hydraw_UpdateLibrary.UpdateLibrary()
            oForm.Show()
            Application.DoEvents()
            Assert.True(oForm.Visible)
            Assert.Equal(1, Find(Of TreeView)(oForm, "TVAdd").ImageList.Images.Count)
        End Using
    End Sub

    <Fact>
    Public Sub MapsEachMissingComponentTypeToAnExistingOne()
        Dim sDataPath As String = Path.Combine(Path.GetTempPath(), "HyDrawUpdate" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDataPath)
        HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = sDataPath
        HyDrawDataMangerTest.CreateDatabase("ComponentData.sql", Path.Combine(sDataPath, "ComponentData.mdb"))
        Using oConn As New OleDbConnection("Data Source=" & Path.Combine(sDataPath, "ComponentData.mdb"))
            oConn.Open()
            ' On the fresh database these rows get IDs 1 to 3: Valve for application 2, then Valve
            ' and Pump for application 1. The expected IDs 2 and 3 show that only application 1's
            ' types are offered.
            Call New OleDbCommand("Insert Into ComponentTypes (ComponentType,ApplicationID) Values ('Valve',2),('Valve',1),('Pump',1)", oConn).ExecuteNonQuery()
        End Using
        Dim missingCompTypes As New Collection From {"Check Valve", "Motor Pump"}
        Dim AssignedCompTypes As New Collection
        Dim OKEnabled As New List(Of Boolean)
        Hydraw_UpdateLibrary.AssignComponentType.SetResourceManager(New VestLocalization.ResManager)

        WhenShown(Sub(f)
                      Dim oGrid As DataGridView = Find(Of DataGridView)(f, "dgvComponentTypes")
                      For i As Integer = 0 To 1
                          Dim sType As String = {"Valve", "Pump"}(i)
                          ' Each missing type's grid row is made current before the inner hook
                          ' picks the existing type and Assign is clicked.
                          oGrid.CurrentCell = oGrid.Rows(i).Cells(0)
                          WhenShown(Sub(s)
                                        Find(Of ListBox)(s, "ListBoxComponentType").SelectedItem = sType
                                        Find(Of Button)(s, "ButtonOK").PerformClick()
                                    End Sub)
                          Find(Of Button)(f, "BtnAssignCompType").PerformClick()
                          ' The recorded OK states, False after the first assignment and True
                          ' after the second, show that OK becomes enabled only once every missing
                          ' type is assigned.
                          OKEnabled.Add(Find(Of Button)(f, "butOK").Enabled)
                      Next
                      Find(Of Button)(f, "butOK").PerformClick()
                  End Sub)
        Assert.True(New Hydraw_UpdateLibrary.AssignComponentType(1).AssignComponentTypes(AssignedCompTypes, 1, missingCompTypes))
        Assert.Equal({False, True}, OKEnabled)
        Assert.Equal(2, AssignedCompTypes("Check Valve"))
        Assert.Equal(3, AssignedCompTypes("Motor Pump"))

        ' Cancel makes AssignComponentTypes return False and leaves the earlier two entries as
        ' they were.
        WhenShown(Sub(f) Find(Of Button)(f, "butCancel").PerformClick())
        Assert.False(New Hydraw_UpdateLibrary.AssignComponentType(1).AssignComponentTypes(AssignedCompTypes, 1, missingCompTypes))
        Assert.Equal(2, AssignedCompTypes.Count)
        Directory.Delete(sDataPath, True)
    End Sub

    <Fact>
    Public Sub ShowsTheDialogForEachServiceException()
        ' Each case gives the exception, the type name of the form expected to show, and the value
        ' ProcessServiceException should return; only the security exception expects True.
        For Each oCase As Object() In {
                New Object() {New EndpointNotFoundException("no endpoint"), "WebServiceConnectionErrorMsgBox", False},
                New Object() {New ProtocolException("bad protocol"), "WebServiceConnectionErrorMsgBox", False},
                New Object() {New CommunicationException("no line"), "WebServiceConnectionErrorMsgBox", False},
                New Object() {New MessageSecurityException("bad key"), "WebserviceMessageSecurityException", True},
                New Object() {New TimeoutException("late"), "MessageBoxForm", False},
                New Object() {New InvalidOperationException("other"), "CydeVik", False}}
            Dim ex As Exception = oCase(0)
            Dim sShown As String = Nothing, sText As String = Nothing
            WhenShown(Sub(f)
                          sShown = f.GetType().Name
                          ' A plain message box carries its text in its title, while the other
                          ' forms show it in LblMessage.
                          sText = If(sShown = "MessageBoxForm", f.Text, Find(Of Label)(f, "LblMessage").Text)
                          f.Close()
                      End Sub)
            Assert.Equal(oCase(2), New Hydraw_UpdateLibrary.HyDrawException().ProcessServiceException(ex))
            Assert.Equal(oCase(1), sShown)
            Select Case sShown
                ' For a timeout the box shows a fixed support text instead of the exception's
                ' message.
                Case "MessageBoxForm" : Assert.Equal("SupportSite.example", sText)
                Case "WebserviceMessageSecurityException" : Assert.StartsWith("The server could not verify", sText)
                Case Else : Assert.Equal(ex.Message, sText)
            End Select
        Next
    End Sub

End Class
