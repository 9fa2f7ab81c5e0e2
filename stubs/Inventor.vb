' Stands in for Autodesk Inventor Apprentice (Inventor.ApprenticeServerComponent, Inventor.IPictureDisp): the CAD
' system is not here, so Open fails as it does where Apprentice is not installed, and callers fall back to the shell
' thumbnail.
Namespace Inventor

    Public Class ApprenticeServerComponent
        Public Function Open(ByVal FullDocumentName As String) As Object
            Throw New Runtime.InteropServices.COMException("Autodesk Inventor Apprentice is not installed.")
        End Function

        Public Sub Close()
        End Sub
    End Class

    Public Interface IPictureDisp
    End Interface
End Namespace
