' Opens one OLE DB connection to a geometry library, either an Access file in a data folder or a
' SQL Server catalog, and reads and edits its tables: CADFiles, Category, FolderPath (root
' folders), SubFolders and the ComponentCADFile rows that link components to files. The
' constructor builds and opens oConn, and every other method uses that one connection, so
' construction comes first and Dispose or CloseConnection ends use of the object. Reads go through
' FillUsingAdapterAndReturnDataTable or the ExecuteScalar helpers, which turn failures into
' Nothing, 0, False or an empty string. Writes go through TransactedCommandExicuteNonQuery, with
' one transaction per statement. Methods that take names first resolve IDs with the Get...ID
' lookups, which yield 0 when no row matches.
Imports System.Data.OleDb
Imports HyDrawLibraryManager_AddGeometry.MAddGeometry
Imports System.Runtime.InteropServices

''' <summary>
''' Class representing the Source Database File
''' </summary>
''' <remarks></remarks>
Public Class GeometryData
    Implements IDisposable
    'Make the connection global for this class
    '-----------------------------------------
    Public oConn As OleDbConnection
    ''' <summary>
    ''' Dispose(Boolean) sets this, so a second Dispose does not call CloseConnection again.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls
    ''' <summary>
    ''' Every user-facing message in the constructor takes its text from GetString keys on this
    ''' object.
    ''' </summary>
    Private oResManager As VestLocalization.ResManager = New VestLocalization.ResManager
    ''' <summary>
    ''' Shared across all instances, this holds the last SQL catalog name that CheckDBExistence was
    ''' asked about and failed, which lets later constructions skip the check for that name.
    ''' </summary>
    Private Shared PrevLibName As String = String.Empty
    ''' <summary>
    ''' Create the Connection object
    ''' </summary>
    ''' <param name="DataFolder">Path to the folder where the development file resides</param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal DataFolder As String = "", Optional ByVal HydrawUtility As Object = Nothing, Optional ByVal showMsg As Short = 0)

        Dim strConn As String
        Dim UserName As String, Password As String
        ' This is the default catalog name. The Try below overwrites it from the utility object
        ' unless reading fails before that assignment.
        Dim SQLDB As String = "GeometryData"
        Try
            ' With no utility object passed, GetUtility runs and the catalog comes from outility.
            ' Otherwise the SQL settings are read late-bound from the object given.
            If HydrawUtility Is Nothing Then
                GetUtility()
                SQLDB = outility.SQLGeometryData
            Else
                UseSQLLibrary = HydrawUtility.UseSQLLibrary
                SQLServerName = HydrawUtility.SQLServerName
                SQLUserName = HydrawUtility.SQLUserName
                SQLPassword = HydrawUtility.SQLPassword
                SQLDB = HydrawUtility.SQLGeometryData
            End If
        Catch
            ' Any failure while reading the settings falls back to the Access file by clearing the
            ' SQL flag, server and credentials.
            UseSQLLibrary = False
            SQLServerName = String.Empty
            SQLUserName = String.Empty
            SQLPassword = String.Empty
        End Try

        If Not UseSQLLibrary Then
            ' A blank DataFolder is replaced by DataFodlerPath before the file name is appended,
            ' e.g. a folder C:\Lib gives C:\Lib\GeometryData.mdb.
            If DataFolder.Trim = String.Empty Then DataFolder = DataFodlerPath
            Dim AccessConnection As String = DataFolder & "\GeometryData.mdb"
            'Define the connection string for connecting to the access database
            '------------------------------------------------------------------
            strConn = "Provider=Microsoft.ACE.OLEDB.16.0;OLE DB Services = -4; Data Source=" & AccessConnection
        Else
            ' SetEncryptor runs before DecryptText. The stored user name and password pass through
            ' DecryptText, and the results go into the connection string.
            SetEncryptor()
            UserName = DecryptText(SQLUserName)
            Password = DecryptText(SQLPassword)
            ' Server, catalog and credentials are joined into one connection string for the SQL
            ' Server OLE DB provider.
            strConn = "Provider=MSOLEDBSQL;Data Source=" & SQLServerName & ";Initial Catalog=" & SQLDB & ";User id=" & UserName & ";Password=" & Password & ";"

        End If
        'Create the connection object
        '----------------------------
        oConn = New OleDbConnection(strConn)
        'Open the connection
        '-------------------
        Try
            ' A failed Open does not throw out of the constructor: each Catch below returns with
            ' oConn created but closed, so the caller still gets an object whose later calls run
            ' without an open connection.
            oConn.Open()
        Catch ex As InvalidOperationException
            ' ConnErrorMsgShown gates the dialog: once one connection failure has been shown,
            ' later ones exit without a message.
            If ConnErrorMsgShown Then Exit Sub
            ConnErrorMsgShown = True
            ' An InvalidOperationException from Open is reported as a missing database engine, and
            ' the message is chosen to match the bitness of the running process.
            If is64BitProcess Then
                MsgBox(oResManager.GetString("FollowingErrorOccurredWhileCreatingDatabaseConnection") & Environment.NewLine &
                       oResManager.GetString("MicrosoftAccessDatabaseEngine201064BitVersionIsNotInstalledPleaseInstallTheAccessDatabaseEngineFromTheHydrawSetup"),
                            MsgBoxStyle.OkOnly, "HyDraw Data Manager")
            Else
                MsgBox(oResManager.GetString("FollowingErrorOccurredWhileCreatingDatabaseConnection") & Environment.NewLine &
                       oResManager.GetString("MicrosoftAccessDatabaseEngine201032BitVersionIsNotInstalledPleaseInstallTheAccessDatabaseEngineFromTheHydrawSetup"),
                          MsgBoxStyle.OkOnly, "HyDraw Data Manager")

            End If
        Catch ex As SEHException
            If ConnErrorMsgShown Then Exit Sub
            ConnErrorMsgShown = True
            If is64BitProcess Then
                Dim ErrMsg As String
                ' In a 64-bit process the advice depends on Is32BitAccess.
                If Is32BitAccess() Then
                    ErrMsg = oResManager.GetString("YouAreUsing32BitMicrosoftAccessDriverIn64BitOperatingSystemPleaseReconfigure64BitMicrosoftAccessDriverAndTryAgain")
                Else
                    ErrMsg = oResManager.GetString("PleaseMakeSure32BitMicrosoftOfficeIsNotInstalledAsThisWillCauseConfigurationInconsistenciesWithThe64BitMicrosoftAccessDriverUsedInTheProgram")
                End If
                MsgBox(oResManager.GetString("FollowingErrorOccurredWhileCreatingDatabaseConnection") & Environment.NewLine & Environment.NewLine & ErrMsg,
                            MsgBoxStyle.OkOnly, "HyDraw Data Manager")
            Else
                ' A 32-bit process shows the exception's own text, after one line break rather
                ' than two.
                MsgBox(oResManager.GetString("FollowingErrorOccurredWhileCreatingDatabaseConnection") & Environment.NewLine & ex.Message,
                            MsgBoxStyle.OkOnly, "HyDraw Data Manager")


            End If
        Catch ex As Exception   'show the exception here in sql case
            ' In SQL mode CheckDBExistence tells the user of a missing database and SQLDB is recorded
            ' in the shared PrevLibName; either way the constructor returns with the connection not
            ' open. With the Access file, exceptions of other types end up here and are dropped
            ' without a message.
            If UseSQLLibrary Then  'do not show error message in Ole DB expects table name, which is not expected and would confuse the user (we just switched to SQL database by mistake)
                ' showMsg = 0 consults PrevLibName before checking. showMsg = 1 calls
                ' CheckDBExistence on every construction. Other values skip the first test.
                If showMsg = 0 Then  'in case of setting minimizing the error messages
                    ' CheckDBExistence (which tells the user) runs only when PrevLibName differs
                    ' from SQLDB, so a missing database is reported once.
                    If Not PrevLibName.Equals(SQLDB) AndAlso Not CheckDBExistence(SQLDB, UserName, Password) Then
                        PrevLibName = SQLDB
                        Exit Sub
                    End If
                ElseIf showMsg = 1 And Not CheckDBExistence(SQLDB, UserName, Password) Then   'include this means that only to check if need to warn the user about the non existence of the SQL lib for the first time after opening the application
                    PrevLibName = SQLDB
                    Exit Sub
                End If
            End If
        End Try

    End Sub

