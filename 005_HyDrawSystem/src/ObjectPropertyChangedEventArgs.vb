''' <summary>
''' A property change of a drawing item, as a collection passes it on: the item is in ObjectChanged.
''' </summary>
Public Class ObjectPropertyChangedEventArgs
    Inherits PropertyValueChangedEventArgs
    Public ObjectChanged As Object
End Class
