''' <summary>
''' Orders tags by their text part and then by their number part, so "P-9" comes before "P-10".
''' </summary>
Public Class CustomComparator
    Implements IComparer(Of String)

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
        If IsGreaterInPosition(x, y) Then Return 1
        If IsGreaterInPosition(y, x) Then Return -1
        Return 0
    End Function
End Class
