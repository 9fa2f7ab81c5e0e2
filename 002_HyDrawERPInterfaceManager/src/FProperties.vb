Imports VestLocalization

''' <summary>
''' Lists the HyDraw properties by display name; the chosen one's internal name and display name
''' are read after OK.
''' </summary>
Public Class FProperties
    Private Shared resManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Text)
    End Sub

    Private Sub FProperties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using oComponentData As New HyDrawDataManger.ComponentData("", Nothing, 0)
            LstProperties.DataSource = oComponentData.GetProperties()
        End Using
        LstProperties.DisplayMember = "DisplayName"
        LstProperties.ValueMember = "InternalName"
    End Sub

    ''' <summary>Internal name of the chosen property; Nothing when none is chosen.</summary>
    Public Function selectedProperty() As String
        If LstProperties.SelectedIndex < 0 Then Return Nothing
        Return LstProperties.SelectedValue
    End Function

    Public Function SelectedDisplayName() As String
        Return LstProperties.Text
    End Function
End Class