#Region " Dispose "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only the disposing = True path closes the connection. disposedValue then blocks repeat
    ''' calls, so CloseConnection runs at most once through Dispose.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                CloseConnection()
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region


    ''' <summary>
    ''' Close the connection
    ''' </summary>
    ''' <remarks></remarks>
    Sub CloseConnection()
        'Attempt to close the connection
        '-------------------------------
        Try
            ' Errors from Close are swallowed. The Finally still drops the reference, so after
            ' this call oConn is Nothing and this instance has no connection object for further
            ' queries.
            oConn.Close()
        Catch Err As Exception
        Finally
            'In all cases, de-reference the connection object so
            'that the garbage collector could reclaim its space in memory
            '------------------------------------------------------------
            oConn = Nothing
        End Try
    End Sub
    '''<summary>
    ''' Return Geometry files filtered by category and file name.
    ''' </summary>
    ''' <param name="Category">Category of the files</param>
    ''' <param name="FileName">File name if it's all the file names in this category then give empty string</param>
    ''' <returns>Data Table</returns>
    ''' <remarks></remarks>
    Public Function GetGeometry(ByVal Category As String, ByVal FileName As String) As DataTable
        ' The query is assembled as text. Only the file-name prefix comes from free input, and its
        ' quotes are doubled below.
        Dim strSql As String = String.Empty
        Dim CategoryID As Integer

        ' An unknown or empty category gives CategoryID 0, and the > 0 test then leaves out the
        ' category filter. For example, Category "Unknown" with FileName "" lists every file.
        CategoryID = GetCategoryID(Category)
        ' This is an implicit inner join of four tables: a file appears only if its subfolder,
        ' category and root folder rows all exist.
        strSql = "Select FileName,CategoryName,FolderName, FolderPath from CADFiles ,SubFolders,Category,FolderPath Where CADFiles.subFolderID=SubFolders.SubfolderID and CADFiles.CategoryID=Category.CategoryID  and Subfolders.FolderID=FolderPath.ID"
        If CategoryID > 0 Then
            strSql = strSql & " And CADFiles.CategoryID= " & CategoryID
        End If
        If FileName <> "" Then
            ' FileName is a prefix match, so "Val" becomes LIKE 'Val%'. Single quotes are doubled
            ' so a name such as O'Ring stays inside the quoted literal.
            strSql = strSql & " And CADFiles.FileName like '" & Replace(FileName, "'", "''") & "%'"
        End If
        Return FillUsingAdapterAndReturnDataTable(strSql, "GeometryData")
    End Function

    Public Function GetLinkDataByModelCodeID(ByVal modelCodeID As Integer) As DataTable
        ' Lists each file linked to one component, with its category, the subfolder and root that
        ' locate it, and the root's web flag.
        Dim strSQL As String = "Select CADFiles.ID,FileName,CategoryName,FolderName, FolderPath,isWebFolder"
        strSQL &= " From CADFiles, Category, ComponentCADFile, SubFolders, FolderPath "
        strSQL &= " Where Category.CategoryID = CADFiles.CategoryID And CADFiles.ID = ComponentCADFile.FileID "
        strSQL &= " and CADFiles.SubFolderID = SubFolders.SubFolderID and SubFolders.FolderId = FolderPath.ID"
        ' The component ID is concatenated as an integer, so no parameter is bound.
        strSQL = strSQL & " and ComponentCADFile.CompId = " & modelCodeID
        Return FillUsingAdapterAndReturnDataTable(strSQL, "LinkedData")
    End Function

    Public Function GetFileDataByID(ByVal ID As Integer) As DataTable
        ' Returns the CADFiles rows with that ID. No match gives an empty table, and an
        ' OleDbException gives Nothing.
        Dim strSQL As String = "Select * from CADFiles Where ID=" & ID
        Return FillUsingAdapterAndReturnDataTable(strSQL, "CADFile")
    End Function

    Public Function GetLinkedModelCodeByGeoID(ByVal geometryID As Integer) As DataTable
        ' Returns the CompID of each link row that points at this file.
        Dim strSQL As String = "Select CompID From ComponentCADFile Where FileID=" & geometryID
        Return FillUsingAdapterAndReturnDataTable(strSQL, "FolderPath")
    End Function

    Public Function GetFoldersPath() As DataTable
        Dim strSQL As String = "Select * From FolderPath"
        Return FillUsingAdapterAndReturnDataTable(strSQL, "FolderPath")
    End Function

    Public Function GetSubFoldersPath() As DataTable
        Dim strSQL As String = "Select * From SubFolders"
        Return FillUsingAdapterAndReturnDataTable(strSQL, "SubFolders")
    End Function

    ''' <summary>
    ''' Only FolderName is selected, which is why ChangeRootFolder reads the name from column 0.
    ''' </summary>
    Public Function GetSubFoldersPath(ByVal FolderID As Integer) As DataTable
        Dim strSQL As String = "Select FolderName From SubFolders where FolderID =" & FolderID
        Return FillUsingAdapterAndReturnDataTable(strSQL, "SubFolders")
    End Function


    Public Function GetCategories() As DataTable

        Dim strSQL As String
        ' DISTINCT collapses duplicate category names into one row, sorted by name.
        strSQL = "SELECT distinct CategoryName from Category order by CategoryName"
        Return FillUsingAdapterAndReturnDataTable(strSQL, "Category")

    End Function
    'Get a data table given the sql select command
    Private Function FillUsingAdapterAndReturnDataTable(ByVal sqlselectCommand As String, ByVal TableName As String) As DataTable
        ' An OleDbException yields Nothing instead of a table, while other exception types
        ' propagate. CleanRootFolders tests for Nothing before use.
        Dim oTable As New DataTable(TableName) 'Create new table in memory
        Try
            ' DataAdapter.Fill opens a closed connection for the call and closes it again
            ' afterwards, so this path does not need oConn to be open already.
            Using oAdapter As New OleDbDataAdapter(sqlselectCommand, oConn)
                oAdapter.Fill(oTable)
            End Using
            FillUsingAdapterAndReturnDataTable = oTable
        Catch ex As OleDbException
            FillUsingAdapterAndReturnDataTable = Nothing

        End Try
    End Function

    Public Function DeleteCategory(ByRef CategoryName As String) As Boolean
        Dim sqlCommandText As String
        ' The name binds to the ? marker, and every Category row with that name is deleted. The
        ' ByRef argument is only read.
        sqlCommandText = "Delete From Category Where CategoryName=?"
        DeleteCategory = TransactedCommandExicuteNonQuery(sqlCommandText, CategoryName)

    End Function

    Public Function UpdateCategory(ByVal CategoryID As Integer, ByVal CategoryName As String) As Boolean
        Dim sqlCommandText As String
        ' Only the new name is a parameter; CategoryID is concatenated as an integer.
        sqlCommandText = "Update Category Set CategoryName=?"
        sqlCommandText = sqlCommandText & " Where CategoryID=" & CategoryID
        UpdateCategory = TransactedCommandExicuteNonQuery(sqlCommandText, CategoryName)
    End Function

    Public Function InsertCategory(ByVal CategoryName As String) As Boolean
        Dim sqlCommandText As String
        ' The name is bound as a parameter. Whether a second row with the same name is accepted
        ' depends on the table, since nothing here checks isCategoryExists.
        sqlCommandText = "Insert Into Category(CategoryName) Values(?)"
        InsertCategory = TransactedCommandExicuteNonQuery(sqlCommandText, CategoryName)
    End Function

    Public Function InsertSubFolder(ByVal FolderPath As String, ByVal SubFolderPath As String, ByVal isWebFolder As Boolean) As Boolean
        Dim sqlCommandText As String
        Dim RootFolderID As Integer

        ' The root row is created first when missing, so GetFolderPathID below can find an ID for
        ' it.
        If isFolderExists(FolderPath) = False Then ' in case the the folder is import while loading updatedLib.mdb 
            InsertFolder(FolderPath, isWebFolder)
        End If
        RootFolderID = GetFolderPathID(FolderPath)


        ' FolderName is bound as a parameter, and FolderID is the integer just looked up, e.g.
        ' root ID 4 gives Values(?,4).
        sqlCommandText = "Insert Into SubFolders(FolderName, FolderID) Values(?," & RootFolderID & ")"

        InsertSubFolder = TransactedCommandExicuteNonQuery(sqlCommandText, SubFolderPath)
    End Function

    Public Function InsertFolder(ByVal FolderPath As String, ByVal isWebfolder As Boolean) As Boolean
        Dim sqlCommandText As String
        ' The value GetBooleanValue returns for isWebfolder is concatenated into the VALUES list;
        ' the path is the only parameter.
        sqlCommandText = "Insert Into FolderPath(FolderPath,isWebfolder) Values(?," & GetBooleanValue(isWebfolder) & ")"

        InsertFolder = TransactedCommandExicuteNonQuery(sqlCommandText, FolderPath)
    End Function


    Public Function UpdateFolderPath(ByVal oldFolderPath As String, ByVal newFolderPath As String) As Boolean
        Dim sqlCommandText As String
        ' A rename onto a path already in FolderPath returns False without writing. Renaming A to
        ' B when B exists leaves both rows as they are.
        If isFolderExists(newFolderPath) Then  ' check if the new folder name is used before.
            UpdateFolderPath = False
            Exit Function
        End If

        sqlCommandText = "Update FolderPath set Folderpath=? Where folderpath=?"
        ' Parameters bind in order: newFolderPath fills the SET marker and oldFolderPath the WHERE
        ' marker. Subfolders keep their FolderID, so they follow the renamed root.
        UpdateFolderPath = TransactedCommandExicuteNonQuery(sqlCommandText, newFolderPath, oldFolderPath)
    End Function


    Public Function DeleteLinkData(ByRef FileName As String) As Boolean
        ' A file name not in CADFiles gives FileID 0, and the delete then targets links with
        ' FileID 0.
        Dim FileID As Integer = GetGeometryId(FileName)
        Dim sqlCommandText As String
        sqlCommandText = "Delete from ComponentCADFile Where FileID =" & FileID
        DeleteLinkData = TransactedCommandExicuteNonQuery(sqlCommandText)
    End Function
    Public Sub CleanRootFolders()
        ' first clean sub folders not attached to files.
        Dim dt As DataTable = GetSubFoldersPath()
        If Not dt Is Nothing Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' GetSubFoldersPath() selects all columns, which supplies SubFolderID here. A
                ' subfolder is deleted when no CADFiles row points at it.
                Dim subFolderID As Integer = CInt(dt.Rows(i).Item("SubFolderID"))
                If isSubFolderUsed(subFolderID) = False Then
                    DeleteSubFolder(subFolderID)
                End If
            Next
        End If

        dt = GetFoldersPath()
        If Not dt Is Nothing Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' A root is deleted when no SubFolders row refers to its ID.
                Dim rootFolderID As Integer = CInt(dt.Rows(i).Item("ID"))
                If isRootFolderUsed(rootFolderID) = False Then
                    DeleteFolder(rootFolderID)
                End If
            Next
        End If
    End Sub
    Public Function DeleteModelCodeLink(ByRef FileName As String, ByVal ModelCodeId As Integer) As Boolean
        Dim FileID As Integer = GetGeometryId(FileName)
        Dim sqlCommandText As String
        ' Removes only the one link between this file and this component, leaving the file's other
        ' links.
        sqlCommandText = "Delete from ComponentCADFile Where FileID =" & FileID & " and CompID = " & ModelCodeId
        DeleteModelCodeLink = TransactedCommandExicuteNonQuery(sqlCommandText)

    End Function

    Public Function DeleteGeometry(ByVal FileName As String) As Boolean
        Dim sqlCommandText As String
        Dim FileID As Integer = GetGeometryId(FileName)
        ' This statement deletes only the CADFiles row; ComponentCADFile links are removed through
        ' DeleteLinkData.
        sqlCommandText = "Delete From CADFiles Where ID=" & FileID
        DeleteGeometry = TransactedCommandExicuteNonQuery(sqlCommandText)
    End Function

    Public Function InsertGeometry(ByVal FileName As String, ByVal Category As String, ByVal FolderPath As String, ByVal SubfolderPath As String, ByVal isWebFolder As Boolean) As Boolean
        Dim sqlCommandText As String
        Dim strCategoryID As String
        Dim intCategoryID As Integer
        Dim strFolderPathID As String
        Dim intFolderPathID As Integer
        ' An unknown category gives ID 0, and that 0 is written as the CategoryID.
        intCategoryID = GetCategoryID(Category)
        strCategoryID = CType(intCategoryID, String)
        ' Creating the subfolder (and, through InsertSubFolder, its root) first lets
        ' GetSubFolderPathID find an ID for the new row.
        If isSubFolderExists(FolderPath, SubfolderPath) = False Then
            InsertSubFolder(FolderPath, SubfolderPath, isWebFolder)
        End If
        intFolderPathID = GetSubFolderPathID(FolderPath, SubfolderPath)
        strFolderPathID = CType(intFolderPathID, String)

        ' FileName is the only parameter; the two IDs are concatenated, e.g. category 3 and
        ' subfolder 12 give Values(?,3,12).
        sqlCommandText = "Insert Into CADFiles (FileName,CategoryID,subFolderID) Values(?," & strCategoryID & "," & strFolderPathID & ");"
        InsertGeometry = TransactedCommandExicuteNonQuery(sqlCommandText, FileName)
    End Function

    Public Function UpdateGeometryByID(ByRef ID As Integer, ByVal FileName As String, ByVal CategoryID As Integer, ByVal SubFolderID As Integer) As Boolean
        Dim sqlCommandText As String

        ' The ByRef ID is only read. FileName is parameterized, and the three integers are
        ' concatenated.
        sqlCommandText = "Update CADFiles set filename=?,CategoryID=" & CategoryID & ",subFolderID=" & SubFolderID & " Where ID=" & ID
        UpdateGeometryByID = TransactedCommandExicuteNonQuery(sqlCommandText, FileName)
    End Function
    Public Function UpdateGeometry(ByVal OldFileName As String, ByVal FileName As String, ByVal Category As String, ByVal SubfolderPath As String, ByVal FolderPath As String, ByVal isWebFolder As Boolean) As Boolean
        Dim intFileID As Integer
        Dim sqlCommandText As String
        Dim intCategoryID As Integer
        Dim intFolderPathID As Integer
        Dim strFolderPathID As String

        ' The row is found by its old name before anything changes, so the rename and the move
        ' happen in one UPDATE by ID.
        intFileID = GetGeometryId(OldFileName)
        intCategoryID = GetCategoryID(Category)

        If isSubFolderExists(FolderPath, SubfolderPath) = False Then
            InsertSubFolder(FolderPath, SubfolderPath, isWebFolder)
        End If
        intFolderPathID = GetSubFolderPathID(FolderPath, SubfolderPath)
        strFolderPathID = CType(intFolderPathID, String)
        sqlCommandText = "Update CADFiles set filename=?,CategoryID=" & intCategoryID & ",subFolderID=" & strFolderPathID & " Where ID=" & intFileID
        UpdateGeometry = TransactedCommandExicuteNonQuery(sqlCommandText, FileName)
    End Function

    Public Function UpdateGeometryByFileName(ByVal FileName As String, ByVal CategoryID As Integer, ByVal SubFolderID As Integer, ByVal oldFileName As String) As Boolean
        Dim sqlCommandText As String

        ' OLE DB binds ? markers by position, so the argument order FileName, CategoryID,
        ' oldFileName must match the SET FileName, SET CategoryID, WHERE FileName order. Every row
        ' with the old name is updated.
        sqlCommandText = "Update CADFiles set FileName=?,CategoryID=?,subFolderID=" & SubFolderID & " Where FileName=?"
        UpdateGeometryByFileName = TransactedCommandExicuteNonQuery(sqlCommandText, FileName, CategoryID, oldFileName)
    End Function

    Public Function InsertLinkData(ByVal FileName As String, ByVal compID As Integer) As Boolean
        Dim intFileID As Integer
        Dim sqlCommandText As String
        intFileID = GetGeometryId(FileName)
        ' A pair that already exists for this component and file is kept as it is, so this method
        ' does not add the same pair twice nor touch the component's other links.
        If isComponentLinkedToCADFile(compID, intFileID) = False Then
            sqlCommandText = "Insert into ComponentCADFile (FileID,CompID) Values(" & intFileID & "," & compID & ")"
            InsertLinkData = TransactedCommandExicuteNonQuery(sqlCommandText)
        Else
            ' An existing link counts as success.
            InsertLinkData = True
        End If
    End Function
    Public Function GetCADFileIDFromModelID(ByVal ModelCodeID As String) As DataTable
        Dim strSQL As String
        ' CInt converts the string ID first and throws for non-numeric text before any query runs.
        strSQL = "select * from ComponentCADFile where CompID=" & CInt(ModelCodeID)

        Return FillUsingAdapterAndReturnDataTable(strSQL, "CADComponent")
    End Function

    Public Function DeleteCADFileIDFromModelID(ByVal ModelCodeID As String)
        Dim strSql As String
        ' Removes every link for the component. No return value is assigned, so the function
        ' returns Nothing.
        strSql = "Delete from ComponentCADFile where CompID=" & CInt(ModelCodeID)
        TransactedCommandExicuteNonQuery(strSql)
    End Function
    Public Function UpdateLinkData(ByVal FileName As String, ByVal compID As Integer) As Boolean
        Dim intFileID As Integer
        Dim sqlCommandText As String
        intFileID = GetGeometryId(FileName)
        ' Repoints every link row of the component to this file's ID. It inserts nothing when the
        ' component has no link yet.
        sqlCommandText = "Update ComponentCADFile set FileId =" & intFileID & " Where CompID=" & compID
        UpdateLinkData = TransactedCommandExicuteNonQuery(sqlCommandText)
    End Function
    ''' <summary>
    ''' Runs one statement inside its own transaction, binds Values to the ? markers in order, and
    ''' returns True once committed. An OleDbException rolls back and returns False; other exception
    ''' types leave through the Finally to the caller.
    ''' </summary>
    Private Function TransactedCommandExicuteNonQuery(ByVal sqlCommandText As String, ByVal ParamArray Values() As Object) As Boolean
        Dim oTrans As OleDbTransaction = Nothing
        Try
            oTrans = oConn.BeginTransaction
            ' The command must carry the transaction, because an OleDbConnection with a pending
            ' local transaction rejects commands that lack it.
            Dim oCmd As New OleDbCommand(sqlCommandText, oConn) With {.Transaction = oTrans}
            For Each Value As Object In Values
                ' Each value becomes a positional parameter; the name "?" plays no part in
                ' matching.
                oCmd.Parameters.Add(New OleDbParameter("?", Value))
            Next
            oCmd.ExecuteNonQuery()
            oTrans.Commit()
            TransactedCommandExicuteNonQuery = True
        Catch ex As OleDbException
            oTrans.Rollback()
            TransactedCommandExicuteNonQuery = False
        Finally
            If oTrans IsNot Nothing Then oTrans.Dispose()
        End Try
    End Function
    Public Function UpdateGeometry(ByVal oldFSubolderID As Integer, ByVal newSubFolderID As Integer) As Boolean
        Dim sqlCommandText As String
        ' This overload moves every file from one subfolder ID to another, e.g. 7 to 12.
        ' ChangeRootFolder uses it when merging same-named subfolders.
        sqlCommandText = "Update CADFiles set SubFolderID=" & newSubFolderID & " Where SubFolderID=" & oldFSubolderID
        UpdateGeometry = TransactedCommandExicuteNonQuery(sqlCommandText)
    End Function

    Private Function isSubFolderExistsByID(ByVal SUbfolderPath As String, ByVal RootFolderID As Integer) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        ' Counts subfolders with this name under the given root. Any count above 0 reads as True,
        ' and a failed query counts as 0.
        sqlCommandText = "Select Count(*) From SubFolders Where FolderName = ? and FolderID = " & CStr(RootFolderID)
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, SUbfolderPath)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Merges the old root's subfolders into the new root. Where a subfolder of the same name
    ''' already exists under the new root, its files move there and the old subfolder is deleted.
    ''' Otherwise the subfolder is reparented to the new root. Step results are not checked, and the
    ''' function returns True once the loop finishes.
    ''' </summary>
    Public Function ChangeRootFolder(ByVal oldFolderPath As String, ByVal newFolderPath As String) As Boolean
        ' Both lookups give 0 for a path not in FolderPath.
        Dim oldRootFolderId As Integer = GetFolderPathID(oldFolderPath)
        Dim newRootFolderId As Integer = GetFolderPathID(newFolderPath)

        ' The names of the old root's subfolders are read once, before the loop changes any of
        ' them.
        Dim dt As DataTable = GetSubFoldersPath(oldRootFolderId)

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim SubFolderPath As String = dt.Rows(i).Item(0).ToString
            ' A subfolder with the same name under the new root is merged. Both IDs are looked up
            ' by path pairs, so both root paths must still be the stored ones at this point.
            If isSubFolderExistsByID(SubFolderPath, newRootFolderId) Then
                Dim newSubFolderID As Integer = GetSubFolderPathID(newFolderPath, SubFolderPath)
                Dim oldSubfolderID As Integer = GetSubFolderPathID(oldFolderPath, SubFolderPath)
                UpdateGeometry(oldSubfolderID, newSubFolderID)
                DeleteSubFolder(oldSubfolderID)
            Else
                Dim sqlCommandText As String
                ' FolderName is bound as a parameter, and both root IDs are integers, so only this
                ' iteration's subfolder is reparented.
                sqlCommandText = "Update SubFolders set FolderID=" & newRootFolderId & " Where FolderID=" & oldRootFolderId & " And FolderName=?"
                TransactedCommandExicuteNonQuery(sqlCommandText, SubFolderPath)
            End If
        Next


        Return True
    End Function
    Public Function GetGeometryId(ByVal fileName As String) As Integer
        Dim sqlCommandText As String
        sqlCommandText = "Select ID FROM CADFiles WHERE FileName =?"
        ' With duplicate file names, ExecuteScalar yields the ID from the first row returned. No
        ' match or a failure gives 0.
        Return GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, fileName)
    End Function

    Public Function GetFolderPathID(ByVal folderpath As String) As Integer
        Dim sqlCommandText As String
        ' The path is matched exactly through a parameter; no match gives 0.
        sqlCommandText = "Select ID From FolderPath Where FolderPath=?"
        Return GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, folderpath)

    End Function
    Public Function GetSubFolderPathID(ByVal folderpath As String, ByVal subFolderPath As String) As Integer
        Dim sqlCommandText As String
        Dim RootFolderID As Integer

        RootFolderID = GetFolderPathID(folderpath)


        ' An unknown root gives RootFolderID 0, so the search then runs under FolderID 0.
        sqlCommandText = "Select SubFolderID From SubFolders Where FolderName=? and FolderID=" & CStr(RootFolderID)
        Return GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, subFolderPath)

    End Function
    Public Function GetCategoryID(ByVal Category As String) As Integer
        Dim sqlCommandText As String
        sqlCommandText = "Select CategoryID From Category Where CategoryName=?"
        ' An unknown or empty name gives 0, which GetGeometry treats as no category filter.
        Return GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, Category)

    End Function

    Public Function isCategoryExists(ByVal Category As String) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        sqlCommandText = "Select Count(*) From Category Where CategoryName = ?"
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, Category)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function isValidWebpath(ByVal path As String, Optional ByRef DocUrl As System.Uri = Nothing) As Boolean
        Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
        ' Normalizes the scheme separator: a path with ":/" but not "://" gets "://", and a path
        ' with a lone ":" has every ":" turned into "://".
        If path.Contains("://") = False Then
            If path.Contains(":/") Then
                path = path.Replace(":/", "://")
            ElseIf path.Contains(":") Then
                path = path.Replace(":", "://")
            End If
        End If
        If path.Contains("://") Then
            Dim parts As String() = path.Split(New Char() {":"c})
            If parts(0).ToUpper(culture) <> "http".ToUpper(culture) And parts(0).ToUpper(culture) <> "https".ToUpper(culture) Then
                path = "http" & path.Substring(parts(0).Length)

            End If
        Else
            path = "http://" & path
        End If
        path = path.Replace("\", "/")
        Try
            ' Validity depends only on whether System.Uri accepts the result. DocUrl receives the
            ' Uri through ByRef and keeps its old value when parsing throws.
            DocUrl = New System.Uri(path)
        Catch ex As Exception
            Return False
        End Try
        culture = Nothing
        Return True
    End Function

    Public Function isWebFolder(ByVal folderPath As String) As Boolean
        Dim sqlCommandText As String
        sqlCommandText = "Select isWebFolder From FolderPath Where FolderPath = ?"
        ' A missing folder or a failed query reads as False.
        Return GetBooleanValueUsingCommandExecuteScalar(sqlCommandText, folderPath)
    End Function

    Public Function isRootFolderUsed(ByVal FolderID As Integer) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        sqlCommandText = "Select Count(*) From SubFolders Where FolderID = " & FolderID
        ' A failed query counts as 0, so the root then reads as unused.
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function isSubFolderUsed(ByVal SubFolderID As Integer) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        sqlCommandText = "Select Count(*) From CADFiles Where SubFolderID = " & SubFolderID
        ' A failed query counts as 0, so CleanRootFolders would then treat the subfolder as
        ' unused.
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Function GetFolderPathByFolderID(ByRef PathID As Integer, ByRef FolderPath As String) As Boolean
        Dim sqlCommandText As String
        ' PathID is ByRef but only read. FolderPath receives the stored path, and the function
        ' returns False when none is found, because the string helper maps no row to an empty
        ' string.
        sqlCommandText = "Select FolderPath From FolderPath Where ID=" & PathID
        FolderPath = GetStringValueUsingCommandExecuteScalar(sqlCommandText)
        GetFolderPathByFolderID = FolderPath <> String.Empty
    End Function
    ''' <summary>
    ''' Deletes the root row only; subfolders pointing at the ID are untouched by this statement.
    ''' </summary>
    Public Function DeleteFolder(ByVal ID As Integer) As Boolean
        Dim sqlCommandText As String

        sqlCommandText = "Delete from FolderPath Where ID=" & ID
        DeleteFolder = TransactedCommandExicuteNonQuery(sqlCommandText)

    End Function
    ''' <summary>
    ''' Files pointing at the subfolder are untouched by this statement. CleanRootFolders calls it
    ''' only after isSubFolderUsed returned False.
    ''' </summary>
    Public Function DeleteSubFolder(ByVal ID As Integer) As Boolean
        Dim sqlCommandText As String
        sqlCommandText = "Delete from SubFolders Where SubfolderID=" & ID
        DeleteSubFolder = TransactedCommandExicuteNonQuery(sqlCommandText)
    End Function
    ''' <summary>
    ''' The path is resolved to an ID first, and an unknown path gives ID 0.
    ''' </summary>
    Public Function DeleteFolder(ByVal Folder As String) As Boolean
        Dim sqlCommandText As String
        Dim FolderPathID As Integer

        FolderPathID = GetFolderPathID(Folder)
        sqlCommandText = "Delete from FolderPath Where ID=" & FolderPathID
        DeleteFolder = TransactedCommandExicuteNonQuery(sqlCommandText)

    End Function

    Public Function GetRootPath(ByVal FileName As String) As String
        Dim sqlCommandText As String
        ' Joins file to subfolder to root to return the root path for a file name, with single
        ' quotes doubled as in GetGeometry. No match gives an empty string.
        sqlCommandText = "SELECT dm.FolderPath from CADFiles c,FolderPath dm,SubFolders ds where c.SubfolderID=ds.SubFolderID and ds.FolderID=dm.ID"
        sqlCommandText = sqlCommandText & " and c.FileName='" & Replace(FileName, "'", "''") & "'"
        Return GetStringValueUsingCommandExecuteScalar(sqlCommandText)

    End Function

    Public Function isCategoryInUse(ByVal Category As String) As Boolean
        Dim CategoryID As Integer
        Dim sqlCommandText As String

        CategoryID = GetCategoryID(Category)

        ' An unknown category gives ID 0, so the count is then of files whose CategoryID is 0.
        sqlCommandText = "select count(*) from CADFiles where CategoryID =" & CategoryID
        If GetIntegerValueUsingCommandExecuteScalar(sqlCommandText) > 0 Then
            Return True

        Else
            Return False
        End If
    End Function

    Public Function isGeometryAttached(ByVal FileName As String) As Boolean
        Dim intResult As Integer
        Dim FileID As Integer
        Dim sqlCommandText As String
        FileID = GetGeometryId(FileName)
        ' An unknown file name gives FileID 0, and the count is then of links to ID 0.
        sqlCommandText = "Select count(*) From ComponentCADFile Where FileID=" & FileID
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Function isGeometryExists(ByVal FileName As String) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        ' Selects the ID rather than a count, so the test is whether a non-zero ID comes back.
        sqlCommandText = "Select ID From CADFiles Where FileName = ?"
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, FileName)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function isFolderExists(ByVal folderPath As String) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        sqlCommandText = "Select Count(*) From FolderPath Where FolderPath = ?"
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, folderPath)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    Private Function isSubFolderExists(ByVal folderPath As String, ByVal SubfolderPath As String) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        Dim RootFolderID As Integer
        ' An unknown root returns False before the subfolder count runs.
        If isFolderExists(folderPath) = False Then
            Return False
        Else
            RootFolderID = GetFolderPathID(folderPath)
            sqlCommandText = "Select Count(*) From SubFolders Where FolderName = ? and FolderID = " & CStr(RootFolderID)
            intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText, SubfolderPath)
            If intResult = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Both IDs are integers, so no parameter is bound. InsertLinkData calls this before inserting
    ''' a pair.
    ''' </summary>
    Public Function isComponentLinkedToCADFile(ByVal compID As Integer, ByVal FileID As Integer) As Boolean
        Dim sqlCommandText As String
        Dim intResult As Integer
        sqlCommandText = "Select Count(*) From ComponentCADFile Where CompID=" & compID & " AND FileID = " & CStr(FileID)
        intResult = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText)
        If intResult = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Values is passed on as an array, so it reaches the inner ParamArray unchanged. No row, a
    ''' NULL or a failure gives 0: Convert.ToInt32 of Nothing is 0, and the Catch returns Nothing,
    ''' which for Integer is also 0.
    ''' </summary>
    Private Function GetIntegerValueUsingCommandExecuteScalar(ByVal sqlCommandText As String, ByVal ParamArray Values() As Object) As Integer
        Dim objResult As Object
        objResult = GetValueUsingCommandExecuteScalar(sqlCommandText, Values)
        Try
            GetIntegerValueUsingCommandExecuteScalar = Convert.ToInt32(objResult)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    Public Function GetLinkedFileName(ByVal CompID As Integer) As String
        Dim sqlCommandText As String
        Dim FileID As Integer
        sqlCommandText = "Select FileID From ComponentCADFile Where CompID=" & CompID
        ' ExecuteScalar returns the FileID of the first link row only. With no link the ID is 0,
        ' and that 0 goes to GetFileNameByID.
        FileID = GetIntegerValueUsingCommandExecuteScalar(sqlCommandText)
        GetLinkedFileName = GetFileNameByID(FileID)


    End Function

    ''' <summary>
    ''' The file name is read by integer ID; no row gives an empty string.
    ''' </summary>
    Public Function GetFileNameByID(ByVal ID As Integer) As String
        Dim sqlCommandText As String
        sqlCommandText = "Select FileName from CADFiles Where ID=" & ID
        Return GetStringValueUsingCommandExecuteScalar(sqlCommandText)
    End Function

    Private Function GetStringValueUsingCommandExecuteScalar(ByVal sqlCommandText As String) As String
        Dim objResult As Object
        objResult = GetValueUsingCommandExecuteScalar(sqlCommandText)
        ' No row gives Nothing, which becomes an empty string. A NULL column comes back as DBNull,
        ' whose ToString is also empty.
        If objResult Is Nothing Then
            Return String.Empty
        Else
            GetStringValueUsingCommandExecuteScalar = objResult.ToString
        End If
    End Function

    Private Function GetBooleanValueUsingCommandExecuteScalar(ByVal sqlCommandText As String, ByVal ParamArray Values() As Object) As Boolean
        Dim objResult As Object
        objResult = GetValueUsingCommandExecuteScalar(sqlCommandText, Values)
        Try
            ' Convert.ToBoolean of Nothing is False, and a value that cannot convert is caught and
            ' returns False.
            GetBooleanValueUsingCommandExecuteScalar = Convert.ToBoolean(objResult)
        Catch ex As Exception
            Return False
        End Try
    End Function
    'Get Value Using Command; Values fill the command's ? markers in order
    Private Function GetValueUsingCommandExecuteScalar(ByVal sqlCommandText As String, ByVal ParamArray Values() As Object) As Object
        Dim oCmd As OleDbCommand
        Try
            oCmd = New OleDbCommand(sqlCommandText, oConn)
            For Each Value As Object In Values
                oCmd.Parameters.Add(New OleDbParameter("?", Value))
            Next
            ' ExecuteScalar returns the first column of the first row, or Nothing when no rows
            ' come back. Any exception also becomes Nothing, so callers cannot tell a missing row
            ' from a failed query.
            GetValueUsingCommandExecuteScalar = oCmd.ExecuteScalar()
        Catch ex As Exception
            GetValueUsingCommandExecuteScalar = Nothing
        Finally
        End Try
    End Function
    Public Function DeleteAllCADFileLink(ByVal modelCodeID As Integer) As Boolean
        'Delete link component data
        Dim sqlCommandText As String
        ' Runs the same statement as DeleteCADFileIDFromModelID, but takes an integer ID and
        ' returns the Boolean result.
        sqlCommandText = "Delete From ComponentCADFile Where CompID = " & modelCodeID
        Return TransactedCommandExicuteNonQuery(sqlCommandText)


    End Function

    Public Function isFolderAttached(ByVal FolderID As Integer) As Boolean
        Dim sqlCommanText As String
        ' Reads rows rather than counting them; HasRows tells whether any CADFiles row uses the
        ' subfolder ID.
        sqlCommanText = " Select subFolderID from CADFiles where subFolderID =" & FolderID
        Dim oRdr As OleDbDataReader = Nothing
        Try
            Dim oCmd As New OleDbCommand(sqlCommanText, oConn)
            oRdr = oCmd.ExecuteReader()
            If oRdr.HasRows = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        Finally
            ' The reader is closed in Finally on every path, including the early returns. An open
            ' reader would block further commands on the shared connection.
            If oRdr IsNot Nothing Then oRdr.Close()
        End Try
    End Function

End Class
