''' <summary>
''' The host's part for the update-library part:
'''   UpdateLibrary.exe                                      opens the update-library window
'''   UpdateLibrary.exe -assign ApplicationID Type1 Type2 ...  maps the missing component types and prints their IDs
'''   UpdateLibrary.exe -exception Kind [Message]            shows the dialog for a service exception
''' Kind is EndpointNotFound, Protocol, Communication, MessageSecurity, Timeout or any other word.
''' </summary>
Module MUpdateLibrary

    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        If args.Length >= 2 AndAlso args(0) = "-assign" Then
            Dim missingCompTypes As New Collection
            For i As Integer = 2 To args.Length - 1
                missingCompTypes.Add(args(i))
            Next
            Dim AssignedCompTypes As New Collection
            AssignComponentType.SetResourceManager(New ResManager)
            If New AssignComponentType(CInt(args(1))).AssignComponentTypes(AssignedCompTypes, CInt(args(1)), missingCompTypes) Then
                For Each sName As String In missingCompTypes
                    Console.WriteLine(sName & " = " & AssignedCompTypes(sName).ToString)
                Next
            Else
                Console.WriteLine("Cancelled")
            End If
        ElseIf args.Length >= 2 AndAlso args(0) = "-exception" Then
            Dim sMessage As String = If(args.Length > 2, args(2), "The service at http://localhost/HyDrawService did not answer.")
            Dim ex As Exception
            Select Case args(1)
                Case "EndpointNotFound" : ex = New EndpointNotFoundException(sMessage)
                Case "Protocol" : ex = New ProtocolException(sMessage)
                Case "Communication" : ex = New CommunicationException(sMessage)
                Case "MessageSecurity" : ex = New MessageSecurityException(sMessage)
                Case "Timeout" : ex = New TimeoutException(sMessage)
                Case Else : ex = New Exception(sMessage)
            End Select
            Console.WriteLine("ProcessServiceException: " & New HyDrawException().ProcessServiceException(ex).ToString)
        Else
            Application.Run(New UpdateLibrary)
        End If
    End Sub

End Module
