' Form that hosts the symbol library control and passes it the edit-only, sub-system and
' selected-library settings given to the constructor. Localized text is applied through a shared
' resource manager. Closing the form is cancelled unless the control saves its changes.
Imports VestLocalization

Public Class ComponentLibraryManager

    Private SymbolEditMode As Boolean = False
    Private mvarSelectedLibrary As String
    Private mvarIsSubSystem As String
    Private Shared resManager As ResManager

    ''' <summary>
    ''' Sets the shared resource manager for this form and the library control together. It must run
    ''' before any instance is constructed, because the constructor uses resManager directly.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
        SymbolLibraryUI.SetResourceManager(oResourceManager)
    End Sub


    Public Sub New(ByVal EditSymbols As Boolean, ByVal SelectedLibrary As String, ByVal IsSubSystem As Boolean)
        mvarIsSubSystem = IsSubSystem
        SymbolEditMode = EditSymbols
        mvarSelectedLibrary = SelectedLibrary
        ' This call is required by the designer.
        InitializeComponent()
        SymbolLibraryUI1.IsSubSystem = mvarIsSubSystem
        ' Add any initialization after the InitializeComponent() call.

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    ''' <summary>
    ''' The settings are applied to the control again here, before ShowTreview, so the tree is built
    ''' with the library chosen in the constructor.
    ''' </summary>
    Private Sub LibraryManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        oUtility = New HyDrawLibraryManager_Utility.CUtility

        myLibrary = New CLibraryList
        SymbolLibraryUI1.EditSymbolsOnly = SymbolEditMode
        SymbolLibraryUI1.IsSubSystem = mvarIsSubSystem
        SymbolLibraryUI1.SelectedLibrary = mvarSelectedLibrary
        SymbolLibraryUI1.ShowTreview()
        showmsg = 1
    End Sub
    Private oVisible As Boolean = False

    Private Sub ComonentLibraryManager_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save modified symbols
        Clipboard.Clear()
        ' When saving the changes returns False, setting e.Cancel keeps the form open so the edits
        ' are not lost.
        If SymbolLibraryUI1.SaveModelDataChanges = False Then
            e.Cancel = True
        End If
    End Sub


End Class
