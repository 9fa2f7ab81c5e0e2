''' <summary>
''' The paths and SQL settings of the library manager, read from the program's settings
''' (the user settings of this library in the program's .config). An empty folder setting
''' means the default beside the program.
''' </summary>
Public Class CUtility

    Private ReadOnly Property ProgramPath() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        End Get
    End Property

    Private Function SettingOrDefault(ByVal Value As String, ByVal DefaultPath As String) As String
        If String.IsNullOrEmpty(Value) Then Return DefaultPath
        Return Value.TrimEnd("\"c, "/"c)
    End Function

    ''' <summary>The folder of the main databases (catalogue, components, geometry).</summary>
    Public ReadOnly Property DataPath() As String
        Get
            Return SettingOrDefault(My.Settings.DataPath, ProgramPath)
        End Get
    End Property

    ''' <summary>The folder that holds one folder per symbol library.</summary>
    Public ReadOnly Property SymbolLibraryPath() As String
        Get
            Return SettingOrDefault(My.Settings.SymbolLibraryPath, DataPath & "\SymbolLibrary")
        End Get
    End Property

    ''' <summary>The folder of the subsystem library (its MenuData folder holds the library files).</summary>
    Public ReadOnly Property SubSystemDataPath() As String
        Get
            Return SettingOrDefault(My.Settings.SubSystemDataPath, DataPath & "\SubSystem")
        End Get
    End Property

    Public ReadOnly Property UseSQLLibrary() As Boolean
        Get
            Return My.Settings.UseSQLLibrary
        End Get
    End Property

    Public ReadOnly Property SQLServerName() As String
        Get
            Return My.Settings.SQLServerName
        End Get
    End Property

    Public ReadOnly Property SQLUserName() As String
        Get
            Return My.Settings.SQLUserName
        End Get
    End Property

    Public ReadOnly Property SQLPassword() As String
        Get
            Return My.Settings.SQLPassword
        End Get
    End Property

    Public ReadOnly Property SQLGeometryData() As String
        Get
            Return My.Settings.SQLGeometryData
        End Get
    End Property

    Public ReadOnly Property SQLSymbolLibrary() As String
        Get
            Return My.Settings.SQLSymbolLibrary
        End Get
    End Property

    Public Function GetFileName(ByVal FilePath As String) As String
        Return Path.GetFileName(FilePath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    Public Function GetFileNameWithOutExt(ByVal FilePath As String) As String
        Return Path.GetFileNameWithoutExtension(FilePath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

End Class
