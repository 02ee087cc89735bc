Imports System.Collections.Generic
Imports System.ComponentModel

''' <summary>
''' This class implements a generic list that supports binding with sorting capabilities
''' </summary>
''' <typeparam name="T">Element type of the list</typeparam> 
Friend Class SortableBindingList(Of T)
   Inherits BindingList(Of T)
   ''' <summary>
   ''' Cached value that shows that the list is already sorted.
   ''' </summary>
   Private _isSorted As Boolean = False

   ''' <summary>
   ''' Cached value that contains the current list sort direction.
   ''' </summary>
   Private _sortDirection As ListSortDirection
   ''' <summary>
   ''' Cached value that contains the current list sort property.
   ''' </summary>
   Private _sortProperty As PropertyDescriptor
   ''' <summary>
   ''' ICompare implementation that is used for list sorting.
   ''' </summary>
   Private _sorter As System.Collections.Generic.IComparer(Of T)

   Public Sub New(list As IList(Of T))
      MyBase.New(list)
   End Sub

   ''' <summary>
   ''' Initializes new instance of SortableBindingList
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Gets a value that shows that the list may be sorted.
   ''' </summary>
   Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
      Get
         Return True
      End Get
   End Property

   ''' <summary>
   ''' Gets a value that shows that the list is currently sorted.
   ''' </summary>
   Protected Overrides ReadOnly Property IsSortedCore() As Boolean
      Get
         Return _isSorted
      End Get
   End Property

   ''' <summary>
   ''' Remove sort capability from list.
   ''' </summary>
   Protected Overrides Sub RemoveSortCore()
      ' Only clears the flag; items keep their current order.
      _isSorted = False
   End Sub

   ''' <summary>
   ''' Do the list sort
   ''' </summary>
   ''' <param name="prop">Property that is used for sorting.</param>
   ''' <param name="direction">Direction of sort.</param>
   Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
      ' Items is the list passed to the constructor. If it is not a List(Of T), such as an array,
      ' no sort happens and the list is marked unsorted.
      Dim items As List(Of T) = TryCast(Me.Items, List(Of T))

      If items IsNot Nothing Then
         _sortDirection = direction
         _sortProperty = prop

         ' Orders by the value of prop in the requested direction. Without a property, the comparer
         ' from the last Sort(IComparer) call is used.
         If prop IsNot Nothing Then
            Dim factor As Integer = If(direction = ListSortDirection.Descending, -1, 1)
            items.Sort(Function(x As T, y As T) factor * System.Collections.Comparer.Default.Compare(prop.GetValue(x), prop.GetValue(y)))
         Else
            items.Sort(_sorter)
         End If
         _isSorted = True
      Else
         _isSorted = False
      End If

      ' Reset is raised even when no sort took place, so bound controls redraw either way.
      OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
   End Sub

   ''' <summary>
   ''' Gets current list sorting property.
   ''' </summary>
   Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
      Get
         Return _sortProperty
      End Get
   End Property

   ''' <summary>
   ''' Gets current list sorting direction.
   ''' </summary>
   Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
      Get
         Return _sortDirection
      End Get
   End Property

#Region " Sorting Methods "

   ''' <summary>
   ''' Sorts the items of the list using default comparer.
   ''' </summary>
   Public Sub Sort()
      ' Does not change the stored comparer used by ApplySortCore.
      Sort(Nothing, Nothing)
   End Sub

   ''' <summary>
   ''' Sorts the items of the list using the specified comparer.
   ''' </summary>
   ''' <param name="p_Comparer">IComparer implementation which is used for sorting.</param>
   Public Sub Sort(p_Comparer As IComparer(Of T))
      ' Stored so that later sorts requested through binding without a property reuse this comparer.
      _sorter = p_Comparer

      Dim origRaiseListChangedEvents As Boolean = Me.RaiseListChangedEvents

      Me.RaiseListChangedEvents = False

      Try
         ' Unlike ApplySortCore, this throws InvalidCastException when the wrapped list is not a
         ' List(Of T). A reset is raised afterwards, so bound controls are told of the new order.
         DirectCast(Me.Items, List(Of T)).Sort(p_Comparer)
      Finally
         ' Restores the caller's setting even if the comparer throws.
         Me.RaiseListChangedEvents = origRaiseListChangedEvents
      End Try

      Me.ResetBindings()
   End Sub

   ''' <summary>
   ''' Sorts the items of the list using the specified comparison.
   ''' </summary>
   ''' <param name="p_Comparison">Comparer delegate which is used for sorting.</param>
   Public Sub Sort(p_Comparison As Comparison(Of T))
      Sort(Nothing, p_Comparison)
   End Sub

   ''' <summary>
   ''' Sorts the items of the list.
   ''' </summary>
   ''' <param name="p_Comparer">
   ''' IComparer implementation which is used for sorting 
   ''' or null (Nothing in Visual Basic) to use default comparer.
   ''' </param>
   ''' <param name="p_Comparison">Comparer delegate which is used for sorting.</param>
   ''' <remarks>Only one of the comparers can be not null.</remarks>
   Private Sub Sort(p_Comparer As IComparer(Of T), p_Comparison As Comparison(Of T))
      'First of all, we have to check whether the specified type is sortable.
      If p_Comparer Is Nothing AndAlso p_Comparison Is Nothing AndAlso GetType(T).GetInterface(GetType(IComparable).Name) Is Nothing Then
         ' Types that do not implement the non-generic IComparable are left unsorted when no
         ' comparer or comparison is supplied.
         Return
      End If

      Dim origRaiseListChangedEvents As Boolean = Me.RaiseListChangedEvents
      Me.RaiseListChangedEvents = False

      Try
         Dim itemsList As List(Of T) = DirectCast(Me.Items, List(Of T))

         If p_Comparison IsNot Nothing Then
            itemsList.Sort(p_Comparison)
         Else
            itemsList.Sort(p_Comparer)
         End If
      Finally
         Me.RaiseListChangedEvents = origRaiseListChangedEvents
      End Try

      Me.ResetBindings()
   End Sub

#End Region
End Class
