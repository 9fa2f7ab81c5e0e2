' Declares shared enumerations: a show/hide display flag, plus unit-system and item-kind codes
' nested in Utilities.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports VestLocalization

Public Enum DisplayState
    Show = 1
    ''' <summary>
    ''' Hide is zero, so an unassigned DisplayState defaults to Hide.
    ''' </summary>
    Hide = 0
End Enum

Public Class Utilities

#Region "Enums"

    Public Enum EnumUnitType
        kMetric = 0
        kImperial = 1
    End Enum

    Public Enum EnumItemType
        kComponent = 1
        kExternalPort = 2
        kConnection = 3
    End Enum

#End Region

End Class
