' Holds project-wide shared state (a late-bound parent window and application object), a Win32
' SetParent import and a list of temperature unit spellings. Its helpers order tag-like strings
' such as "P10" and "P9" by their text and numeric parts rather than character by character.
' SplitToTextAndNumberPart splits a trimmed string into a leading number and the rest, or into
' leading text and a trailing number. IsGreaterInPosition and IsGreaterInPosition_N call it on
' both strings and compare the parts, falling back to an upper-cased whole-string comparison when
' only one of them starts with a number. The module's own IsNumeric, built on Integer and Double
' TryParse, is what all of these calls use.
Option Explicit On

Module PublicModule
    Public ParentWindow As Object

    Public oApp As Object

    ''' <summary>
    ''' Win32 SetParent from user32 makes the first window handle a child of the second; both
    ''' handles are declared as 32-bit Integer.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

    ''' <summary>
    ''' Temperature unit spellings in lower case, with variants using two different degree-like
    ''' characters, plus the single-character Celsius and Fahrenheit symbols.
    ''' </summary>
    Public TempUnits As String() = {"°c", "॰c", "°f", "॰f", "॰r", "°r", "k", "℃", "℉"}

    ''' <summary>
    ''' Returns True when StringToComapre should sort after StringComapreWith. If both start with a
    ''' number, the numbers are compared as Double first, so "10A" against "9B" gives True. If both
    ''' start with text, the text parts are compared first and then the trailing numbers, so "P10"
    ''' against "P9" gives True even though the plain strings would give False.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim FirstPart1 As String = String.Empty
        Dim SecondPart1 As String = String.Empty
        Dim FirstPart2 As String = String.Empty
        Dim SecondPart2 As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, FirstPart1, SecondPart1)
        SplitToTextAndNumberPart(StringComapreWith, FirstPart2, SecondPart2)
        If IsNumeric(FirstPart1) And IsNumeric(FirstPart2) Then
            If CDbl(FirstPart1) > CDbl(FirstPart2) Then
                Return True
            ElseIf CDbl(FirstPart1) < CDbl(FirstPart2) Then
                Return False
            ElseIf CDbl(FirstPart1) = CDbl(FirstPart2) Then
                ' Equal numbers fall back to the upper-cased remainders; equal remainders give
                ' False, so identical tags never count as greater.
                If UCase(SecondPart1) > UCase(SecondPart2) Then
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf Not IsNumeric(FirstPart1) And Not IsNumeric(FirstPart2) Then
            If UCase(FirstPart1) > UCase(FirstPart2) Then
                Return True
            ElseIf UCase(FirstPart1) < UCase(FirstPart2) Then
                Return False
            ElseIf UCase(FirstPart1) = UCase(FirstPart2) Then
                ' Trailing numbers are compared by absolute value because the split keeps a
                ' leading minus: "P-10" splits into "P" and "-10", so "P-10" against "P10" ties
                ' and returns False.
                If IsNumeric(SecondPart1) And IsNumeric(SecondPart2) Then
                    If Math.Abs(CDbl(SecondPart1)) > Math.Abs(CDbl(SecondPart2)) Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf UCase(SecondPart1) > UCase(SecondPart2) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            ' Reached when only one string starts with a number; the whole strings are compared
            ' upper-cased, so "10A" against "P1" gives False because '1' sorts before 'P'.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Sorts the two strings with CustomComparator and returns True when StringToComapre does not
    ''' come first. Equal strings always return False, since the first element then equals
    ''' StringToComapre whichever way they were ordered.
    ''' </summary>
    Public Function IsGreaterInPosition_Component(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean

        Dim arrStr As String()
        Dim flag As Boolean = False
        arrStr = New String() {StringToComapre, StringComapreWith}
        Array.Sort(arrStr, New CustomComparator())
        If arrStr(0) = StringToComapre Then
            flag = False
        Else
            flag = True
        End If
        Return flag

    End Function
    ''' <summary>
    ''' Orders tags the same way as IsGreaterInPosition, with two differences: a leading dot is
    ''' dropped from each remainder, and when both starts are numeric, remainders that are both
    ''' numbers are compared by absolute value.
    ''' </summary>
    Public Function IsGreaterInPosition_N(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim FirstPart1 As String = String.Empty
        Dim SecondPart1 As String = String.Empty
        Dim FirstPart2 As String = String.Empty
        Dim SecondPart2 As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, FirstPart1, SecondPart1)
        SplitToTextAndNumberPart(StringComapreWith, FirstPart2, SecondPart2)
        ' Empty remainders are skipped because indexing character 0 of an empty string would
        ' throw.
        If SecondPart1 <> "" Then
            If SecondPart1.Trim()(0) = "." Then
                SecondPart1 = SecondPart1.Substring(1)
            End If
        End If

        If SecondPart2 <> "" Then
            If SecondPart2.Trim()(0) = "." Then
                SecondPart2 = SecondPart2.Substring(1)
            End If
        End If

        If IsNumeric(FirstPart1) And IsNumeric(FirstPart2) Then
            If CDbl(FirstPart1) > CDbl(FirstPart2) Then
                Return True
            ElseIf CDbl(FirstPart1) < CDbl(FirstPart2) Then
                Return False
            ElseIf CDbl(FirstPart1) = CDbl(FirstPart2) Then
                If IsNumeric(SecondPart1) And IsNumeric(SecondPart2) Then
                    If Math.Abs(CDbl(SecondPart1)) > Math.Abs(CDbl(SecondPart2)) Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf UCase(SecondPart1) > UCase(SecondPart2) Then
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf Not IsNumeric(FirstPart1) And Not IsNumeric(FirstPart2) Then
            If UCase(FirstPart1) > UCase(FirstPart2) Then
                Return True
            ElseIf UCase(FirstPart1) < UCase(FirstPart2) Then
                Return False
            ElseIf UCase(FirstPart1) = UCase(FirstPart2) Then

                ' Unlike IsGreaterInPosition, a tie in absolute value does not return False
                ' directly but goes on to the character comparison below.
                If IsNumeric(SecondPart1) And IsNumeric(SecondPart2) Then
                    If Math.Abs(CDbl(SecondPart1)) > Math.Abs(CDbl(SecondPart2)) Then
                        Return True
                    ElseIf Math.Abs(CDbl(SecondPart1)) < Math.Abs(CDbl(SecondPart2)) Then
                        Return False
                    Else
                        'If both tags are same then compare the alphabets.
                        Dim s1, s2 As String
                        s1 = StringToComapre
                        s2 = StringComapreWith
                        Dim arr1() As Char = s1.ToCharArray()
                        Dim arr2() As Char = s2.ToCharArray()
                        ' Reached when text and magnitude tie, e.g. "P-10" against "P10". The
                        ' third character of each original tag decides ('1' against '0' returns
                        ' True); a tag shorter than that is compared whole.
                        If arr1.Length < 3 Or arr2.Length < 3 Then
                            Return UCase(s1) > UCase(s2)
                        ElseIf IsNumeric(arr1(2)) And IsNumeric(arr2(2)) Then
                            If Math.Abs(CDbl(arr1(2).ToString())) > Math.Abs(CDbl(arr2(2).ToString())) Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            If UCase(arr1(2)) > UCase(arr2(2)) Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If

                ElseIf UCase(SecondPart1) > UCase(SecondPart2) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            ' A numeric-first tag against a text-first tag is compared whole, as in
            ' IsGreaterInPosition.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' One-based counterpart of SplitToTextAndNumberPart built on Left and Right. Its
    ''' numeric-suffix loop does not stop early but keeps overwriting, which still ends on the
    ''' longest numeric suffix. A string with no number at either end gives its first character and
    ''' its second character only, so "ABC" gives "A" and "B".
    ''' </summary>
    Public Sub SplitToTextAndNumberPart_New(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim iCount As Integer
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim StrLen As Integer
        StrLen = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
            Exit Sub
        ElseIf IsNumeric(Left(TextToSplit, 1)) Then
            For iCount = 1 To StrLen
                If IsNumeric(Left(TextToSplit, iCount)) Then
                    FirstPart = Left(TextToSplit, iCount)
                    SecondPart = Right(TextToSplit, StrLen - iCount)
                End If
            Next
        ElseIf IsNumeric(Right(TextToSplit, 1)) Then
            For iCount = 1 To StrLen
                If IsNumeric(Right(TextToSplit, iCount)) Then
                    SecondPart = Right(TextToSplit, iCount)
                    FirstPart = Left(TextToSplit, StrLen - iCount)
                End If
            Next
        Else
            'If Both tag number and service name are same then compare the alphabets.
            Dim s1 As String
            s1 = TextToSplit
            Dim arr1() As Char = s1.ToCharArray()
            FirstPart = Left(TextToSplit, 1)
            If StrLen > 1 Then
                SecondPart = arr1(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both outputs stay empty for empty input, and a wholly numeric string goes entirely into
    ''' FirstPart.
    ''' </summary>
    Public Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim iCount As Long

        FirstPart = String.Empty
        SecondPart = String.Empty

        TextToSplit = TextToSplit.Trim

        If TextToSplit = String.Empty Then
            Exit Sub
        End If

        Dim StrLen As Long
        StrLen = TextToSplit.Length
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
            Exit Sub
        ElseIf IsNumeric(TextToSplit.Substring(0, 1)) Then
            For iCount = 0 To StrLen - 1
                If IsNumeric(TextToSplit.Substring(0, iCount)) Then
                    FirstPart = TextToSplit.Substring(0, iCount)
                    SecondPart = TextToSplit.Substring(iCount, TextToSplit.Length - iCount)
                End If
            Next
        ElseIf IsNumeric(TextToSplit.Substring(TextToSplit.Length - 1, 1)) Then
            For iCount = 0 To StrLen - 1
                If IsNumeric(TextToSplit.Substring(iCount, TextToSplit.Length - iCount)) Then
                    SecondPart = TextToSplit.Substring(iCount, TextToSplit.Length - iCount)
                    FirstPart = TextToSplit.Substring(0, iCount)
                    Exit Sub
                End If
            Next
        Else
            ' With no number at either end, the whole text is the text part and SecondPart stays
            ' empty, so "A1B" stays "A1B".
            FirstPart = TextToSplit
        End If
    End Sub

    ''' <summary>
    ''' Takes precedence over the Visual Basic runtime IsNumeric for every call in this module. It
    ''' tries Integer.TryParse and then Double.TryParse, so "12" and "-3" are numeric while an empty
    ''' string or Nothing is not. If an exception occurs, the empty Catch lets the function end and
    ''' return its default, False.
    ''' </summary>
    Public Function IsNumeric(ByVal Val As String) As Boolean

        Try 'try to cast the value
            Dim Result As Object = Nothing

            'First try converting to Integer
            If Integer.TryParse(Val, Result) Then Return True

            'Then try converting to Double
            If Double.TryParse(Val, Result) Then Return True

            'If NOTHING worked, then it is not a number
            Return False
        Catch ex As Exception
            'some other error occured
        End Try

    End Function

End Module
