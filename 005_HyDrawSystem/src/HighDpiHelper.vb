''' <summary>
''' Scales the images of a control's buttons to the screen's DPI.
''' </summary>
Public Class HighDpiHelper

    ''' <summary>
    ''' Each button image of the control's children is stretched by DPI / 96. At 96 dpi nothing
    ''' changes.
    ''' </summary>
    Public Shared Sub AdjustControlImagesDpiScale(ByVal oControl As Control)
        Using g As Graphics = oControl.CreateGraphics()
            If g.DpiX <> 96 Then ScaleImages(oControl.Controls, g.DpiX / 96)
        End Using
    End Sub

    Private Shared Sub ScaleImages(ByVal Controls As Control.ControlCollection, ByVal dScale As Double)
        For Each oChild As Control In Controls
            Dim oButton = TryCast(oChild, ButtonBase)
            If oButton IsNot Nothing AndAlso oButton.Image IsNot Nothing Then
                oButton.Image = New Bitmap(oButton.Image, CInt(oButton.Image.Width * dScale), CInt(oButton.Image.Height * dScale))
            End If
            ScaleImages(oChild.Controls, dScale)
        Next
    End Sub
End Class
