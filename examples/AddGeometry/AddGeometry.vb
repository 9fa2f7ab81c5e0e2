''' <summary>
''' Does the host's part for the CAD-file catalogue: AddGeometry [/link] [data folder].
''' Without a switch it opens the catalogue manager (fManageCADFiles); with /link it opens the
''' picker (fLinkCADFile) and prints the LinkedDocument it returns. The data folder (holding
''' GeometryData.mdb) defaults to the program's folder.
''' </summary>
Module AddGeometry

    Sub Main(ByVal Args() As String)
        Dim bLink As Boolean = Args.Contains("/link")
        Dim sDataPath As String = Args.FirstOrDefault(Function(a) a <> "/link")
        If sDataPath IsNot Nothing Then HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = sDataPath
        Dim oResManager As New VestLocalization.ResManager
        Application.EnableVisualStyles()
        If bLink Then
            fLinkCADFile.SetResourceManager(oResManager)
            Dim oLink As New fLinkCADFile
            If oLink.ShowDialog() = DialogResult.OK Then
                Console.WriteLine("FileName={0}" & vbLf & "Description={1}" & vbLf & "FolderPath={2}", oLink.SelectedCADFile.FileName, oLink.SelectedCADFile.Description, oLink.SelectedCADFile.FolderPath)
            End If
        Else
            fManageCADFiles.SetResourceManager(oResManager)
            Application.Run(New fManageCADFiles)
        End If
    End Sub

End Module
