''' <summary>Shows the message of an exception the service raised.</summary>
Public Class CydeVik
    Inherits WebServiceConnectionErrorMsgBox

    Public Sub New(ByVal ex As Exception)
        MyBase.New("ErrorMsg", ex.Message)
    End Sub
End Class
