''' <summary>
''' An envelope of the drawing: a frame drawn around items. Its rows are those of a component.
''' </summary>
Public Class Envelope
    Inherits Component
End Class
