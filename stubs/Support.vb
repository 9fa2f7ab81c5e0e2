' Stands in for Microsoft.VisualBasic.Compatibility.VB6.Support (Microsoft.VisualBasic.Compatibility.dll, not in Mono):
' only IPictureDispToImage, for a picture that is already an Image (nothing else makes one here).
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        Public Function IPictureDispToImage(ByVal pict As Object) As Drawing.Image
            Return TryCast(pict, Drawing.Image)
        End Function
    End Module
End Namespace
