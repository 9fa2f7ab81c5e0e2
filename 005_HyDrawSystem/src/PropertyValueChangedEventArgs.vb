''' <summary>
''' Raised by a PropertySpec when its value changes: the spec and the value it had before.
''' </summary>
Public Class PropertyValueChangedEventArgs
    Inherits EventArgs
    Public OldValue As String
    Public PropertyChanged As PropertySpec
End Class
