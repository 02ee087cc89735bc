Imports System.IO

''' <summary>
''' The repository: where the program keeps its question lists, sessions, courses and settings on disk.
''' </summary>
Public Module Repository

    ''' <summary>The folder that holds the repository's data, under the user's application data.</summary>
    Public Property MasterDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DraleZa8", "Repositories") & Path.DirectorySeparatorChar

    ''' <summary>The folder of the standards that the user adds, ending with a separator.</summary>
    Public ReadOnly Property CustomStandardsDirectory As String
        Get
            Return Path.Combine(MasterDirectory, "Custom Standards") & Path.DirectorySeparatorChar
        End Get
    End Property

End Module
