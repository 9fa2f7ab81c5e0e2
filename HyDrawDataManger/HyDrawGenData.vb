''' <summary>
''' The main HyDraw database (HyDrawGenData.mdb in CUtility.DataPath): the libraries catalogue and
''' the applications (symbol types).
''' </summary>
Public Class HyDrawGenData
    Inherits CDataManger

    Private Const DataBaseName As String = "HyDrawGenData"

    ''' <param name="DataFolder">Folder of HyDrawGenData.mdb; empty for CUtility.DataPath</param>
    Public Sub New(Optional ByVal DataFolder As String = "", Optional ByVal HydrawUtility As Object = Nothing, Optional ByVal showMsg As Short = 0)
        If DataFolder.Trim = String.Empty Then DataFolder = New HyDrawLibraryManager_Utility.CUtility().DataPath
        OpenConnection(DataFolder & "\" & DataBaseName & ".mdb", DataBaseName, HydrawUtility)
    End Sub

    ''' <summary>The name of the main database, the schema source of a new SQL library.</summary>
    Public Function GetDataBaseName() As String
        Return DataBaseName
    End Function

    Public Function GetApplicationName(ByVal ApplicationID As Integer) As String
        Return "" & GetScalar("Select ApplicationName From Applications Where ApplicationID=?", ApplicationID)
    End Function

    ''' <summary>The ID of an application (symbol type); 0 when unknown.</summary>
    Public Function GetApplicationID(ByVal ApplicationName As String) As Integer
        Return CInt(GetScalar("Select ApplicationID From Applications Where ApplicationName=?", ApplicationName))
    End Function

    ''' <summary>The library marked as default; empty when none is.</summary>
    Public Function GetDefaultLibrary() As String
        Return "" & GetScalar("Select LibraryName From Libraries Where IsDefault<>0")
    End Function

    ''' <summary>Marks (1) or unmarks (0) a library as the default one.</summary>
    Public Function SetDefaultLibrary(ByVal LibraryName As String, ByVal IsDefault As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Libraries Set IsDefault=? Where LibraryName=?", IsDefault <> 0, LibraryName)
    End Function

    ''' <summary>Library names are unique regardless of case (they name folders and files).</summary>
    Public Function isLibraryExist(ByVal LibraryName As String) As Boolean
        Return CInt(GetScalar("Select Count(*) From Libraries Where LibraryName=?", LibraryName)) > 0
    End Function

    Public Function AddLibrary(ByVal LibraryName As String, ByVal DatabaseName As String, ByVal LibraryPath As String, ByVal IsUserData As Integer, ByVal IsSubSystem As Integer, ByVal BaseLibraryID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Insert Into Libraries (LibraryName,DatabaseName,LibraryPath,IsUserData,IsSubSystem,BaseLibraryID) Values(?,?,?,?,?,?)",
                                                LibraryName, DatabaseName, LibraryPath, IsUserData <> 0, IsSubSystem <> 0, BaseLibraryID)
    End Function

    Public Function UpdateLibrary(ByVal OldLibraryName As String, ByVal NewLibraryName As String, ByVal DatabaseName As String, ByVal LibraryPath As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Update Libraries Set LibraryName=?,DatabaseName=?,LibraryPath=? Where LibraryName=?",
                                                NewLibraryName, DatabaseName, LibraryPath, OldLibraryName)
    End Function

    Public Function DeleteLibrary(ByVal LibraryName As String) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From Libraries Where LibraryName=?", LibraryName)
    End Function

    ''' <summary>The catalogue, in the order the libraries were added.</summary>
    Public Function GetLibraries() As DataTable
        Return FillDataTable("Select LibraryID,LibraryName,DatabaseName,LibraryPath,IsUserData,IsSubSystem,BaseLibraryID,IsDefault From Libraries Order By LibraryID", "Libraries")
    End Function

#Region " SQL library "
    ' The SQL-library mode (CUtility.UseSQLLibrary) keeps each library in a database of the
    ' server instead of a file; these are filled in with that mode.

    Public Function CreateNewSQLDatabase(ByVal DatabaseName As String) As Boolean
        Return False
    End Function

    Public Function CopyParentSchema(ByVal DatabaseName As String, ByVal SourceDatabaseName As String) As Boolean
        Return False
    End Function

    Public Function RenameDatabase(ByVal OldDatabaseName As String, ByVal NewDatabaseName As String) As Boolean
        Return False
    End Function

    Public Function DeleteDatabase(ByVal DatabaseName As String) As Boolean
        Return False
    End Function
#End Region

End Class
