''' <summary>
''' The libraries catalogue as read from HyDrawGenData when made; index i runs over the
''' libraries in the order they were added. ID 0 and the name "None" stand for no library.
''' </summary>
Public Class CLibraryList

    Private oLibraries As DataTable
    Private oUtility As New HyDrawLibraryManager_Utility.CUtility

    Public Sub New()
        Dim oHyDrawGenData As New HyDrawGenData
        If oHyDrawGenData.oConn.State <> ConnectionState.Closed Then oLibraries = oHyDrawGenData.GetLibraries()
        oHyDrawGenData.Dispose()
        If oLibraries Is Nothing Then oLibraries = New DataTable("Libraries")
    End Sub

    Private Function FindRow(ByVal Column As String, ByVal Value As Object) As DataRow
        For Each oRow As DataRow In oLibraries.Rows
            If String.Equals(oRow(Column).ToString, CStr(Value), StringComparison.OrdinalIgnoreCase) Then Return oRow
        Next
        Return Nothing
    End Function

    Private Function GetValue(ByVal Column As String, ByVal Value As Object, ByVal Field As String) As Object
        Dim oRow As DataRow = FindRow(Column, Value)
        If oRow Is Nothing Then Return Nothing
        Return oRow(Field)
    End Function

    Public Function GetCount() As Integer
        Return oLibraries.Rows.Count
    End Function

    Public Function GetLibraryName(ByVal Index As Integer) As String
        Return oLibraries.Rows(Index)("LibraryName").ToString
    End Function

    Public Function GetLibraryID(ByVal Index As Integer) As Integer
        Return CInt(oLibraries.Rows(Index)("LibraryID"))
    End Function

    Public Function IsUserData(ByVal Index As Integer) As Boolean
        Return CBool(oLibraries.Rows(Index)("IsUserData"))
    End Function

    Public Function IsSubSystem(ByVal Index As Integer) As Boolean
        Return CBool(oLibraries.Rows(Index)("IsSubSystem"))
    End Function

    Public Function GetLibraryIDByName(ByVal LibraryName As String) As Integer
        Return CInt(GetValue("LibraryName", LibraryName, "LibraryID"))
    End Function

    Public Function GetNameByLibraryID(ByVal LibraryID As Integer) As String
        Return "" & GetValue("LibraryID", LibraryID, "LibraryName")
    End Function

    ''' <summary>The library's folder under SymbolLibraryPath that holds its Symbols folder.</summary>
    Public Function GetLibraryPathByLibraryID(ByVal LibraryID As Integer) As String
        Return "" & GetValue("LibraryID", LibraryID, "LibraryPath")
    End Function

    ''' <summary>The file name of the library's database.</summary>
    Public Function GetDatabaseNameByLibraryID(ByVal LibraryID As Integer) As String
        Return "" & GetValue("LibraryID", LibraryID, "DatabaseName")
    End Function

    ''' <summary>
    ''' The full path of the library's database: SymbolLibraryPath\lib\MenuData\file, or
    ''' SubSystemDataPath\MenuData\file for a subsystem library; empty for no library.
    ''' </summary>
    Public Function GetDatatPathByLibraryID(ByVal LibraryID As Integer) As String
        Dim oRow As DataRow = FindRow("LibraryID", LibraryID)
        If oRow Is Nothing Then Return String.Empty
        If CBool(oRow("IsSubSystem")) Then Return oUtility.SubSystemDataPath & "\MenuData\" & oRow("DatabaseName").ToString
        Return oUtility.SymbolLibraryPath & "\" & oRow("LibraryName").ToString & "\MenuData\" & oRow("DatabaseName").ToString
    End Function

    Public Function IsUserDataByInternalName(ByVal LibraryName As String) As Boolean
        Return CBool(GetValue("LibraryName", LibraryName, "IsUserData"))
    End Function

    ''' <summary>The ID of the library's parent (base) library; 0 when it has none.</summary>
    Public Function BasLibraryIDByInternalName(ByVal LibraryName As String) As Integer
        Return CInt(GetValue("LibraryName", LibraryName, "BaseLibraryID"))
    End Function

End Class
