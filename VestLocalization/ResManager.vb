''' <summary>
''' Looks up the user-interface strings of all parts in the string table Strings.resx that ships
''' with this library, and puts them on forms, context menus and tool tips.
''' A key that the table does not hold comes back as the key itself.
''' </summary>
Public Class ResManager

    Private Shared ReadOnly oStrings As New Resources.ResourceManager("VestLocalization.Strings", GetType(ResManager).Assembly)

    Public Function GetString(ByVal Key As String) As String
        If String.IsNullOrEmpty(Key) Then Return Key
        Dim sText As String = Nothing
        Try
            sText = oStrings.GetString(Key, GetEnCurrentCulture())
        Catch ex As Resources.MissingManifestResourceException
        End Try
        If sText Is Nothing Then Return Key
        Return sText
    End Function

    Public Function GetEnCurrentCulture() As Globalization.CultureInfo
        Return Globalization.CultureInfo.GetCultureInfo("en-US")
    End Function

    ''' <summary>Sets the text of each control (and of its child controls) whose name is a key of the table.</summary>
    Public Sub UpdateFromResourceFile(ByVal Controls As Control.ControlCollection, ByRef Caption As String)
        For Each oControl As Control In Controls
            oControl.Text = GetText(oControl.Name, oControl.Text)
            If TypeOf oControl Is ToolStrip Then UpdateItems(CType(oControl, ToolStrip).Items)
            UpdateFromResourceFile(oControl.Controls, Nothing)
        Next
        If Caption IsNot Nothing Then Caption = GetText(Caption, Caption)
    End Sub

    Public Sub UpdateContexControls(ByVal Menu As ContextMenuStrip)
        If Menu IsNot Nothing Then UpdateItems(Menu.Items)
    End Sub

    ''' <summary>Sets the tool tip of each control whose name followed by "ToolTip" is a key of the table.</summary>
    Public Sub UpdateToolTipFromResourseFile(ByVal Controls As Control.ControlCollection, ByVal oToolTip As ToolTip)
        For Each oControl As Control In Controls
            Dim sTip As String = GetText(oControl.Name & "ToolTip", Nothing)
            If sTip IsNot Nothing Then oToolTip.SetToolTip(oControl, sTip)
            UpdateToolTipFromResourseFile(oControl.Controls, oToolTip)
        Next
    End Sub

    Private Sub UpdateItems(ByVal Items As ToolStripItemCollection)
        For Each oItem As ToolStripItem In Items
            oItem.Text = GetText(oItem.Name, oItem.Text)
            oItem.ToolTipText = GetText(oItem.Name & "ToolTip", oItem.ToolTipText)
            If TypeOf oItem Is ToolStripDropDownItem Then UpdateItems(CType(oItem, ToolStripDropDownItem).DropDownItems)
        Next
    End Sub

    Private Function GetText(ByVal Key As String, ByVal DefaultText As String) As String
        If String.IsNullOrEmpty(Key) Then Return DefaultText
        Dim sText As String = GetString(Key)
        If sText = Key Then Return DefaultText
        Return sText
    End Function

End Class
