''' <summary>
''' The library manager as MExplorer.Main starts it, on data made in a temporary folder: the
''' catalogue with the library Standard (folders Valves with V1 V2 V3 and its subfolder Check
''' valves with C1, and Pumps with P1, each symbol with its .gif picture and .dwg file) and the
''' subsystem library SubSys; the component types Directional valve and Check valve.
''' </summary>
Public MustInherit Class RenraRioFixture
    Implements IDisposable

    Protected ReadOnly DataPath As String = Path.Combine(Path.GetTempPath(), "RenraRio" & Guid.NewGuid.ToString("N"))
    Protected oManager As RenraRio.ComponentLibraryManager
    Protected UI As RenraRio.SymbolLibraryUI
    ''' <summary>The texts of dialogs and message boxes that no test answered; they were cancelled.</summary>
    Protected ReadOnly Unanswered As New List(Of String)
    Private ReadOnly oGuard As New Timer With {.Interval = 2000}

    Public Sub New()
        Directory.CreateDirectory(DataPath)
        With HyDrawLibraryManager_Utility.My.MySettings.Default
            .DataPath = DataPath
            .SymbolLibraryPath = DataPath
            .SubSystemDataPath = DataPath & "/SubSystem"
        End With
        HyDrawDataMangerTest.CreateDatabase("HyDrawGenData.sql", Path.Combine(DataPath, "HyDrawGenData.mdb"))
        HyDrawDataMangerTest.CreateDatabase("ComponentData.sql", Path.Combine(DataPath, "ComponentData.mdb"))
        RunSql(Path.Combine(DataPath, "ComponentData.mdb"), "Insert Into ComponentTypes (ComponentType,ApplicationID) Values ('Directional valve',1),('Check valve',1)")
        AddLibrary("Standard", False, 0, {"Valves", "Pumps"})
        AddLibrary("SubSys", True, 0, {"Valves", "Pumps"})
        Dim oLastTop As Form = Nothing
        AddHandler oGuard.Tick, Sub()
                                    Dim oTop As Form = TopDialog()
                                    If oTop IsNot Nothing AndAlso oTop Is oLastTop Then
                                        Unanswered.Add(oTop.Text & ": " & String.Join(" ", oTop.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                        oTop.DialogResult = DialogResult.Cancel
                                    End If
                                    oLastTop = oTop
                                End Sub
        oGuard.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oGuard.Dispose()
        If oManager IsNot Nothing Then oManager.Close() : oManager.Dispose()
        Directory.Delete(DataPath, True)
    End Sub

    Protected Shared Sub RunSql(ByVal DatabaseFile As String, ByVal Sql As String)
        Using oConn As New OleDbConnection("Data Source=" & DatabaseFile)
            oConn.Open()
            Call New OleDbCommand(Sql, oConn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Adds a library to the catalogue with its file made from the template; with Folders, the
    ''' folders and symbols above and their files in the library's Symbols folder.
    ''' </summary>
    Protected Function AddLibrary(ByVal Name As String, ByVal IsSubSystem As Boolean, ByVal ParentID As Integer, ByVal Folders() As String) As String
        Using oGen As New HyDrawGenData
            oGen.AddLibrary(Name, Name & ".mdb", If(ParentID > 0, "Standard", Name), If(ParentID > 0, 1, 0), If(IsSubSystem, 1, 0), ParentID)
        End Using
        Dim oList As New CLibraryList
        Dim sFile As String = oList.GetDatatPathByLibraryID(oList.GetLibraryIDByName(Name)).Replace("\", "/")
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        HyDrawDataMangerTest.CreateDatabase("SymbolLibraryTemplate.sql", sFile)
        Using oLib As New LibrariesData(sFile)
            For Each sFolder As String In Folders
                oLib.AddMenuItem(sFolder, 0)
            Next
            If Folders.Length < 2 Then Return sFile
            oLib.AddMenuItem("Check valves", 1)
            Dim sSymbols As String = DataPath & "/" & Name & "/Symbols/"
            Directory.CreateDirectory(sSymbols & "gif")
            Directory.CreateDirectory(sSymbols & "dwg")
            For Each sSymbol As String In {"V1", "V2", "V3", "C1", "P1"}
                Dim iFolder As Integer = If(sSymbol = "C1", 3, If(sSymbol = "P1", 2, 1))
                oLib.AddNewSymbolData(sSymbol, iFolder, "", 1, 0, False, Now, Now, CInt(sSymbol.Substring(1)))
                Using oPicture As New Drawing.Bitmap(60, 40)
                    Using g As Drawing.Graphics = Drawing.Graphics.FromImage(oPicture)
                        g.Clear(Drawing.Color.White)
                        g.DrawRectangle(Drawing.Pens.Black, 10, 10, 20 + 5 * iFolder, 15)
                    End Using
                    oPicture.Save(sSymbols & "gif/" & sSymbol & ".gif", Drawing.Imaging.ImageFormat.Gif)
                End Using
                File.WriteAllText(sSymbols & "dwg/" & sSymbol & ".dwg", sSymbol)
            Next
        End Using
        Return sFile
    End Function

    ''' <summary>Starts the manager as MExplorer.Main does, and shows it.</summary>
    Protected Sub Open(ByVal EditSymbols As Boolean, ByVal SelectedLibrary As String, ByVal IsSubSystem As Boolean)
        If oManager IsNot Nothing Then oManager.Close() : oManager.Dispose()
        RenraRio.ComponentLibraryManager.SetResourceManager(New VestLocalization.ResManager)
        oManager = New RenraRio.ComponentLibraryManager(EditSymbols, SelectedLibrary, IsSubSystem)
        oManager.Show()
        Application.DoEvents()
        UI = Item(oManager, "SymbolLibraryUI1")
    End Sub

    ''' <summary>A control, menu item or other designer member (Friend) of a form.</summary>
    Protected Shared Function Item(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Owner, Nothing)
    End Function

    Protected Function Tree() As TreeView
        Return Item(UI, "TreeViewHyDwExplorer")
    End Function

    Protected Function List() As ListView
        Return Item(UI, "ListViewHyDwExplorer")
    End Function

    ''' <summary>Raises an event of a control as the user's mouse or keyboard does (On&lt;Event&gt;).</summary>
    Protected Shared Sub Raise(ByVal Target As Control, ByVal EventName As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod("On" & EventName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {Args.GetType()}, Nothing).Invoke(Target, {Args})
        Application.DoEvents()
    End Sub

    ''' <summary>Finds a folder of the tree by its path of names, e.g. "Valves\Check valves".</summary>
    Protected Function Folder(ByVal FullPath As String) As TreeNode
        Tree().ExpandAll()
        Dim oNodes As TreeNodeCollection = Tree().Nodes
        Dim oNode As TreeNode = Nothing
        For Each sName As String In FullPath.Split("\"c)
            oNode = oNodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = sName)
            If oNode Is Nothing Then Return Nothing
            oNodes = oNode.Nodes
        Next
        Return oNode
    End Function

    ''' <summary>Clicks a folder of the tree, which selects it and shows its symbols.</summary>
    Protected Sub ClickFolder(ByVal FullPath As String)
        Dim oBounds As Drawing.Rectangle = Folder(FullPath).Bounds
        Raise(Tree(), "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, oBounds.X + 5, oBounds.Y + 5, 0))
    End Sub

    ''' <summary>Selects the symbols of the list by name.</summary>
    Protected Sub SelectSymbols(ByVal ParamArray Names() As String)
        List().MultiSelect = True
        For Each oSymbol As ListViewItem In List().Items
            oSymbol.Selected = Names.Contains(oSymbol.Text)
        Next
        Application.DoEvents()
    End Sub

    Protected Function Symbols() As String
        Return String.Join(" ", List().Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    ''' <summary>The drawing names of a folder of a library file, by display order.</summary>
    Protected Function SymbolsInFile(ByVal LibraryName As String, ByVal FolderID As Integer) As String
        Dim oList As New CLibraryList
        Using oLib As New LibrariesData(oList.GetDatatPathByLibraryID(oList.GetLibraryIDByName(LibraryName)))
            Return String.Join(" ", oLib.GetSymbolListForNodeID(FolderID).Rows.Cast(Of DataRow).Select(Function(r) r("DrawingName").ToString))
        End Using
    End Function

    ''' <summary>The dialog or message box on top (they are modal); Nothing when none is open.</summary>
    Protected Shared Function TopDialog() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
    End Function

    ''' <summary>Runs Action on the next dialog or message box that opens on top.</summary>
    Protected Shared Sub OnDialog(ByVal Action As Action(Of Form))
        Dim oOpen As Form = TopDialog()
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    If TopDialog() Is Nothing OrElse TopDialog() Is oOpen OrElse TopDialog().DialogResult <> DialogResult.None Then Return
                                    oTimer.Dispose()
                                    Action(TopDialog())
                                End Sub
        oTimer.Start()
    End Sub

    Protected Shared Sub Answer(ByVal Result As DialogResult)
        OnDialog(Sub(f) f.DialogResult = Result)
    End Sub

End Class
