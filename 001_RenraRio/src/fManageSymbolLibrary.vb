''' <summary>
''' Manages the symbol library catalogue in a form: it lists libraries from the shared
''' MExplorer.myLibrary and adds, renames and deletes them. Each change writes storage, which is an
''' SQL database or a folder with an .mdb file depending on oUtil.UseSQLLibrary, and it writes the
''' catalogue record through oHyDrawGenData. After each change the catalogue is rebuilt from a new
''' CLibraryList and both lists are refilled. The text box's Tag holds the name last loaded from the
''' list, and TextChanged compares against it to decide which buttons to enable. SetResourceManager
''' must be called before the first form is constructed, because the constructor reads the shared
''' resource manager.
''' </summary>
Public Class fManageSymbolLibrary

    ''' <summary>
    ''' Created in Load and disposed in FormClosed; the add, rename and delete handlers and the name
    ''' check in TextChanged all call it, so they depend on Load having run.
    ''' </summary>
    Private oHyDrawGenData As HyDrawDataManger.HyDrawGenData
    Private oUtil As New HyDrawLibraryManager_Utility.CUtility
    ''' <summary>
    ''' Shared by all instances and never created here, so it stays Nothing until SetResourceManager
    ''' assigns it.
    ''' </summary>
    Private Shared oResManager As VestLocalization.ResManager

    Public Sub New()
        InitializeComponent()
        ' Reads the shared manager, so calling New before SetResourceManager fails on a Nothing
        ' reference.
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Overloads Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    ''' <summary>
    ''' This method is a handler for form closed event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub fManageSymbolLibrary_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the field after disposing keeps a repeated close from disposing the same object
        ' twice.
        If Not oHyDrawGenData Is Nothing Then
            oHyDrawGenData.Dispose()
            oHyDrawGenData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' This method loads the libraries in the list box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub fManageSymbolLibrary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oHyDrawGenData = New HyDrawDataManger.HyDrawGenData
        ' With a closed connection the form stays open with empty lists, but the object is still
        ' assigned, so later handlers still reach it.
        If oHyDrawGenData.oConn.State = ConnectionState.Closed Then
            Exit Sub
        End If
        PopulateLibrary()
        ' TextChanged calls Tag.ToString, so Tag must hold a string before the user types.
        TextBoxLibraryName.Tag = String.Empty

        Dim oCData As HyDrawDataManger.ComponentData = New HyDrawDataManger.ComponentData
        ' Without a component connection, manufacturer filtering is turned off for this session.
        If oCData.oConn.State = ConnectionState.Closed Then
            oCData.Dispose() : comboManufacturers.Enabled = False
            Exit Sub
        End If
        Dim oDT As DataTable = oCData.GetManufacturersWithComponentData
        If Not oDT Is Nothing Then
            If oDT.Rows.Count > 0 Then
                For Each oDR As DataRow In oDT.Rows
                    ' Column 1 of each row is shown, and that same text is later passed to
                    ' GetSymbolsLinkedToManufacturer.
                    comboManufacturers.Items.Add(oDR(1))
                Next
            End If
        End If
        ' The list stays off until a real parent is chosen while Add is enabled, as decided in
        ' TextChanged and the parent combo handler.
        comboManufacturers.Enabled = False
        oCData.Dispose()
        oCData = Nothing
    End Sub

    ''' <summary>
    ''' This method populates the libraries in the listbox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateLibrary()
        ' Both lists are rebuilt from scratch, and "None" becomes index 0 of the parent combo,
        ' which is why the handlers below treat SelectedIndex <= 0 as having no parent.
        ListLibraries.Items.Clear()
        comboParentLibrary.Items.Clear()
        comboParentLibrary.Items.Add("None")

        For i As Integer = 0 To MExplorer.myLibrary.GetCount - 1
            ' Subsystem entries are never shown; user-data libraries are listed but cannot be
            ' chosen as parents.
            If MExplorer.myLibrary.IsSubSystem(i) = False Then
                ListLibraries.Items.Add(MExplorer.myLibrary.GetLibraryName(i))
                If Not MExplorer.myLibrary.IsUserData(i) Then
                    comboParentLibrary.Items.Add(MExplorer.myLibrary.GetLibraryName(i))
                End If
            End If
        Next
        ' If anything was selected, clearing both selections raises their SelectedIndexChanged
        ' handlers, which switch off rename, delete and the manufacturer list.
        comboParentLibrary.SelectedIndex = -1
        ListLibraries.ClearSelected()
    End Sub

    ''' <summary>
    ''' This method updates library list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateLibraries()
        ' The catalogue is reloaded in full rather than patched, so the list shows whatever the
        ' data layer now holds.
        MExplorer.myLibrary = New CLibraryList()
        PopulateLibrary()
    End Sub

    ''' <summary>
    ''' This method addes a new library 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddNew.Click

        ' The trimmed name must be non-blank and unknown to the data layer before anything is
        ' created.
        If Not TextBoxLibraryName.Text.Trim = String.Empty Then
            If oHyDrawGenData.isLibraryExist(TextBoxLibraryName.Text.Trim()) = False Then

                Dim libID As Integer = MExplorer.myLibrary.GetLibraryIDByName(comboParentLibrary.Text)
                Dim parentLibPath As String = MExplorer.myLibrary.GetLibraryPathByLibraryID(libID)
                Dim parentDatPath As String = MExplorer.myLibrary.GetDatatPathByLibraryID(libID)

                Dim manufacturers As String = String.Empty
                If Not comboManufacturers.Text Is Nothing Then
                    manufacturers = comboManufacturers.Text.Trim
                End If
                ' AddNewLibrary looks up the parent again from the combo text and reports its own
                ' errors.
                AddNewLibrary(TextBoxLibraryName.Text.Trim(), comboParentLibrary.Text)
                ' This refresh and reset run whether the add succeeded or not, because
                ' AddNewLibrary catches its failures.
                UpdateLibraries()
                UpdateControls()
            Else
                MsgBox(oResManager.GetString("LibraryAlreadyExistsEnterADifferentName"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxLibraryName.Focus()
            End If
        Else
            MsgBox(oResManager.GetString("EnterLibraryName"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxLibraryName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This method number to update the control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateControls()
        ' Emptying the text raises TextChanged, whose empty-name branch disables Add and Rename
        ' without reading Tag.
        ListLibraries.ClearSelected()
        TextBoxLibraryName.Text = String.Empty
        TextBoxLibraryName.Tag = String.Empty
        ButtonDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Takes the old name from the list selection and the new name from the box; it moves storage
    ''' first and then updates the catalogue record.
    ''' </summary>
    Private Sub ButtonRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRename.Click
        Dim oldLibName As String = ListLibraries.Text
        Dim newLibName As String = TextBoxLibraryName.Text.Trim


        If Not newLibName = String.Empty Then
            Dim result As MsgBoxResult = MsgBox(oResManager.GetString("AreYouSureYouWantToRenameTheSelectedLibrary"), MsgBoxStyle.YesNo, Me.Text)
            If result = MsgBoxResult.Yes Then
                Try
                    ' oUtil is already created where it is declared, so this only matters if the
                    ' field was cleared.
                    If oUtil Is Nothing Then
                        oUtil = New HyDrawLibraryManager_Utility.CUtility
                    End If
                    If oUtil.UseSQLLibrary Then
                        oHyDrawGenData.RenameDatabase(oldLibName, newLibName)
                        ' The folder that Add makes in both modes, where the pictures are read
                        ' from, follows the database.
                        System.IO.Directory.Move(oUtil.SymbolLibraryPath & "\" & oldLibName, oUtil.SymbolLibraryPath & "\" & newLibName)
                    Else
                        ' In file mode the folder moves first, and then the data file inside it is
                        ' renamed to match; for example Old\MenuData\Old.mdb becomes
                        ' New\MenuData\New.mdb.
                        System.IO.Directory.Move(oUtil.SymbolLibraryPath & "\" & oldLibName, oUtil.SymbolLibraryPath & "\" & newLibName)
                        Try
                            Rename(oUtil.SymbolLibraryPath & "\" & newLibName & "\MenuData\" & oldLibName & ".mdb", oUtil.SymbolLibraryPath & "\" & newLibName & "\MenuData\" & newLibName & ".mdb")
                        Catch
                            ' When the file cannot follow, the folder goes back, so the library
                            ' stays as the catalogue has it.
                            System.IO.Directory.Move(oUtil.SymbolLibraryPath & "\" & newLibName, oUtil.SymbolLibraryPath & "\" & oldLibName)
                            ' Rethrowing sends control to the outer catch, which shows the message
                            ' and skips UpdateLibrary, so the catalogue keeps the old name.
                            Throw
                        End Try
                    End If
                    ' The parent combo was filled and locked by the list selection handler, so
                    ' this reads the selected library's parent.
                    Dim libID As Integer = MExplorer.myLibrary.GetLibraryIDByName(comboParentLibrary.Text)
                    ' A child record keeps its parent's library path; a library without a parent
                    ' gets its own new name as path, the same way AddNewLibrary registers
                    ' top-level libraries.
                    If libID > 0 Then
                        Dim libPath As String = MExplorer.myLibrary.GetLibraryPathByLibraryID(libID)
                        oHyDrawGenData.UpdateLibrary(oldLibName, newLibName, newLibName & ".mdb", libPath)
                    Else
                        oHyDrawGenData.UpdateLibrary(oldLibName, newLibName, newLibName & ".mdb", newLibName)
                    End If

                    UpdateLibraries()
                Catch ex As Exception
                    MsgBox(oResManager.GetString("FollowingErrorOccurredWhileRenamingTheLibrary") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, Me.Text)
                    ' Leaving here skips UpdateControls, so the typed name and the selection stay
                    ' for another try.
                    Exit Sub
                End Try
            End If
        Else
            MsgBox(oResManager.GetString("EnterNewLibraryName"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        UpdateControls()
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        ' Delete acts on the list selection, not on the text typed in the box.
        If ListLibraries.SelectedIndex >= 0 Then

            Dim result As MsgBoxResult = MsgBox(oResManager.GetString("TheEntireContentsOfTheLibraryWillBePermanentlyDeleted") & Environment.NewLine & _
                    oResManager.GetString("AreYouSureYouWantToDeleteTheLibrary"), MsgBoxStyle.YesNo, Text)
            If result = MsgBoxResult.Yes Then
                ' DeleteLibrary shows its own errors, so the refresh and reset below always run
                ' after a confirmed delete.
                DeleteLibrary()
                UpdateLibraries()
                UpdateControls()
            End If
        Else
            MsgBox(oResManager.GetString("SelectTheLibraryToDelete"), MsgBoxStyle.OkOnly, Text)
        End If
    End Sub

    ''' <summary>
    ''' This method updates the  newly selected item of the list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ListLibraries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListLibraries.SelectedIndexChanged
        ' Only user-data libraries can be deleted or renamed; the name goes into both Tag and
        ' Text, so Rename stays off until the text differs from Tag.
        If ListLibraries.SelectedIndex >= 0 Then
            If MExplorer.myLibrary.IsUserDataByInternalName(ListLibraries.SelectedItem) Then
                TextBoxLibraryName.Tag = ListLibraries.Text
                TextBoxLibraryName.Text = CType(TextBoxLibraryName.Tag, String)
                ButtonDelete.Enabled = True
                ' The parent's ID is found from the internal name and turned back into a display
                ' name. If that name is not among the combo items, the combo shows no parent, and
                ' Rename then takes the top-level path.
                Dim libID As Integer = MExplorer.myLibrary.BasLibraryIDByInternalName(ListLibraries.SelectedItem)
                Dim libName As String = MExplorer.myLibrary.GetNameByLibraryID(libID)
                If comboParentLibrary.Items.Contains(libName) Then
                    comboParentLibrary.Text = libName
                Else
                    comboParentLibrary.SelectedIndex = -1
                End If
                comboParentLibrary.Enabled = False
            Else
                ' For other libraries the name is shown for reference only; TextChanged also keeps
                ' Rename off for them.
                ButtonRename.Enabled = False
                ButtonDelete.Enabled = False
                TextBoxLibraryName.Tag = ListLibraries.Text
                TextBoxLibraryName.Text = CType(TextBoxLibraryName.Tag, String)
                comboParentLibrary.SelectedIndex = -1
                comboParentLibrary.Enabled = False
            End If
        Else
            ' With no selection the box is cleared and Tag follows it, so Tag stays a string for
            ' TextChanged.
            ButtonRename.Enabled = False
            ButtonDelete.Enabled = False
            TextBoxLibraryName.Text = String.Empty
            TextBoxLibraryName.Tag = TextBoxLibraryName.Text
            comboParentLibrary.SelectedIndex = -1
            comboParentLibrary.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This method closes the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Bound to the Cancel button; closing raises FormClosed, which disposes the data object.
        Me.Close()
    End Sub

    ''' <summary>
    ''' This method Deletes a Library
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteLibrary()
        ' Storage is removed first, either the SQL database or the whole folder tree, and the
        ' catalogue entry after it; an exception in the first step skips the second.
        Try
            Dim libName As String = ListLibraries.Text
            If Not libName.Trim = String.Empty Then
                If oUtil Is Nothing Then
                    oUtil = New HyDrawLibraryManager_Utility.CUtility
                End If
                If (oUtil.UseSQLLibrary) Then
                    oHyDrawGenData.DeleteDatabase(libName)
                Else
                    If System.IO.Directory.Exists(oUtil.SymbolLibraryPath & "\" & libName) Then
                        System.IO.Directory.Delete(oUtil.SymbolLibraryPath & "\" & libName, True)
                    End If
                End If
            End If
            oHyDrawGenData.DeleteLibrary(libName)
        Catch ex As Exception
            MsgBox(oResManager.GetString("FollowingErrorOccurredWhileDeletingTheLibrary") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' This method Adds a new library 
    ''' </summary>
    ''' <param name="LibraryName"></param>
    ''' <remarks></remarks>
    Private Sub AddNewLibrary(ByVal LibraryName As String, ByVal ParentLibrary As String)
        Try
            ' The main database name is the schema source when an SQL library is created.
            Dim hyDrawDBName As String = oHyDrawGenData.GetDataBaseName

            Dim libID As Integer = MExplorer.myLibrary.GetLibraryIDByName(ParentLibrary)
            Dim parentLibPath As String = MExplorer.myLibrary.GetLibraryPathByLibraryID(libID)
            Dim parentDatPath As String = MExplorer.myLibrary.GetDatatPathByLibraryID(libID)

            Dim manufacturers As String = String.Empty
            If Not comboManufacturers.Text Is Nothing Then
                manufacturers = comboManufacturers.Text.Trim
            End If

            ' The library folder is made in both modes under SymbolLibraryPath, and Rename later
            ' moves this folder.
            Dim libPath As String = oUtil.SymbolLibraryPath
            If Not System.IO.Directory.Exists(libPath & "\" & LibraryName) Then
                System.IO.Directory.CreateDirectory(libPath & "\" & LibraryName)
            End If

            ' With SymbolLibraryPath P and name Pumps this gives P\Pumps\MenuData\Pumps.mdb.
            Dim libDBPath As String = libPath & "\" & LibraryName & "\MenuData\" & LibraryName & ".mdb"

            If oUtil.UseSQLLibrary Then
                oHyDrawGenData.CreateNewSQLDatabase(LibraryName)
                oHyDrawGenData.CopyParentSchema(LibraryName, hyDrawDBName)
            Else
                If Not System.IO.Directory.Exists(libPath & "\" & LibraryName & " MenuData") Then
                    System.IO.Directory.CreateDirectory(libPath & "\" & LibraryName & "\MenuData")
                End If
                ' With no manufacturer the blank template is copied. With one, the parent's data
                ' file is copied and trimmed below. File.Copy throws if the target already exists,
                ' and the catch reports it.
                If manufacturers.Trim = String.Empty Then
                    System.IO.File.Copy(My.Application.Info.DirectoryPath & "\Templates\SymbolLibraryTemplate.mdb", libDBPath)
                Else
                    System.IO.File.Copy(parentDatPath, libDBPath)
                End If
            End If
            ' A libID of 0 is handled as a top-level library, which gets its own Symbols folder
            ' and is registered with its own name as path; a child reuses its parent's library
            ' path.
            If libID = 0 Then
                If Not System.IO.Directory.Exists(libPath & "\" & LibraryName & " Symbols") Then
                    System.IO.Directory.CreateDirectory(libPath & "\" & LibraryName & "\Symbols")
                End If
                oHyDrawGenData.AddLibrary(LibraryName, LibraryName & ".mdb", LibraryName, 1, 0, libID)
            Else
                oHyDrawGenData.AddLibrary(LibraryName, LibraryName & ".mdb", parentLibPath, 1, 0, libID)
            End If

            ' Filtering keeps only symbols linked to the chosen manufacturer for this parent.
            ' Symbols are deleted before unused menu items, so the second step sees the reduced
            ' set.
            If manufacturers.Trim <> String.Empty Then
                lblImportStatus.Visible = True
                Dim oCData As HyDrawDataManger.ComponentData = New HyDrawDataManger.ComponentData
                If oCData.oConn.State = ConnectionState.Closed Then
                    ' Leaving here keeps the library already registered above, holding the
                    ' unfiltered copy of the parent file.
                    oCData.Dispose() : lblImportStatus.Visible = False
                    Exit Sub
                End If
                Dim oDT As DataTable = oCData.GetSymbolsLinkedToManufacturer(manufacturers, libID)
                ' The component connection is released before the new library file is opened.
                oCData.Dispose()
                oCData = Nothing

                Dim oLibData As HyDrawDataManger.LibrariesData = New HyDrawDataManger.LibrariesData(libDBPath, String.Empty)
                oLibData.DeleteSymbolNamesExcept(oDT)
                oLibData.DeleteUnusedMenuItem()
                oLibData.Dispose()
                oLibData = Nothing
                lblImportStatus.Visible = False
            End If
        Catch ex As Exception
            MsgBox(oResManager.GetString("FollowingErrorOccurredWhileAddingNewLibrary") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs only in SQL mode: it makes the folder under SQLSymbolLibrary, then the database, whose
    ''' schema is copied with Nothing as the source name.
    ''' </summary>
    Private Sub CreateNewSQLLibrary(ByVal LibraryName As String, ByVal ParentLibrary As String)
        If oUtil.UseSQLLibrary Then
            Dim libPath As String = oUtil.SQLSymbolLibrary
            If Not System.IO.Directory.Exists(libPath & "\" & LibraryName) Then
                System.IO.Directory.CreateDirectory(libPath & "\" & LibraryName)
            End If
            oHyDrawGenData.CreateNewSQLDatabase(LibraryName)
            oHyDrawGenData.CopyParentSchema(LibraryName, Nothing)
        End If
    End Sub

    Private Sub TextBoxLibraryName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxLibraryName.KeyPress
        ' Library names become folder and file names, so each typed character is checked by
        ' MExplorer and rejected keys are dropped.
        If Not MExplorer.IsValidCharaterForFolderName(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reruns the button rules on each keystroke: a name that differs from Tag enables Add and the
    ''' parent combo. Rename is enabled only when a user library is selected and the name is free,
    ''' and a taken name shows a message on every keystroke that produces it.
    ''' </summary>
    Private Sub TextBoxLibraryName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLibraryName.TextChanged
        If Not TextBoxLibraryName.Text.Trim = String.Empty Then
            If TextBoxLibraryName.Text.Trim <> TextBoxLibraryName.Tag.ToString.Trim Then
                If ListLibraries.SelectedIndex >= 0 Then
                    If oHyDrawGenData.isLibraryExist(TextBoxLibraryName.Text.Trim) = False Then
                        If MExplorer.myLibrary.IsUserDataByInternalName(ListLibraries.SelectedItem) Then
                            ButtonRename.Enabled = True
                        Else
                            ButtonRename.Enabled = False
                        End If
                    Else
                        ButtonRename.Enabled = False
                        MsgBox(oResManager.GetString("LibraryIsAlreadyExistEnterADifferentName"), MsgBoxStyle.OkOnly, Me.Text)
                    End If
                End If
                ButtonAddNew.Enabled = True
                comboParentLibrary.Enabled = True
            Else
                ButtonAddNew.Enabled = False
                ButtonRename.Enabled = False
                comboParentLibrary.Enabled = False
            End If
        Else
            ButtonAddNew.Enabled = False
            ButtonRename.Enabled = False
        End If

        ' The manufacturer list is usable only with a real parent chosen (index 0 is "None") and
        ' only while Add is enabled.
        If comboParentLibrary.SelectedIndex <= 0 Then
            comboManufacturers.SelectedIndex = -1
            comboManufacturers.Enabled = False
        Else
            If comboManufacturers.Items.Count > 0 Then
                comboManufacturers.Enabled = ButtonAddNew.Enabled
            End If
        End If
    End Sub

    Private Sub comboParentLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboParentLibrary.SelectedIndexChanged
        ' Applies the same rule as the end of TextChanged, so changing either the name or the
        ' parent keeps the manufacturer list consistent.
        If comboParentLibrary.SelectedIndex <= 0 Then
            comboManufacturers.SelectedIndex = -1
            comboManufacturers.Enabled = False
        Else
            If comboManufacturers.Items.Count > 0 Then
                comboManufacturers.Enabled = ButtonAddNew.Enabled
            End If
        End If
    End Sub

End Class
