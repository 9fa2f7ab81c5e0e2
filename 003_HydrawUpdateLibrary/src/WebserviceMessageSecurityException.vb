''' <summary>Tells that the service refused the security of the message.</summary>
Public Class WebserviceMessageSecurityException
    Inherits WebServiceConnectionErrorMsgBox

    Public Sub New()
        MyBase.New("UnableToConnectToCydevikServer", mResManager.GetString("TheServerCouldNotVerifyTheSecurityOfTheMessage"))
    End Sub
End Class
