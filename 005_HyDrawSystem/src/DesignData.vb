''' <summary>
''' The design data of an item: the values the drawing gives it.
''' </summary>
Public Class DesignData
    Inherits Properties
End Class
