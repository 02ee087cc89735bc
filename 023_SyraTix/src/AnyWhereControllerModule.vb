''' <summary>
''' Holds one AnyWhereController reference that any code in the program can read or replace.
''' </summary>
Public Module AnyWhereControllerModule

    Public AnywhereObject As AnyWhereController

End Module
