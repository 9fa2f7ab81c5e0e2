''' <summary>The rules of the catalogue (GeometryData) the jobs rest on.</summary>
Public Class GeometryDataTest

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own fresh catalogue with
    ''' these two categories.
    ''' </summary>
    Private sDir As String = NewCatalogue("Pumps", "Valves")

    ''' <summary>
    ''' Convert accepts whatever integer type the count comes back as.
    ''' </summary>
    Private Function Count(ByVal Sql As String) As Long
        Return Convert.ToInt64(Scalar(Sql))
    End Function

    <Fact>
    Public Sub InsertsUpdatesAndDeletesFilesWithTheirFolders()
        Using oData As New AG.GeometryData()
            Assert.False(oData.isGeometryExists("Pump1.ipt"))
            ' Arguments run file, category, root, subfolder; both files share root C:\Lib and
            ' subfolder Pumps, so they make one SubFolders row.
            Assert.True(oData.InsertGeometry("Pump1.ipt", "Pumps", "C:\Lib", "Pumps", False))
            Assert.True(oData.InsertGeometry("Pump2.ipt", "Pumps", "C:\Lib", "Pumps", False))
            Assert.True(oData.isGeometryExists("Pump1.ipt"))
            Assert.Equal(1L, Count("Select Count(*) From SubFolders"))
            Assert.False(oData.isWebFolder("C:\Lib"))
            ' renamed and moved to another folder of another root, with another category
            Assert.True(oData.UpdateGeometry("Pump2.ipt", "Pump3.ipt", "Valves", "Valves", "D:\Lib", False))
            Assert.False(oData.isGeometryExists("Pump2.ipt"))
            Assert.Equal("D:\Lib", oData.GetRootPath("Pump3.ipt"))
            Assert.True(oData.isCategoryInUse("Valves"))
            ' After this no file is left in C:\Lib\Pumps or in category Pumps.
            Assert.True(oData.DeleteGeometry("Pump1.ipt"))
            Assert.False(oData.isGeometryExists("Pump1.ipt"))
            ' clean-up drops the folder and root no file uses any more
            oData.CleanRootFolders()
            ' Scalar reads the first row only; the count below proves it is the only one.
            Assert.Equal("D:\Lib", Scalar("Select FolderPath From FolderPath"))
            Assert.Equal("Valves", Scalar("Select FolderName From SubFolders"))
            Assert.Equal(1L, Count("Select Count(*) From FolderPath"))
            Dim sRoot As String = Nothing
            ' Looks the root up by its ID, and the path comes back through the ByRef argument.
            Assert.True(oData.GetFolderPathByFolderID(oData.GetFolderPathID("D:\Lib"), sRoot))
            Assert.Equal("D:\Lib", sRoot)
            Assert.False(oData.isCategoryInUse("Pumps"))
        End Using
    End Sub

    <Fact>
    Public Sub MergesEachSubFolderOfARootOnce()
        Using oData As New AG.GeometryData()
            oData.InsertGeometry("A.ipt", "Pumps", "C:\Old", "A", False)
            oData.InsertGeometry("B.ipt", "Pumps", "C:\Old", "B", False)
            oData.InsertGeometry("B2.ipt", "Pumps", "C:\New", "B", False)
            ' C:\New already has B, so the merge moves A's subfolder over and puts both B files
            ' under one B row.
            oData.ChangeRootFolder("C:\Old", "C:\New")
            oData.DeleteFolder("C:\Old")
        End Using
        Assert.Equal(2L, Count("Select Count(*) From SubFolders s, FolderPath p Where s.FolderID = p.ID And FolderPath = 'C:\New'"))
        Assert.Equal(2L, Count("Select Count(*) From CADFiles c, SubFolders s Where c.SubFolderID = s.SubFolderID And FolderName = 'B'"))
        Assert.Equal(1L, Count("Select Count(*) From SubFolders Where FolderName = 'B'"))
    End Sub

    <Fact>
    Public Sub KeepsNamesWithQuotes()
        Using oData As New AG.GeometryData()
            Assert.True(oData.InsertCategory("Men's"))
            Assert.True(oData.isCategoryExists("Men's"))
            ' Apostrophes in the file, category and root names must survive the catalogue's SQL.
            Assert.True(oData.InsertGeometry("O'Ring.ipt", "Men's", "C:\Bob's", "Rings", False))
            Assert.True(oData.isGeometryExists("O'Ring.ipt"))
            Assert.Equal("C:\Bob's", oData.GetRootPath("O'Ring.ipt"))
            Assert.True(oData.isCategoryInUse("Men's"))
        End Using
    End Sub

    <Fact>
    Public Sub LinksAComponentToSeveralFiles()
        Using oData As New AG.GeometryData()
            oData.InsertGeometry("A.ipt", "Pumps", "C:\Lib", "A", False)
            oData.InsertGeometry("B.ipt", "Pumps", "C:\Lib", "A", False)
            ' A.ipt is linked twice, and each call still succeeds.
            For Each sFile As String In {"A.ipt", "B.ipt", "A.ipt"}
                Assert.True(oData.InsertLinkData(sFile, 7))
            Next
        End Using
        ' group_concat over the join would list A.ipt twice if the repeated link had made a second
        ' row.
        Assert.Equal("A.ipt,B.ipt", Scalar("Select group_concat(FileName) From (Select FileName From CADFiles c, ComponentCADFile l Where c.ID = l.FileID And CompID = 7 Order By FileName)"))
    End Sub

End Class
