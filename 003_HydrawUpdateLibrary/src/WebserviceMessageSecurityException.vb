Public Class WebserviceMessageSecurityException
    Private Shared mResManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        mResManager = oResourceManager
    End Sub

    Public Sub New()
        InitializeComponent()
        Text = mResManager.GetString("UnableToConnectToCydevikServer")
        butClose.Text = mResManager.GetString("Close")
        LblMessage.Text = mResManager.GetString("TheServerCouldNotVerifyTheSecurityOfTheMessage")
    End Sub
End Class
