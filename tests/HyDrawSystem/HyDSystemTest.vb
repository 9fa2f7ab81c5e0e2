''' <summary>
''' Tests HyDSystem and its item lists. Items are found, selected and removed by symbol ShapeID
''' across the component, port, connection, envelope and misc lists. The lists keep items in tag
''' order. Value changes in nested specs, display settings and accessories arrive as system events.
''' Replacing an item at an index passes on only the new item's changes. The last test reads the
''' grid rows, converters and editors that TypeDescriptor reports for items, lists and symbols.
''' </summary>
Public Class HyDSystemTest

    <Fact>
    Public Sub HoldsFindsSelectsClearsAndRemovesItemsByID()
        Dim oSystem As New HyDrawSystem.HyDSystem(Nothing)
        Dim oItems() As HyDrawSystem.ComponentBase = {New HyDrawSystem.Component, New HyDrawSystem.Port, New HyDrawSystem.Connection, New HyDrawSystem.Envelope, New HyDrawSystem.MiscComponent}
        For i As Integer = 0 To 4
            ' The ShapeID is the key that GetItembyID, AddToSelection and RemoveItembyID look up.
            oItems(i).Symbol.ShapeID = "S" & i
        Next
        oSystem.Components.Add(oItems(0))
        oSystem.Ports.Add(oItems(1))
        oSystem.Connections.Add(oItems(2))
        oSystem.Envelopes.Add(oItems(3))
        oSystem.MiscComponents.Add(oItems(4))
        For i As Integer = 0 To 4
            ' Lookup searches every list and returns the same instance that was added.
            Assert.Same(oItems(i), oSystem.GetItembyID("S" & i))
        Next
        Assert.True(oSystem.AddToSelection("S1"))
        Assert.True(oSystem.AddToSelection("S4"))
        ' An ID that no item has gives False.
        Assert.False(oSystem.AddToSelection("S9"))
        ' S1 is the port and S4 the misc component, so the port selection holds S1 and no
        ' component is selected.
        Assert.Same(oItems(1), oSystem.SelectedPorts(0))
        Assert.Equal(0, oSystem.SelectedComponents.Count)
        Assert.True(oItems(4).IsSelected)
        oSystem.ClearSelection()
        Assert.False(oItems(1).IsSelected Or oItems(4).IsSelected)
        For i As Integer = 0 To 4
            ' Each ID is removed once and can no longer be found; removing S0 a second time gives
            ' False.
            Assert.True(oSystem.RemoveItembyID("S" & i))
            Assert.Null(oSystem.GetItembyID("S" & i))
        Next
        Assert.False(oSystem.RemoveItembyID("S0"))
    End Sub

    <Fact>
    Public Sub KeepsItemsInTagOrderTextThenNumber()
        Dim oSystem As New HyDrawSystem.HyDSystem()
        For Each sTag As String In {"P-10", "P-9", "PP1", "P20", "AB1", "A10"}
            Dim oComp As New HyDrawSystem.Component
            oComp.Symbol.ItemID.Value = sTag
            oSystem.Components.Add(oComp)
            Dim oEnvelope As New HyDrawSystem.Envelope
            oEnvelope.Symbol.ItemID.Value = sTag
            oSystem.Envelopes.Add(oEnvelope)
            Dim oAccessory As New HyDrawSystem.Accessory
            oAccessory.ItemID.Value = sTag
            oSystem.Accessories.Add(oAccessory, True)
        Next
        Dim sExpected = {"A10", "AB1", "P-9", "P-10", "P20", "PP1"}
        ' The tags are compared as text with the numbers taken by value. So A10 comes before AB1
        ' and P20 before PP1, and P-9 comes before P-10 because 9 is less than 10. The components,
        ' envelopes and accessories (added with True) all end up in this order.
        Assert.Equal(sExpected, oSystem.Components.Cast(Of HyDrawSystem.Component).Select(Function(o) o.Symbol.ItemID.Value))
        Assert.Equal(sExpected, oSystem.Envelopes.Cast(Of HyDrawSystem.Envelope).Select(Function(o) o.Symbol.ItemID.Value))
        Assert.Equal(sExpected, oSystem.Accessories.Cast(Of HyDrawSystem.Accessory).Select(Function(o) o.ItemID.Value))
        ' The variant that settles a tie on the third characters: short tags tie too.
        Assert.Equal({True, False, False}, {HyDrawSystem.PublicModule.IsGreaterInPosition_N("P-10", "P10"), HyDrawSystem.PublicModule.IsGreaterInPosition_N("P1", "P1"), HyDrawSystem.PublicModule.IsGreaterInPosition_N("P-1", "P1")})
    End Sub

    <Fact>
    Public Sub RaisesPropertyChangesUpToTheSystemEvents()
        Dim oSystem As New HyDrawSystem.HyDSystem()
        Dim oComp As New HyDrawSystem.Component, oPort As New HyDrawSystem.Port
        Dim oItemAccessory As New HyDrawSystem.Accessory, oAccessory As New HyDrawSystem.Accessory
        oComp.Symbol.ItemID.Value = "P-1"
        oSystem.Components.Add(oComp)
        oSystem.Ports.Add(oPort)
        oComp.Accessories.Add(oItemAccessory)
        oSystem.Accessories.Add(oAccessory)
        Dim sSeen As New List(Of String)
        ' Each event is recorded as name:sender type:item type:old>new, so one list checks the
        ' route, the item and the values.
        Dim Seen = Sub(sName As String, oSender As Object, oItem As Object, e As HyDrawSystem.PropertyValueChangedEventArgs) sSeen.Add(sName & ":" & oSender.GetType().Name & ":" & oItem.GetType().Name & ":" & e.OldValue & ">" & e.PropertyChanged.Value)
        AddHandler oSystem.ObjectItemIDChanged, Sub(s, e) Seen("ItemID", s, e.ObjectChanged, e)
        AddHandler oSystem.ObjectDesignDataValeChanged, Sub(s, e) Seen("DesignData", s, e.ObjectChanged, e)
        AddHandler oSystem.ObjectModelDataValeChanged, Sub(s, e) Seen("ModelData", s, e.ObjectChanged, e)
        AddHandler oSystem.ObjectDisplayStateChanged, Sub(s, e) sSeen.Add("Display:" & s.GetType().Name & ":" & e.PropertyChanged.InternalName & ":" & e.OldValue.ToString() & ">" & e.PropertyChanged.Visible.ToString())
        AddHandler oSystem.ObjectAccesryItemIDChanged, Sub(s, e) Seen("AccessoryItemID", s, e.AccessryChanged, e)
        AddHandler oSystem.SystemAccesryItemIDChanged, Sub(s, e) Seen("SystemAccessoryItemID", s, e.AccessryChanged, e)
        AddHandler oSystem.SystemAccesryModelDataChanged, Sub(s, e) Seen("SystemAccessoryModelData", s, e.AccessryChanged, e)
        ' The padded " P-2 " is reported as P-2. The sender is the Components list, not the
        ' system.
        oComp.Symbol.ItemID.Value = " P-2 "
        oPort.DesignData.AddProperty(New HyDrawSystem.PropertySpec("Flow", "Flow"))
        ' The lowercase "flow" finds the property added as "Flow".
        oPort.DesignData("flow").Value = "5"
        oComp.ModelData.AddProperty(New HyDrawSystem.PropertySpec("ModelCode", "Model code"))
        Dim oModelCode As New HyDrawSystem.PropertySpec("ModelCode", "Model code")
        ' The spec put in by name is the one whose change is reported, with an empty old value.
        ' Adding or replacing a spec raises none of the seven events.
        oComp.ModelData("ModelCode") = oModelCode
        oModelCode.Value = "M1"
        oComp.Symbol.DisplayProperties.Add("Tag", "Tag", HyDrawSystem.DisplayState.Show)
        ' The display event reports the row's InternalName and the old and new DisplayState.
        oComp.Symbol.DisplayProperties(0).Visible = HyDrawSystem.DisplayState.Hide
        oItemAccessory.ItemID.Value = "A1"
        ' A component's accessory reports through Components, while a system accessory reports
        ' through HyDSystem itself.
        oAccessory.ItemID.Value = "A2"
        oAccessory.ModelData.AddProperty(New HyDrawSystem.PropertySpec("ModelCode", "Model code"))
        oAccessory.ModelData("ModelCode").Value = "V-2"
        Assert.Equal({"ItemID:Components:Component:P-1>P-2", "DesignData:Ports:Port:>5", "ModelData:Components:Component:>M1",
                      "Display:Components:Tag:Show>Hide", "AccessoryItemID:Components:Accessory:>A1",
                      "SystemAccessoryItemID:HyDSystem:Accessory:>A2", "SystemAccessoryModelData:HyDSystem:Accessory:>V-2"}, sSeen)
    End Sub

    <Fact>
    Public Sub PassesOnOnlyTheChangesOfTheItemNowAtAnIndex()
        Dim oComponents As New HyDrawSystem.Components, oEnvelopes As New HyDrawSystem.Envelopes
        Dim oOld As New HyDrawSystem.Component, oNew As New HyDrawSystem.Component
        Dim oOldEnvelope As New HyDrawSystem.Envelope, oNewEnvelope As New HyDrawSystem.Envelope
        oComponents.Add(oOld)
        oEnvelopes.Add(oOldEnvelope)
        Dim oData As New HyDrawSystem.ModelData, oOldSpec As New HyDrawSystem.PropertySpec("Code", "Code"), oNewSpec As New HyDrawSystem.PropertySpec("Code", "Code")
        oData.AddProperty(oOldSpec)
        Dim sSeen As New List(Of String)
        AddHandler oComponents.ItemIDChanged, Sub(s, e) sSeen.Add(e.PropertyChanged.Value)
        AddHandler oEnvelopes.ItemIDChanged, Sub(s, e) sSeen.Add(e.PropertyChanged.Value)
        AddHandler oData.PropertyValueChanged, Sub(s, e) sSeen.Add(e.PropertyChanged.Value)
        ' Replaced, then written back after an edit.
        For i As Integer = 1 To 2
            oComponents(0) = oNew
            oEnvelopes(0) = oNewEnvelope
            ' Setting by "code" and "CODE" reaches the same property as index 0. Assigning the
            ' same spec again must not make it report twice.
            oData(If(i = 1, "code", "CODE")) = oNewSpec
            oData(0) = oNewSpec
        Next
        oOld.Symbol.ItemID.Value = "P-1"
        oOldEnvelope.Symbol.ItemID.Value = "E-1"
        oOldSpec.Value = "M-1"
        oNew.Symbol.ItemID.Value = "P-2"
        oNewEnvelope.Symbol.ItemID.Value = "E-2"
        oNewSpec.Value = "M-2"
        ' The replaced items' changes are not passed on, and each new item's change arrives once
        ' despite being assigned twice.
        Assert.Equal({"P-2", "E-2", "M-2"}, sSeen)
    End Sub

    <Fact>
    Public Sub ListsAnItemsRowsWithTheirConvertersAndEditors()
        Dim oPort As New HyDrawSystem.Port
        ' Assigning LinkedGeometries gives the port its fifth row, Linked data. Two labels end in
        ' a space.
        oPort.LinkedData.LinkedGeometries = New HyDrawSystem.LinkedDocuments
        Dim oRows = System.ComponentModel.TypeDescriptor.GetProperties(oPort)
        Assert.Equal({"Symbol", "Design data ", "Port data", "Accessories", "Linked data "}, oRows.Cast(Of System.ComponentModel.PropertyDescriptor).Select(Function(o) o.DisplayName))
        Assert.Equal("SymbolConverter", oRows(0).Converter.GetType().Name)
        Assert.Equal("LinkedDataConverter", oRows(4).Converter.GetType().Name)
        Assert.Equal("BlockEditorButtons", oRows(4).GetEditor(GetType(System.Drawing.Design.UITypeEditor)).GetType().Name)

        Dim oSystem As New HyDrawSystem.HyDSystem()
        Dim oComp As New HyDrawSystem.Component, oMisc As New HyDrawSystem.MiscComponent
        oComp.ModelData.AddProperty(New HyDrawSystem.PropertySpec("ModelCode", "Model code", False, "M1"))
        oMisc.Symbol.SymbolType.Value = "Filter"
        Dim oNext As New HyDrawSystem.Component
        oNext.Symbol.ItemID.Value = "P-2"
        oSystem.Components.Add(oComp)
        oSystem.Components.Add(oNext)
        oSystem.MiscComponents.Add(oMisc)
        oRows = System.ComponentModel.TypeDescriptor.GetProperties(oSystem.Components)
        ' A component without a tag is labelled by its type and 1-based position, "Component [1]";
        ' a tagged one is labelled by its tag.
        Assert.Equal({"Component [1]", "P-2"}, {oRows(0).DisplayName, oRows(1).DisplayName})
        ' The row's value text wraps the model code in braces.
        Assert.Equal("{ M1 }", oRows(0).Converter.ConvertToString(oRows(0).GetValue(oSystem.Components)))
        Assert.Equal("Model data", New HyDrawSystem.ModelDataDescriptor(oComp.ModelData, "Model data").DisplayName)
        oRows = System.ComponentModel.TypeDescriptor.GetProperties(oSystem.MiscComponents)
        ' A misc component's value text is its symbol type.
        Assert.Equal("Filter", oRows(0).Converter.ConvertToString(oRows(0).GetValue(oSystem.MiscComponents)))

        Dim oSymbolRows = System.ComponentModel.TypeDescriptor.GetProperties(oComp.Symbol)
        Assert.Equal({"Item ID", "Connection", "Display setting"}, oSymbolRows.Cast(Of System.ComponentModel.PropertyDescriptor).Select(Function(o) o.DisplayName))
        oComp.Symbol.Orifices.Add(New HyDrawSystem.Orifice With {.OrificeID = "P", .OrificeValue = "6"})
        oSymbolRows = System.ComponentModel.TypeDescriptor.GetProperties(oComp.Symbol)
        ' Adding an orifice gives the symbol a fourth row, edited with OrificeEditor.
        Assert.Equal("OrificeEditor", oSymbolRows(3).GetEditor(GetType(System.Drawing.Design.UITypeEditor)).GetType().Name)
        Dim oOrificeRow = System.ComponentModel.TypeDescriptor.GetProperties(oComp.Symbol.Orifices)(0)
        ' Setting the row's value through the Orifices list changes the orifice value from 6 to 8.
        ' The row's label is built from the orifice ID.
        oOrificeRow.SetValue(oComp.Symbol.Orifices, "8")
        Assert.Equal({"Orifice : P", "8"}, {oOrificeRow.DisplayName, oOrificeRow.GetValue(Nothing)})
    End Sub

End Class
