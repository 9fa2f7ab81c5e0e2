' The forms of all parts draw through libgdiplus and fontconfig, which crash when two test
' collections draw at once under Mono: the tests run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the AddGeometry tests share: a catalogue (GeometryData.mdb as the build makes it) and a
''' folder tree of CAD files in a temporary folder, the forms' controls by name, and answers to
''' the modal dialogs the forms open.
''' </summary>
Friend Module AddGeometryUI

    Private oFailure As Exception
    Private oDialogs As New List(Of Form)

    ''' <summary>Points the catalogue at a new temporary folder with this tree and categories;
    ''' returns the folder (its "Lib" holds Pumps\Pump1.ipt, Pumps\Small\Pump2.ipt, Valves\Valve.dwg,
    ''' Valves\Ball.png, its "Lib2" Valves\Other.dwg).</summary>
    Function NewCatalogue(ParamArray Categories() As String) As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "AddGeometry" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GeometryData.mdb"), Path.Combine(sDir, "GeometryData.mdb"))
        HyDrawLibraryManager_Utility.My.MySettings.Default.DataPath = sDir
        For Each sFile As String In {"Lib/Pumps/Pump1.ipt", "Lib/Pumps/Small/Pump2.ipt", "Lib/Valves/Valve.dwg", "Lib2/Valves/Other.dwg"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(sDir, sFile)))
            File.WriteAllText(Path.Combine(sDir, sFile), "CAD")
        Next
        Using oImage As New Bitmap(40, 30)
            Graphics.FromImage(oImage).Clear(Color.Red)
            oImage.Save(Path.Combine(sDir, "Lib/Valves/Ball.png"))
        End Using
        Using oData As New AG.GeometryData()
            For Each sCategory As String In Categories
                oData.InsertCategory(sCategory)
            Next
        End Using
        ResMan()
        Return sDir
    End Function

    Function ResMan() As VestLocalization.ResManager
        Dim oResManager As New VestLocalization.ResManager
        AG.AddGeometryForm.SetResourceManager(oResManager)
        AG.fLinkCADFile.SetResourceManager(oResManager)
        AG.fManageCADFiles.SetResourceManager(oResManager)
        Return oResManager
    End Function

    ''' <summary>The first value of a query on the catalogue.</summary>
    Function Scalar(ByVal Sql As String) As Object
        Using oData As New AG.GeometryData()
            Return New OleDbCommand(Sql, oData.oConn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>A control or tool strip item of a form, by its name.</summary>
    Function F(ByVal oForm As Object, ByVal Name As String) As Object
        Return oForm.GetType().GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(oForm)
    End Function

    ''' <summary>Shows a form without blocking and lets it load.</summary>
    Function Shown(Of T As Form)(ByVal oForm As T) As T
        oForm.Show()
        Application.DoEvents()
        Return oForm
    End Function

    ''' <summary>Runs Act on the next open form of that name or type (a modal dialog) once it shows and
    ''' has loaded (Mono shows a form before its Load, which may run this timer through DoEvents).</summary>
    Sub WhenShown(ByVal Name As String, ByVal Act As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 50}
        Dim IsLoaded As Reflection.PropertyInfo = GetType(Form).GetProperty("IsLoaded", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If oForm.Visible AndAlso IsLoaded.GetValue(oForm) AndAlso (oForm.Name = Name OrElse oForm.GetType().Name = Name) Then
                                            oTimer.Stop()
                                            oDialogs.Add(oForm)
                                            Try
                                                Act(oForm)
                                            Catch ex As Exception
                                                oFailure = ex
                                                oForm.Close()
                                            End Try
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>Clicks the button with this text on the next message box (or CustomMsgBox).</summary>
    Sub Answer(ByVal ButtonText As String, Optional ByVal BoxType As String = "MessageBoxForm")
        WhenShown(BoxType, Sub(oBox) oBox.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = ButtonText).PerformClick())
    End Sub

    ''' <summary>Disposes the dialogs answered (Mono's finalizer of an undisposed dialog with an owner
    ''' lays out its owner from the finalizer thread); throws what went wrong inside one.</summary>
    Sub CheckDialogs()
        Dim ex As Exception = oFailure
        oFailure = Nothing
        oDialogs.ForEach(Sub(oForm) oForm.Dispose())
        oDialogs.Clear()
        If ex IsNot Nothing Then Throw New Exception("In a dialog: " & ex.Message, ex)
    End Sub

End Module
