''' <summary>
''' Any other item of the drawing. MiscComponents lists it in the grid as a connection, with its
''' symbol type as the row's text.
''' </summary>
Public Class MiscComponent
    Inherits Connection
End Class
