''' <summary>
''' Start of the program: runs the interface manager as its window.
''' </summary>
Module MERPInterfaceManager
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ERPInterfaceManager())
    End Sub
End Module
