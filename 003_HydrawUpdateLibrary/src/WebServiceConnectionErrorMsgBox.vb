Public Class WebServiceConnectionErrorMsgBox
    Private Shared mResManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        mResManager = oResourceManager
    End Sub

    Public Sub New(ByVal ex As Exception)
        InitializeComponent()
        Text = mResManager.GetString("UnableToConnectToCydevikServer")
        butClose.Text = mResManager.GetString("Close")
        LblMessage.Text = ex.Message
    End Sub
End Class
