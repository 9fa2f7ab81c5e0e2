''' <summary>
''' Keeps node records as four parallel string arrays that share one count, with entries starting at
''' index 1 and slot 0 left empty. AddNode grows all four arrays together, so a given index names
''' the same node in each, and the get methods read them back by that index. A separate lookup
''' method reads a symbol's path, application name and component type for a drawing from a library
''' database.
''' </summary>
Friend Class CNodeData

    Private mvarNodeID() As String
    Private mvarNodeName() As String
    Private mvarNodeParentID() As String
    Private mvarNodeTag() As String
    Private mvarCount As Int16
    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarNodeID(mvarCount)
        ReDim mvarNodeName(mvarCount)
        ReDim mvarNodeParentID(mvarCount)
        ReDim mvarNodeTag(mvarCount)
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    Public Sub AddNode(ByVal oNodeID As String, ByVal oParenID As String, ByVal oNodeName As String, ByVal oNodeTag As String)

        ' Each add copies every array to one element larger, so after three adds the valid indices
        ' are 1 to 3. The Int16 count overflows after 32767 nodes.
        mvarCount = mvarCount + 1
        ReDim Preserve mvarNodeID(mvarCount)
        ReDim Preserve mvarNodeName(mvarCount)
        ReDim Preserve mvarNodeParentID(mvarCount)
        ReDim Preserve mvarNodeTag(mvarCount)

        mvarNodeID(mvarCount) = oNodeID
        mvarNodeName(mvarCount) = oNodeName
        mvarNodeParentID(mvarCount) = oParenID
        mvarNodeTag(mvarCount) = oNodeTag
    End Sub
    Public Function getCount() As Int16
        getCount = mvarCount
    End Function
    Public Function getNodeTag(ByVal Index As Int16) As String
        ' There is no bounds check: index 0 returns the empty slot, and an index above the count
        ' throws.
        getNodeTag = mvarNodeTag(Index)
    End Function
    Public Function getNodeID(ByVal Index As Int16) As String
        getNodeID = mvarNodeID(Index)
    End Function
    Public Function getNodeName(ByVal Index As Int16) As String
        getNodeName = mvarNodeName(Index)
    End Function
    Public Function getNodeParentID(ByVal Index As Int16) As String
        getNodeParentID = mvarNodeParentID(Index)
    End Function
    Public Function GetSymbolDetailsByDrawingName(ByVal strDatabasePath As String, ByVal strDrawingName As String, ByRef strPath As String, ByRef strSymbolType As String, ByRef strCompType As String, ByRef strMsg As String) As Boolean
        Dim mLibraryData As HyDrawDataManger.LibrariesData
        Dim mHyDrawGenData As HyDrawDataManger.HyDrawGenData
        Dim mComponentData As HyDrawDataManger.ComponentData
        Dim mResult As Boolean = False
        Dim mTable As DataTable


        mLibraryData = New HyDrawDataManger.LibrariesData(strDatabasePath, String.Empty, Nothing, 0)
        mTable = mLibraryData.GetSymbolDetailsByDrawingName(strDrawingName)

        mHyDrawGenData = New HyDrawDataManger.HyDrawGenData("", Nothing, 0)
        mComponentData = New HyDrawDataManger.ComponentData("", Nothing, 0)

        Try
            ' If several rows match, the ByRef outputs are overwritten on each pass, so the last
            ' row's values are returned. With no rows they keep their incoming values and the
            ' result stays False.
            For i As Integer = 0 To mTable.Rows.Count - 1
                strPath = mTable.Rows(i).Item("Path")
                strSymbolType = mHyDrawGenData.GetApplicationName(CInt(mTable.Rows(i).Item("ApplicationID")))
                strCompType = mComponentData.GetCompTypeFromCompTypeID(CInt(mTable.Rows(i).Item("ComponentTypeID")))
                mResult = True
            Next
        Finally
            ' Disposal runs in Finally, so the three data objects are released even if a row
            ' lookup throws.
            mTable = Nothing
            mLibraryData.Dispose()
            mLibraryData = Nothing

            mHyDrawGenData.Dispose()
            mHyDrawGenData = Nothing

            mComponentData.Dispose()
            mComponentData = Nothing
        End Try

        Return mResult
    End Function
End Class
