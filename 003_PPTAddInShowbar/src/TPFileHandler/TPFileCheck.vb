' Clears files out of a folder, as the showbar empties its working folder after a save.
Imports System.IO

Namespace TPFileHandler
	Public Class TPFileCheck

		''' <summary>Deletes the files matching sFilter ("" for all); with bSubFolders also those below,
		''' and with bRemoveFolders the subfolders themselves. Files in use are left.</summary>
		Public Shared Sub DeleteFiles(ByVal sFolder As String, ByVal sFilter As String, ByVal bSubFolders As Boolean, ByVal bRemoveFolders As Boolean)
			If Not Directory.Exists(sFolder) Then Return
			Dim eOption As SearchOption = If(bSubFolders, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
			For Each sFile As String In Directory.GetFiles(sFolder, If(sFilter = "", "*", sFilter), eOption)
				Try
					File.Delete(sFile)
				Catch ex As IOException
				End Try
			Next
			If bSubFolders AndAlso bRemoveFolders Then
				For Each sSub As String In Directory.GetDirectories(sFolder)
					Try
						Directory.Delete(sSub, True)
					Catch ex As IOException
					End Try
				Next
			End If
		End Sub

	End Class
End Namespace
