''' <summary>
''' Holds a list of drawing symbols as seven parallel ArrayLists, where position i in each list
''' describes the same symbol: its name, path, description, library name, image height, width and
''' display order. The indexed properties read or insert one field at a time, so callers build an
''' entry by setting each field at the same index. Count follows only the drawing-name list, so the
''' other lists are expected to grow in step with it. SortBySize reorders every list together, so an
''' index still points at one consistent symbol after sorting.
''' </summary>
Public Class CSymbolList
    Private mvarDrawingName As New ArrayList
    Private mvarDrawingPath As New ArrayList
    Private mvarDescription As New ArrayList
    Private mvarLibraryName As New ArrayList
    Private mvarImageHeight As New ArrayList
    Private mvarImageWidth As New ArrayList
    Private mvarImageDispOrder As New ArrayList
    ''' <summary>
    ''' Being the Default property, obj(i) reads or inserts a library name without naming the
    ''' property.
    ''' </summary>
    Default Public Property LibraryName(ByVal index As Integer) As String
        Get
            LibraryName = Me.mvarLibraryName(index)
        End Get
        Set(ByVal value As String)
            ' Every setter in this class calls Insert instead of replacing the item, so setting
            ' index i pushes the old item at i and all later ones back by one. For example,
            ' setting index 0 on a list of two items gives three items. To append, pass the
            ' current Count. An index above Count makes Insert throw.
            Me.mvarLibraryName.Insert(index, value)

        End Set
    End Property
    Property DrawingName(ByVal index As Integer) As String
        Get
            ' The getters return the stored ArrayList element, which is converted implicitly to
            ' the property type. An index outside the list throws.
            DrawingName = Me.mvarDrawingName(index)
        End Get
        Set(ByVal Value As String)
            Me.mvarDrawingName.Insert(index, Value)
        End Set
    End Property
    Property DisplayOrder(ByVal index As Integer) As Integer
        Get
            DisplayOrder = Me.mvarImageDispOrder(index)
        End Get
        Set(ByVal Value As Integer)
            Me.mvarImageDispOrder.Insert(index, Value)
        End Set
    End Property
    Property DrawingPath(ByVal index As Integer) As String
        Get
            DrawingPath = Me.mvarDrawingPath(index)
        End Get
        Set(ByVal Value As String)
            Me.mvarDrawingPath.Insert(index, Value)
        End Set
    End Property
    Property ImageHeight(ByVal index As Integer) As Double
        Get
            ImageHeight = Me.mvarImageHeight(index)
        End Get
        Set(ByVal Value As Double)
            Me.mvarImageHeight.Insert(index, Value)
        End Set
    End Property
    Property ImageWidth(ByVal index As Integer) As Double
        Get
            ImageWidth = Me.mvarImageWidth(index)
        End Get
        Set(ByVal Value As Double)
            Me.mvarImageWidth.Insert(index, Value)
        End Set
    End Property
    Property Description(ByVal index As Integer) As String
        Get
            Description = Me.mvarDescription(index)
        End Get
        Set(ByVal Value As String)
            Me.mvarDescription.Insert(index, Value)
        End Set
    End Property


    Public ReadOnly Property Count() As Integer
        Get
            ' Only the drawing-name list is counted, so entries that exist only in the other lists
            ' do not add to Count.
            Count = Me.mvarDrawingName.Count
        End Get
    End Property
    ''' <summary>
    ''' Sorts in place, ascending by image height, with ties broken by ascending width. Display
    ''' order is carried along with each symbol but not used as a key.
    ''' </summary>
    Public Sub SortBySize()

        If mvarDrawingName.Count = 0 Then Exit Sub

        Dim i As Short
        Dim j As Short

        ' Exchange sort: for each slot i, any later j that ranks lower is swapped into i, so slot
        ' i ends with the smallest remaining entry. For heights 3, 1, 2, pass i=0 swaps in 1,
        ' giving 1, 3, 2. Pass i=1 then swaps in 2, giving 1, 2, 3.
        For i = 0 To mvarDrawingName.Count - 1

            For j = i + 1 To mvarDrawingName.Count - 1
                ' A strictly smaller height wins; equal heights fall to the width test below.
                ' Equal height and width leave the two entries in place.
                If mvarImageHeight(j) < mvarImageHeight(i) Then
                    Dim name As String = mvarDrawingName(i)
                    Dim path As String = mvarDrawingPath(i)
                    Dim order As Integer = mvarImageDispOrder(i)
                    Dim height As Double = mvarImageHeight(i)
                    Dim width As Double = mvarImageWidth(i)


                    mvarDrawingName(i) = mvarDrawingName(j)
                    mvarDrawingPath(i) = mvarDrawingPath(j)
                    mvarImageWidth(i) = mvarImageWidth(j)
                    mvarImageDispOrder(i) = mvarImageDispOrder(j)
                    mvarImageHeight(i) = mvarImageHeight(j)

                    mvarDrawingName(j) = name
                    mvarDrawingPath(j) = path
                    mvarImageHeight(j) = height
                    mvarImageWidth(j) = width
                    mvarImageDispOrder(j) = order

                    ' The description and library-name lists may be left empty; they are reordered
                    ' only when they hold items.
                    If mvarDescription.Count > 0 Then
                        Dim Description As String = mvarDescription(i)
                        mvarDescription(i) = mvarDescription(j)
                        mvarDescription(j) = Description
                    End If

                    If mvarLibraryName.Count > 0 Then
                        Dim LibraryName As String = mvarLibraryName(i)
                        mvarLibraryName(i) = mvarLibraryName(j)
                        mvarLibraryName(j) = LibraryName
                    End If


                ElseIf mvarImageHeight(j) = mvarImageHeight(i) And mvarImageWidth(j) < mvarImageWidth(i) Then
                    ' Same swap as above, taken when heights are equal and j is narrower. For
                    ' example, height 2 with width 5 at i and height 2 with width 4 at j changes
                    ' places, putting width 4 first.
                    Dim name As String = mvarDrawingName(i)
                    Dim path As String = mvarDrawingPath(i)
                    Dim order As Integer = mvarImageDispOrder(i)
                    Dim height As Double = mvarImageHeight(i)
                    Dim width As Double = mvarImageWidth(i)


                    mvarDrawingName(i) = mvarDrawingName(j)
                    mvarDrawingPath(i) = mvarDrawingPath(j)
                    mvarImageWidth(i) = mvarImageWidth(j)
                    mvarImageDispOrder(i) = mvarImageDispOrder(j)
                    mvarImageHeight(i) = mvarImageHeight(j)

                    mvarDrawingName(j) = name
                    mvarDrawingPath(j) = path
                    mvarImageHeight(j) = height
                    mvarImageWidth(j) = width
                    mvarImageDispOrder(j) = order

                    If mvarDescription.Count > 0 Then
                        Dim Description As String = mvarDescription(i)
                        mvarDescription(i) = mvarDescription(j)
                        mvarDescription(j) = Description
                    End If

                    If mvarLibraryName.Count > 0 Then
                        Dim LibraryName As String = mvarLibraryName(i)
                        mvarLibraryName(i) = mvarLibraryName(j)
                        mvarLibraryName(j) = LibraryName
                    End If


                End If
            Next
        Next

    End Sub
End Class
