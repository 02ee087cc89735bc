' Exposes a MultiColumnListBox to accessibility clients, such as screen readers, as a list of
' participant items. The list-box object reports one child per entry in the owner's _list and
' builds a new item object on every GetChild call, so an item object holds only its participant
' reference and no index. Item navigation and selection are passed up to the parent object, which
' finds the item's position by searching _list for that reference and then calls back into the
' list box. Both classes read the owner's _list and _selected fields on each call, so they always
' reflect the list box's current contents.
Imports Lorvonia.TTSessionLibrary

Public Class MultiColumnListBoxHelpers

   Public Class MultiColumnListItemAccessibleObject
      Inherits AccessibleObject

      Private part As TTParticipant
      Private myListBox As MultiColumnListBox

      Public Sub New(owner As MultiColumnListBox, item As TTParticipant)
        myListBox = owner
        part = item
      End Sub

      Friend ReadOnly Property ID() As Integer
         Get
            ' Matching is by object reference in a linear scan, so if a participant appears twice
            ' the first index wins.
            For i As Integer = 0 To myListBox._list.Count - 1
               If (myListBox._list(i) Is part) Then
                  Return i
               End If
            Next

            ' -1 means the participant is no longer in the list, for example after it was removed
            ' while this object was still held.
            Return -1 ' Error
         End Get
      End Property

      ''' <summary>
      ''' Assigned names are ignored; the name always comes from the participant.
      ''' </summary>
      Public Overrides Property Name() As String
         Get
            Return part.DisplayName
         End Get
         Set(value As String)
            ' no-op
         End Set
      End Property

      Public Overrides ReadOnly Property Parent As AccessibleObject
         Get
            Return myListBox.AccessibilityObject
         End Get
      End Property

      Public Overrides ReadOnly Property Role As AccessibleRole
         Get
            Return AccessibleRole.StaticText
         End Get
      End Property

      Public Overrides ReadOnly Property State As AccessibleStates
         Get
            Dim itemState As AccessibleStates = AccessibleStates.Selectable
            ' Selected only when the list box's selected participant is this same object, not
            ' merely an equal one.
            If (myListBox._selected Is part) Then
               itemState = itemState Or AccessibleStates.Selected
            End If

            Return itemState
         End Get
      End Property

      Public Overrides Function Navigate(navdir As AccessibleNavigation) As AccessibleObject
         ' DirectCast throws InvalidCastException unless the list box's AccessibilityObject is a
         ' MultiColumnListBoxAccessibleObject.
         Return DirectCast(Parent, MultiColumnListBoxAccessibleObject).NavigateFromChild(Me, navdir)
      End Function

      Public Overrides Sub [Select](selection As AccessibleSelection)
         DirectCast(Parent, MultiColumnListBoxAccessibleObject).SelectChild(Me, selection)
      End Sub

   End Class

   ' Accessible Object for the list box itself
   Friend Class MultiColumnListBoxAccessibleObject
      Inherits Control.ControlAccessibleObject

      Private mclParent As MultiColumnListBox = Nothing

      Public Sub New(Owner As MultiColumnListBox)
         MyBase.New(Owner)
         mclParent = Owner
      End Sub

      Public Overrides ReadOnly Property State As AccessibleStates
         Get
            Return AccessibleStates.ReadOnly
         End Get
      End Property

      ' Return the number of items in this listbox
      Public Overrides Function GetChildCount() As Integer
         Return mclParent._list.Count
      End Function

      ' Return one of the items in this listbox - index is zero-based
      Public Overrides Function GetChild(index As Integer) As AccessibleObject
         ' An out-of-range index gives Nothing, which ends navigation at either end: from the last
         ' of 3 items (ID 2), Next asks for index 3 and gets Nothing.
         If (index >= 0 And index < mclParent._list.Count) Then
            Return New MultiColumnListItemAccessibleObject(mclParent, mclParent._list(index))
         End If

         Return Nothing
      End Function

      ' Used to return the object's immediate sibling
      Friend Function NavigateFromChild(child As MultiColumnListItemAccessibleObject, navdir As AccessibleNavigation) As AccessibleObject
         Select Case navdir
            Case AccessibleNavigation.Next, AccessibleNavigation.Down
               Dim nextId As Integer = child.ID
               ' Without this guard, an item missing from the list (ID -1) would navigate to index
               ' 0.
               If (nextId < 0) Then
                  Return Nothing
               End If
               Return GetChild(nextId + 1)

            Case AccessibleNavigation.Previous, AccessibleNavigation.Up
               ' No guard is needed here: ID 0 gives index -1 and ID -1 gives -2, both out of
               ' range.
               Return GetChild(child.ID - 1)

            Case Else
               Return Nothing
         End Select
      End Function

      ' Used to select items of the listbox.
      Friend Sub SelectChild(child As MultiColumnListItemAccessibleObject, selection As AccessibleSelection)
         ' Only the TakeSelection flag has an effect; other selection flags are ignored.
         If ((selection And AccessibleSelection.TakeSelection) <> 0) Then
            mclParent.SelectItem(child.ID)
         End If
      End Sub

   End Class

End Class
