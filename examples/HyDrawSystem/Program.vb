''' <summary>
''' Example host of HyDrawSystem. It builds a drawing's HyDSystem holding a component, a port, a
''' connection, an envelope and a misc component, selects one of them by its ID and shows it in an
''' Editproperties panel.
''' Command line: the five ItemIDs in that order, then the ID to select (default: the first).
''' </summary>
Module Program

    Sub Main(ByVal Args() As String)
        Dim sIDs() As String = If(Args.Length >= 5, Args, {"P-1", "T-1", "L-1", "E-1", "F-1"})
        Dim sSelected As String = If(Args.Length >= 6, Args(5), sIDs(0))
        Dim oSystem As New HyDSystem(Nothing)
        Dim oItems() As ComponentBase = {New Component, New Port, New Connection, New Envelope, New MiscComponent}
        For i As Integer = 0 To 4
            oItems(i).Symbol.ShapeID = sIDs(i)
            oItems(i).Symbol.ItemID.Value = sIDs(i)
        Next
        oSystem.Components.Add(oItems(0))
        oSystem.Ports.Add(oItems(1))
        oSystem.Connections.Add(oItems(2))
        oSystem.Envelopes.Add(oItems(3))
        oSystem.MiscComponents.Add(oItems(4))
        oSystem.AddToSelection(sSelected)

        Dim oForm As New Form With {.Text = "HyDSystem", .Width = 520, .Height = 360}
        Dim oPanel As New Editproperties With {.Dock = DockStyle.Top, .Caption = sSelected}
        oForm.Controls.Add(oPanel)
        AddHandler oForm.Shown, Sub()
                                    oPanel.SelectedObject = oSystem.GetItembyID(sSelected)
                                    oPanel.propgrid.ExpandAllGridItems()
                                    oPanel.SetGridMinHeight()
                                End Sub
        Application.Run(oForm)
    End Sub

End Module
