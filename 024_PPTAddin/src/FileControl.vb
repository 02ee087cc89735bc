' Files the add-in reads and writes for the user: question lists to import and plain-text lists of items.
Imports System.IO

Public Module FileControl

    ''' <summary>A question list file (.tpqx) unpacked into the working folder.</summary>
    Public Function LoadQuestionListFile(ByVal sFile As String, ByVal sWorkingPath As String) As Lorvonia.TTSessionLibrary.TTSession
        Return Turning.Repository.LoadQuestionListFile(sFile, sWorkingPath)
    End Function

    ''' <summary>The lines of a text file the user picks, or Nothing when cancelled.</summary>
    Public Function LoadTextFile() As String()
        Using oDialog As New OpenFileDialog With {.Filter = "Text (*.txt)|*.txt|All files (*.*)|*.*"}
            If oDialog.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return File.ReadAllLines(oDialog.FileName)
        End Using
    End Function

    ''' <summary>Writes the lines to a text file the user picks.</summary>
    Public Sub SaveTextFile(ByVal sLines As String())
        Using oDialog As New SaveFileDialog With {.Filter = "Text (*.txt)|*.txt", .DefaultExt = "txt"}
            If oDialog.ShowDialog() = DialogResult.OK Then File.WriteAllLines(oDialog.FileName, sLines.Where(Function(s) s IsNot Nothing))
        End Using
    End Sub

End Module
