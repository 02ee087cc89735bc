' Orders participants by assigned device ID or by display name; the constructor fixes the choice
' for the sorter's lifetime.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary

Public Class ParticipantSorter
   Implements IComparer(Of TTParticipant)

   Public Sub New(compareType As TTParticipantCompareType)
      _compareType = compareType
   End Sub

   Public Enum TTParticipantCompareType
      DisplayName = 1
      DeviceId = 2
   End Enum

   Private _compareType As TTParticipantCompareType

   Public Function Compare(x As TTParticipant, y As TTParticipant) As Integer Implements IComparer(Of TTParticipant).Compare
      Select Case _compareType
        Case TTParticipantCompareType.DeviceId
          Return String.Compare(x.AssignedDeviceID, y.AssignedDeviceID)
        ' Any other value, including an undefined one such as 0, sorts by display name.
        Case Else
          Return String.Compare(x.DisplayName, y.DisplayName)
      End Select
   End Function
End Class
