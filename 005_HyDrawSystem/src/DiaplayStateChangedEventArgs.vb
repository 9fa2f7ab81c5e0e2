''' <summary>
''' Raised by a DisplayPropertySpec when its display state changes.
''' </summary>
Public Class DiaplayStateChangedEventArgs
    Inherits EventArgs
    Public OldValue As DisplayState
    Public PropertyChanged As DisplayPropertySpec
End Class
