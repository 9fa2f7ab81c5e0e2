''' <summary>
''' A dialog that lists geometry categories and lets the user add, rename and delete them, with each
''' change passed straight to a GeometryData object created on load. SetResourceManager must be
''' called before the form is constructed, because the constructor uses the shared manager to
''' localize the controls and tooltips. After a successful change, OK is relabelled Close and Cancel
''' is disabled, since the change has already gone to GeometryData. Which buttons are enabled
''' follows the list selection and the name box.
''' </summary>
Friend Class fEditCategory
    Inherits System.Windows.Forms.Form
    Private dataGeometry As GeometryData
    ''' <summary>
    ''' Shared, so one manager serves every instance; it stays Nothing until SetResourceManager
    ''' runs.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
    End Sub

    Private Sub CmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButAddCategory.Click
        ' The blank test trims the name, but the untrimmed text is what gets checked and inserted.
        If TxtCategoryName.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("EnterCategoryName"), MsgBoxStyle.OkOnly, Me.Text)
        ElseIf dataGeometry.isCategoryExists(TxtCategoryName.Text) = False Then
            ' The list is only updated when the insert reports True; on False nothing changes on
            ' screen.
            If dataGeometry.InsertCategory(TxtCategoryName.Text) = True Then
                lsCategories.Items.Add(TxtCategoryName.Text)
                butOK.Text = resManager.GetString("Close")
                butCancel.Enabled = False
            End If
        Else
            MsgBox(resManager.GetString("CategoryAlreadyExist"), MsgBoxStyle.OkOnly, Me.Text)
        End If
        SetButtonState()
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButDelCategory.Click
        'db check that category is not in use
        If dataGeometry.isCategoryInUse(lsCategories.Text) = True Then
            MsgBox(resManager.GetString("CategoryLinkedToAFileCannotBeDeleted"), MsgBoxStyle.OkOnly, Me.Text)
        ElseIf MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheCategory"), MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            If dataGeometry.DeleteCategory(lsCategories.Text) = True Then
                lsCategories.Items.Remove(lsCategories.Text)
                butOK.Text = resManager.GetString("Close")
                butCancel.Enabled = False
            End If
        End If
        SetButtonState()
    End Sub

    Private Sub FGroups_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' GeometryData is built with empty arguments; this form uses only its category methods.
        dataGeometry = New GeometryData("", Nothing, 0)
        PopulateCategoryList()
    End Sub


    Private Sub PopulateCategoryList()
        Dim dt As DataTable = dataGeometry.GetCategories

        For i As Integer = 0 To dt.Rows.Count - 1
            ' Each row's CategoryName becomes one list item; an empty table leaves the list empty.
            lsCategories.Items.Add(dt.Rows(i)("CategoryName"))
        Next
    End Sub

    Private Sub TxtAdd_TextChanged(sender As Object, e As EventArgs) Handles TxtCategoryName.TextChanged

        ' This check does not trim, so a name of only spaces enables Add and the click handler
        ' then shows the prompt.
        If TxtCategoryName.Text = String.Empty Then
            ButAddCategory.Enabled = False
        Else
            ButAddCategory.Enabled = True
        End If
    End Sub


    Private Sub lsCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsCategories.SelectedIndexChanged
        TxtCategoryName.Text = lsCategories.Text
        SetButtonState()
        ' Setting the name box can raise TextChanged and re-enable Add, so Add is switched off
        ' last so that a selected existing name is not added again.
        ButAddCategory.Enabled = False
    End Sub

    Private Sub SetButtonState()

        ' Modify and Delete act on the selected item's text, so they are enabled only while an
        ' item is selected.
        If lsCategories.SelectedItems.Count = 0 Then
            ButModifyCategory.Enabled = False
            ButDelCategory.Enabled = False
        Else
            ButModifyCategory.Enabled = True
            ButDelCategory.Enabled = True
        End If

    End Sub

    Private Sub ButModifyCategory_Click(sender As Object, e As EventArgs) Handles ButModifyCategory.Click
        ' The ID is looked up from the old, still-selected name; any False from UpdateCategory is
        ' reported as a duplicate name.
        Dim CategoryID As Integer = dataGeometry.GetCategoryID(lsCategories.Text)
        If TxtCategoryName.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("EnterCategoryName"), MsgBoxStyle.OkOnly, Me.Text)
        ElseIf dataGeometry.UpdateCategory(CategoryID, TxtCategoryName.Text) = True Then
            ' The new name is added first, then the item matching the still-selected old text is
            ' removed.
            lsCategories.Items.Add(TxtCategoryName.Text)
            lsCategories.Items.Remove(lsCategories.Text)
            butOK.Text = resManager.GetString("Close")
            butCancel.Enabled = False
        Else
            MsgBox(resManager.GetString("CategoryAlreadyExist"), MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub
End Class
