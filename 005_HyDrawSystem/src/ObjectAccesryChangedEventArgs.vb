''' <summary>
''' A property change of an accessory of a drawing item: the item is in ObjectChanged.
''' </summary>
Public Class ObjectAccesryChangedEventArgs
    Inherits AccesryPropertyChangedEventArgs
    Public ObjectChanged As Object
End Class
