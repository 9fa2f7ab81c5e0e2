Imports System
Imports System.Collections
Imports System.Windows
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

''' <summary>
''' This class is an implementation of the 'IComparer' interface.
''' </summary>
Public Class ListViewColumnSorter
   Implements IComparer

   ''' <summary>
   ''' Specifies the column to be sorted
   ''' </summary>
   Private ColumnToSort As Integer
   ''' <summary>
   ''' Specifies the order in which to sort (i.e. 'Ascending').
   ''' </summary>
   Private OrderOfSort As SortOrder
   ''' <summary>
   ''' Case insensitive comparer object
   ''' </summary>
   Private ObjectCompare As CaseInsensitiveComparer

   ''' <summary>
   ''' Class constructor.  Initializes various elements
   ''' </summary>
   Public Sub New()
      ' Initialize the column to '0'.
      ColumnToSort = 0

      ' Initialize the sort order to 'none'.
      OrderOfSort = SortOrder.None

      ' Initialize the CaseInsensitiveComparer object.
      ObjectCompare = New CaseInsensitiveComparer()
   End Sub

   ''' <summary>
   ''' This method is inherited from the IComparer interface.  It compares the two objects passed using a case insensitive comparison.
   ''' </summary>
   ''' <param name="x">First object to be compared.</param>
   ''' <param name="y">Second object to be compared.</param>
   ''' <returns>The result of the comparison.  "0" if equal, negative if 'x' is less than 'y' and positive if 'x' is greater than 'y'.</returns>
   Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
      Dim compareResult As Integer
      Dim listviewX As ListViewItem
      Dim listviewY As ListViewItem

      ' Cast the objects to be compared to ListViewItem objects.
      listviewX = CType(x, ListViewItem)
      ' CType throws InvalidCastException outside the Try if the list holds anything other than a
      ' ListViewItem.
      listviewY = CType(y, ListViewItem)

      Try
         Dim dxeValue, dyeValue As Date

         ' Only column 1 is ordered as dates, and only when both cells parse. Otherwise
         ' "10/1/2020" would sort before "9/1/2020" as text.
         If ColumnToSort = 1 AndAlso DateTime.TryParse(listviewX.SubItems(ColumnToSort).Text, dxeValue) AndAlso DateTime.TryParse(listviewY.SubItems(ColumnToSort).Text, dyeValue) Then
            compareResult = ObjectCompare.Compare(dxeValue, dyeValue)
         Else
            ' Text is compared case-insensitively using the current culture.
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
         End If


         ' Calculate correct return value based on object comparison
         If OrderOfSort = SortOrder.Ascending Then
            ' Ascending sort is selected, -> use comparison result.
            Return compareResult
         ElseIf OrderOfSort = SortOrder.Descending Then
            ' Descending sort is selected, -> negate comparison result.
            Return (-compareResult)
         Else
            ' Return '0' to indicate they are equal.
            Return 0
         End If
      Catch ex As Exception

      End Try

   End Function


   ''' <summary>
   ''' Gets or sets the number of the column to which to apply the sorting operation (Defaults to '0') .
   ''' </summary>
   Public Property SortColumn() As Integer
      Set(ByVal Value As Integer)
         ' This must be a subitem index that exists for every item. Setting it to 1 turns on date
         ' ordering.
         ColumnToSort = Value
      End Set
      Get
         Return ColumnToSort
      End Get
   End Property

   ''' <summary>
   ''' Gets or sets the order of sorting to apply (for example, 'Ascending' or 'Descending').
   ''' </summary>
   Public Property Order() As SortOrder
      Set(ByVal Value As SortOrder)
         ' The owner sets this before calling Sort. With None, every pair compares equal.
         OrderOfSort = Value
      End Set
      Get
         Return OrderOfSort
      End Get
   End Property

End Class
