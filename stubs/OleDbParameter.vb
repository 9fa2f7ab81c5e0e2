' Stands in for System.Data.OleDb.OleDbParameter and OleDbParameterCollection: values for the "?" markers of an
' OleDbCommand, taken in order (see OleDbCommand).
Public Class OleDbParameter
    Public Property ParameterName As String
    Public Property OleDbType As OleDbType
    Public Property Value As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal value As Object)
        ParameterName = name
        Me.Value = value
    End Sub

    Public Sub New(ByVal name As String, ByVal dataType As OleDbType)
        ParameterName = name
        OleDbType = dataType
    End Sub
End Class

Public Class OleDbParameterCollection
    Inherits ObjectModel.Collection(Of OleDbParameter)

    Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
        MyBase.Add(value)
        Return value
    End Function

    Public Overloads Function Add(ByVal name As String, ByVal dataType As OleDbType) As OleDbParameter
        Return Add(New OleDbParameter(name, dataType))
    End Function

    Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
        Return Add(New OleDbParameter(name, value))
    End Function
End Class

' The OLE DB types of System.Data.OleDb.OleDbType (SQLite takes the value as it is).
Public Enum OleDbType
    Empty = 0
    SmallInt = 2
    [Integer] = 3
    [Single] = 4
    [Double] = 5
    Currency = 6
    [Date] = 7
    [Boolean] = 11
    BigInt = 20
    [Char] = 129
    WChar = 130
    DBDate = 133
    DBTimeStamp = 135
    VarChar = 200
    LongVarChar = 201
    VarWChar = 202
    LongVarWChar = 203
End Enum
