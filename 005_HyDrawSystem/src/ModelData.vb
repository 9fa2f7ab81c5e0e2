''' <summary>
''' The model data of an item: the values its library model gives it.
''' </summary>
Public Class ModelData
    Inherits Properties
End Class
