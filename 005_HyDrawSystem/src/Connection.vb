''' <summary>
''' A connection line of the drawing. Its symbol carries a symbol type, which the grid shows as
''' the row's text; the rows are those of a component.
''' </summary>
Public Class Connection
    Inherits Component

    Public Sub New()
        Symbol.SymbolType = New PropertySpec("SymbolType", New VestLocalization.ResManager().GetString("SymbolType"))
    End Sub

End Class
