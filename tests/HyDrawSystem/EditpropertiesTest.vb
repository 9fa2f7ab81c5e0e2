''' <summary>
''' Puts the Editproperties panel on a shown form, gives it an object to show and works through the
''' PropertyGrid it exposes as propgrid. Rows are reached as the siblings of the selected grid item.
''' Typed values are fed in the way the grid does it: the row's converter runs with the row as its
''' ITypeDescriptorContext, and the result is set through the row's PropertyDescriptor. The tests
''' check button events, row lists, and which typed texts are accepted.
''' </summary>
Public Class EditpropertiesTest

    Private Shared Sub Click(ByVal oPanel As HyDrawSystem.Editproperties, ByVal sButton As String)
        ' Controls.Find searches every nested control by name, and the first match is clicked.
        CType(oPanel.Controls.Find(sButton, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ShowsAnObjectAndRaisesFetchAndDelete()
        Dim sErrors As New List(Of String)
        ' Exceptions thrown while the form handles its messages reach Application.ThreadException
        ' rather than the test, so they are collected here and must be empty.
        Dim oOnError As Threading.ThreadExceptionEventHandler = Sub(s, e) sErrors.Add(e.Exception.ToString())
        AddHandler Application.ThreadException, oOnError
        Using oForm As New Form
            Dim oPanel As New HyDrawSystem.Editproperties With {.Dock = DockStyle.Top}
            oForm.Controls.Add(oPanel)
            oForm.Show()
            oPanel.InitialColumnWidth = 150
            oPanel.Caption = "Port"
            oPanel.DeleteButtonVisible = True
            oPanel.NoteButtonVisible = True
            oPanel.SelectedObject = New HyDrawSystem.Port
            ' Pending messages are processed while the handler is still attached, so errors from
            ' layout or painting are caught.
            Application.DoEvents()
            RemoveHandler Application.ThreadException, oOnError
            Assert.Empty(sErrors)
            Assert.True(oPanel.FetchButtonEnabled And oPanel.DeleteButtonEnabled)
            Assert.True(oPanel.Height > 80)

            Dim sRaised As New List(Of String)
            AddHandler oPanel.FetchButtonClick, Sub(s, e) sRaised.Add("Fetch")
            AddHandler oPanel.DeleteButtonClick, Sub(s, e, oItem) sRaised.Add("Delete " & oItem.GetType().Name)
            Dim oRows = oPanel.propgrid.SelectedGridItem.Parent.GridItems
            ' The Symbol row is selected so the Delete click reports that row's object.
            oPanel.propgrid.SelectedGridItem = oRows.Cast(Of GridItem).First(Function(o) o.Label = "Symbol")
            Click(oPanel, "FetchButton")
            ' No handler is attached for the Note button, so its click adds nothing to the list.
            Click(oPanel, "NoteButton")
            Click(oPanel, "DeleteButton")
            ' Delete passes the selected row's object, here a Symbol.
            Assert.Equal({"Fetch", "Delete Symbol"}, sRaised)
            Assert.Equal(4, oRows.Count)
            Assert.True(oPanel.PropertyVisible)
            oPanel.PropertyVisible = False
            ' Setting PropertyVisible to False hides the grid itself as well.
            Assert.False(oPanel.propgrid.Visible Or oPanel.PropertyVisible)
        End Using
    End Sub

    <Fact>
    Public Sub EditsTypedValuesThroughThePanelsGrid()
        Dim oData As New HyDrawSystem.ModelData
        For Each sName As String In {"Length {mm}", "Temp {°C}", "Price"}
            ' Price is a currency property and the two others are numbers. The text in braces is
            ' part of the property's name.
            oData.AddProperty(New HyDrawSystem.PropertySpec(sName, sName) With {.Datatype = If(sName = "Price", HyDrawSystem.PropertySpec.EnumDataType.kCurrency, HyDrawSystem.PropertySpec.EnumDataType.kNumber)})
        Next
        Using oForm As New Form
            Dim oPanel As New HyDrawSystem.Editproperties
            oForm.Controls.Add(oPanel)
            oForm.Show()
            oPanel.SelectedObject = oData
            Dim oRows = oPanel.propgrid.SelectedGridItem.Parent.GridItems
            ' The grid converts the typed text with the row's converter (the row is its context), then sets it.
            Dim Typed = Function(sName As String, sText As String) As String
                            Try
                                Dim oRow = oRows.Cast(Of GridItem).First(Function(o) o.Label = sName)
                                oRow.PropertyDescriptor.SetValue(oData, oRow.PropertyDescriptor.Converter.ConvertFrom(CType(oRow, System.ComponentModel.ITypeDescriptorContext), Nothing, sText))
                                Return oData(sName).Value
                            Catch ex As ArgumentException
                                Return "refused"
                            End Try
                        End Function
            ' "12" and Temp's "-5" are stored as typed and Price takes "12.5". "12abc", a negative
            ' length ("-1") and Price "abc" are refused.
            Assert.Equal({"12", "refused", "refused", "-5", "12.5", "refused"}, {Typed("Length {mm}", "12"), Typed("Length {mm}", "12abc"), Typed("Length {mm}", "-1"), Typed("Temp {°C}", "-5"), Typed("Price", "12.5"), Typed("Price", "abc")})
        End Using
    End Sub

    <Fact>
    Public Sub ShowsEachItemOfAListAndEachLinkedDocumentInItsOwnRow()
        Dim oSystem As New HyDrawSystem.HyDSystem()
        ' Two items per list, so each list's rows are compared against more than one item.
        For i As Integer = 1 To 2
            oSystem.Components.Add(New HyDrawSystem.Component)
            oSystem.Connections.Add(New HyDrawSystem.Connection)
            oSystem.Envelopes.Add(New HyDrawSystem.Envelope)
            oSystem.MiscComponents.Add(New HyDrawSystem.MiscComponent)
        Next
        Dim oData = oSystem.Components(0).LinkedData
        oData.LinkedDocuments = New HyDrawSystem.LinkedDocuments
        oData.LinkedGeometries = New HyDrawSystem.LinkedDocuments
        oData.LinkedDocuments.Add(New HyDrawSystem.LinkedDocument("a.pdf", "Datasheet", "C:\Docs"))
        oData.LinkedDocuments.Add(New HyDrawSystem.LinkedDocument("b.pdf", "Datasheet", "C:\Docs"))
        oData.LinkedGeometries.Add(New HyDrawSystem.LinkedDocument("v.ipt", "Model", "C:\Docs"))
        Using oForm As New Form
            Dim oPanel As New HyDrawSystem.Editproperties
            oForm.Controls.Add(oPanel)
            oForm.Show()
            ' The values of the grid's rows, in the grid's order (by label).
            Dim Shown = Function(oObject As Object) As Object()
                            oPanel.SelectedObject = oObject
                            Return oPanel.propgrid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem).Select(Function(o) o.Value).ToArray()
                        End Function
            For Each oList As IEnumerable In {oSystem.Components, oSystem.Connections, oSystem.Envelopes, oSystem.MiscComponents, oData.LinkedDocuments}
                ' Each row's value is the item itself, in list order, including each linked
                ' document.
                Assert.Equal(oList.Cast(Of Object).ToArray(), Shown(oList))
            Next
            ' The linked data's rows put the geometries before the documents.
            Assert.Equal({oData.LinkedGeometries, oData.LinkedDocuments}, Shown(oData))
        End Using
    End Sub

    <Fact>
    Public Sub TakesATypedSymbolTypeBalloonTypeAndConnection()
        Dim oSymbol As New HyDrawSystem.Symbol("Item ID")
        ' The choices offered are only Valve and Pump, and Balloon likewise offers only Circle and
        ' None.
        oSymbol.SymbolType = New HyDrawSystem.PropertySpec("SymbolType", "Symbol type", "Valve", True, {"Valve", "Pump"})
        oSymbol.BalloonType = New HyDrawSystem.PropertySpec("BalloonType", "Balloon", "Circle", True, {"Circle", "None"})
        Using oForm As New Form
            Dim oPanel As New HyDrawSystem.Editproperties
            oForm.Controls.Add(oPanel)
            oForm.Show()
            oPanel.SelectedObject = oSymbol
            ' The grid takes typed text only through the row's converter, with the row as its context.
            For Each oRow In oPanel.propgrid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem).Where(Function(o) {"Symbol type", "Balloon", "Connection"}.Contains(o.Label))
                Dim oContext = CType(oRow, System.ComponentModel.ITypeDescriptorContext)
                ' The row label is passed as the assertion message, so a failure names the row.
                Assert.True(oRow.PropertyDescriptor.Converter.CanConvertFrom(oContext, GetType(String)), oRow.Label)
                oRow.PropertyDescriptor.SetValue(oSymbol, oRow.PropertyDescriptor.Converter.ConvertFrom(oContext, Nothing, "Typed"))
            Next
            ' All three take "Typed" even though it is not one of the offered choices. The
            ' Connection row sets PhysicalConnection.
            Assert.Equal({"Typed", "Typed", "Typed"}, {oSymbol.SymbolType.Value, oSymbol.BalloonType.Value, oSymbol.PhysicalConnection.Value})
        End Using
    End Sub

End Class
