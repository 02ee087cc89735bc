' Declares an empty model class and a three-value enum of data-change kinds.
Imports Lorvonia.TTSessionLibrary

Public Class TPStringModel


End Class

Public Enum TPDataChangeType
    None = 0
    Value = 1
    LastAsked = 2
End Enum
