''' <summary>
''' One orifice of a symbol: its ID and its size, which the grid edits as text.
''' </summary>
Public Class Orifice
    Public Property OrificeID As String = String.Empty
    Public Property OrificeValue As String = String.Empty

    ''' <summary>
    ''' The ID names the orifice's grid row, so it must be unique within a symbol.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return OrificeID
    End Function
End Class
