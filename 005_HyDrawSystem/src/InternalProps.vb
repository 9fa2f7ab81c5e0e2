''' <summary>
''' The item's internal properties, kept out of the grid (SymbolType, ComponentType, LibraryName, Free10).
''' </summary>
Public Class InternalProps
    Inherits Properties
End Class
