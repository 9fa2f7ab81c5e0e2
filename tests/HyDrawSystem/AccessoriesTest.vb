''' <summary>
''' Checks the Accessories list as a collection and as property-grid rows, and LinkedDocuments as
''' rows nested under a component's linked data. The accessory test adds, removes and sorts items
''' and then looks them up by NameID. Each step is checked through "NameID=tag" strings, which show
''' order and numbering together. Grid rows are read through TypeDescriptor, the same way a
''' PropertyGrid reads them.
''' </summary>
Public Class AccessoriesTest

    Private Shared Function NameIDs(ByVal oAccessories As HyDrawSystem.Accessories) As String()
        ' Joins NameID and tag so one assertion checks both the order and the numbering.
        Return oAccessories.Cast(Of HyDrawSystem.Accessory).Select(Function(o) o.NameID & "=" & o.ItemID.Value).ToArray()
    End Function

    <Fact>
    Public Sub AddsSortsAndRemovesAccessories()
        Dim oAccessories As New HyDrawSystem.Accessories
        ' Adding i = 3, 1, 10, 2, 9 gives tags V-8, V-10, V-1, V-9, V-2. They come back as
        ' AccessoryID1, 2, 3, 9, 10, with 10 placed after 9.
        For Each i As Integer In {3, 1, 10, 2, 9}
            Dim oAccessory As New HyDrawSystem.Accessory With {.NameID = "AccessoryID" & i}
            oAccessory.ItemID.Value = "V-" & (11 - i)
            oAccessories.Add(oAccessory)
        Next
        Assert.Equal({"AccessoryID1=V-10", "AccessoryID2=V-9", "AccessoryID3=V-8", "AccessoryID9=V-2", "AccessoryID10=V-1"}, NameIDs(oAccessories))
        ' Index 2 is AccessoryID3=V-8. After it goes, the later NameIDs shift down by one (9
        ' becomes 8, 10 becomes 9), and the first two keep theirs.
        oAccessories.RemoveItem(oAccessories(2))
        Assert.Equal({"AccessoryID1=V-10", "AccessoryID2=V-9", "AccessoryID8=V-2", "AccessoryID9=V-1"}, NameIDs(oAccessories))
        ' Sort(True) orders the tags by number ascending, so V-2 comes before V-9 and V-9 before
        ' V-10. Items keep their NameIDs rather than being renumbered.
        oAccessories.Sort(True)
        Assert.Equal({"AccessoryID9=V-1", "AccessoryID8=V-2", "AccessoryID2=V-9", "AccessoryID1=V-10"}, NameIDs(oAccessories))
        ' By name the accessory of that name is found, whatever the order.
        Assert.Equal("V-9", oAccessories("AccessoryID2").ItemID.Value)
        oAccessories.Sort()
        Assert.Equal("AccessoryID1=V-10", NameIDs(oAccessories)(0))

        ' A text typed into an accessory's grid row is taken without effect.
        Dim oRow = System.ComponentModel.TypeDescriptor.GetProperties(oAccessories)(0)
        ' A grid row is labelled with the accessory's tag, not its NameID.
        Assert.Equal("V-10", oRow.DisplayName)
        ' The text goes through the row's converter and then SetValue, as the grid would do it,
        ' yet the tag stays V-10.
        oRow.SetValue(oAccessories, oRow.Converter.ConvertFromString("typed"))
        Assert.Equal("V-10", oAccessories(0).ItemID.Value)
        oAccessories.RemoveAll()
        Assert.Equal(0, oAccessories.Count)
    End Sub

    <Fact>
    Public Sub ListsTheLinkedDocumentsOfAnItem()
        Dim oDocument As New HyDrawSystem.LinkedDocument("a.pdf", "Datasheet", "C:\Docs")
        ' FullFileName joins the folder and the file name with a backslash.
        Assert.Equal("C:\Docs\a.pdf", oDocument.FullFileName)
        Dim oComp As New HyDrawSystem.Component
        ' A component without linked documents has four grid rows. The fifth row, index 4, appears
        ' only once LinkedDocuments is assigned.
        Assert.Equal(4, System.ComponentModel.TypeDescriptor.GetProperties(oComp).Count)
        oComp.LinkedData.LinkedDocuments = New HyDrawSystem.LinkedDocuments
        oComp.LinkedData.LinkedDocuments.Add(oDocument)
        Dim oRow = System.ComponentModel.TypeDescriptor.GetProperties(oComp)(4)
        Dim oDataRows = System.ComponentModel.TypeDescriptor.GetProperties(oRow.GetValue(oComp))
        Assert.Equal("Documents", oDataRows(0).DisplayName)
        ' Passing Nothing as the component still yields the documents list, as the document row
        ' reads below.
        Dim oDocRow = System.ComponentModel.TypeDescriptor.GetProperties(oDataRows(0).GetValue(Nothing))(0)
        Assert.Equal({"Datasheet", "a.pdf", "LinkedDocEditor"}, {oDocRow.DisplayName, oDocRow.Converter.ConvertToString(oDocRow.GetValue(Nothing)), oDocRow.GetEditor(GetType(System.Drawing.Design.UITypeEditor)).GetType().Name})
        oComp.LinkedData.LinkedDocuments.RemoveItem(oDocument)
        Assert.Equal(0, oComp.LinkedData.LinkedDocuments.Count)
    End Sub

End Class
