''' <summary>
''' A display state change of a drawing item, as a collection passes it on.
''' </summary>
Public Class ObjectDiaplayStateChangedEventArgs
    Inherits DiaplayStateChangedEventArgs
    Public ObjectChanged As Object
End Class
