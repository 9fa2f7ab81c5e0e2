''' <summary>
''' A property change of an accessory: the accessory is in AccessryChanged.
''' </summary>
Public Class AccesryPropertyChangedEventArgs
    Inherits PropertyValueChangedEventArgs
    Public AccessryChanged As Accessory
End Class
