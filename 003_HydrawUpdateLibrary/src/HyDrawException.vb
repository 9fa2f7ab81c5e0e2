' Shows the user a dialog chosen from the exception's runtime type name, then reports whether that
' type was a message security failure. One shared ResManager supplies the localized text to every
' dialog, and each dialog class receives it through its shared setter before an instance is built.
Imports VestLocalization
Imports System.ServiceModel
Imports System.Net.Sockets

Public Class HyDrawException

    Dim oresManager As New ResManager
    Dim msgboxCaption As String = "SupportSite.example"

    Public Function ProcessServiceException(ByVal Ex As Exception) As Boolean

        ' Matching uses the short type name exactly, so a subclass of a listed exception falls to
        ' Case Else unless its own name is listed.
        Select Case (Ex.GetType().Name)
            Case "EndpointNotFoundException"
                WebServiceConnectionErrorMsgBox.SetResourceManager(oresManager)
                Dim ErrorMsgBox As New WebServiceConnectionErrorMsgBox(Ex)
                ErrorMsgBox.ShowDialog()
            Case "ProtocolException"
                WebServiceConnectionErrorMsgBox.SetResourceManager(oresManager)
                Dim ErrorMsgBox As New WebServiceConnectionErrorMsgBox(Ex)
                ErrorMsgBox.ShowDialog()
            Case "CommunicationException"
                WebServiceConnectionErrorMsgBox.SetResourceManager(oresManager)
                Dim ErrorMsgBox As New WebServiceConnectionErrorMsgBox(Ex)
                ErrorMsgBox.ShowDialog()
            Case "MessageSecurityException"
                WebserviceMessageSecurityException.SetResourceManager(oresManager)
                Dim ErrorMsgBox As New WebserviceMessageSecurityException
                ErrorMsgBox.ShowDialog()
                ' This is the only branch that returns True; every other case falls through to the
                ' final Return False.
                Return True
            Case "TimeoutException"
                ' Timeouts use a plain message box that joins two localized strings with a line
                ' break rather than a custom dialog.
                MsgBox(oresManager.GetString("UnableToConnectToCydevikServer") + System.Environment.NewLine + " " + oresManager.GetString("ConnectionTimeout"), MsgBoxStyle.OkOnly, msgboxCaption)
            Case Else
                ' Any unlisted exception type ends up here.
                CydeVik.SetResourceManager(oresManager)
                Dim ErrorMsgBox As New CydeVik(Ex)
                ErrorMsgBox.ShowDialog()
        End Select
        Return False
    End Function

End Class
