''' <summary>
''' Tells that the web service could not be reached and shows the exception's message. CydeVik and
''' WebserviceMessageSecurityException are the same dialog with another caption or message.
''' </summary>
Public Class WebServiceConnectionErrorMsgBox
    Protected Shared mResManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        mResManager = oResourceManager
    End Sub

    Public Sub New(ByVal ex As Exception)
        Me.New("UnableToConnectToCydevikServer", ex.Message)
    End Sub

    Protected Sub New(ByVal CaptionKey As String, ByVal Message As String)
        InitializeComponent()
        Text = mResManager.GetString(CaptionKey)
        butClose.Text = mResManager.GetString("Close")
        LblMessage.Text = Message
    End Sub
End Class
