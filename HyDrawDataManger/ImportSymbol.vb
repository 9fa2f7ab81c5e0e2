''' <summary>
''' Lists the symbols of the parent library that the library does not hold yet; SelectedSymbols
''' are the drawing names checked.
''' </summary>
Public Class ImportSymbol

    ''' <summary>
    ''' Must be set with SetResourceManager before the first instance is built, because the
    ''' constructor already uses it to translate the controls.
    ''' </summary>
    Private Shared oResManager As VestLocalization.ResManager
    Private mvarParentLibraryName As String
    Private mvarExistingSymbols As Collection

    Public Sub New(ByVal ParentLibraryName As String, ByVal ExistingSymbols As Collection)
        InitializeComponent()
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        mvarParentLibraryName = ParentLibraryName
        mvarExistingSymbols = ExistingSymbols
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As VestLocalization.ResManager)
        oResManager = oResMgr
    End Sub

    ''' <summary>
    ''' Built fresh on each read from the boxes checked at that moment, in list order; the caller
    ''' reads it after OK, as ButtonOK_Click only closes the dialog.
    ''' </summary>
    Public ReadOnly Property SelectedSymbols() As Collection
        Get
            Dim oSymbols As New Collection
            For Each sName As String In CheckedListBoxSymbols.CheckedItems
                oSymbols.Add(sName)
            Next
            Return oSymbols
        End Get
    End Property

    Private Sub ImportSymbol_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oLibraries As New CLibraryList
        Dim oLibData As New LibrariesData(oLibraries.GetDatatPathByLibraryID(oLibraries.GetLibraryIDByName(mvarParentLibraryName)))
        ' Without a parent library there is no file to open, and so nothing to offer.
        Dim oSymbols As DataTable = Nothing
        If oLibData.oConn.State <> ConnectionState.Closed Then oSymbols = oLibData.GetAllSymbols()
        oLibData.Dispose()
        If oSymbols Is Nothing Then Exit Sub
        For Each oRow As DataRow In oSymbols.Rows
            Dim sName As String = oRow("DrawingName").ToString
            ' Only symbols the library lacks are listed, so an existing "Valve" hides the parent's
            ' "VALVE" too.
            If Not IsExisting(sName) Then CheckedListBoxSymbols.Items.Add(sName)
        Next
    End Sub

    ''' <summary>
    ''' A linear, case-insensitive scan of the caller's collection for each parent symbol.
    ''' </summary>
    Private Function IsExisting(ByVal DrawingName As String) As Boolean
        ' With no collection given, every symbol of the parent library is offered.
        If mvarExistingSymbols Is Nothing Then Return False
        For Each sName As String In mvarExistingSymbols
            If String.Equals(sName, DrawingName, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
