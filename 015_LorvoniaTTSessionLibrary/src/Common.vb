Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Shared helpers for the session library: reading XML values, copying files, rewriting image paths
''' in HTML, encoding images as base-64, packing metadata and filling display templates.
''' </summary>
Module Common
    Friend Const DEBOUNCE As Integer = 10 'Used to determine if there is more than one answer submitted by a single participant

    ''' <summary>
    ''' Each name sits at the index equal to its TTStandardHeaders value, and index 0 is left empty.
    ''' Reordering or inserting entries changes which header each enum value maps to.
    ''' </summary>
    Public FieldName() As String = {"", "firstname", "lastname", "votingweight", "initialpoints", "userid", "deviceid", "email", "turningid", "lmsid", "activelicense", "licenseexpiration"}

#Region " Utility subroutines "

    ''' <summary>
    ''' A missing attribute gives Nothing rather than throwing, so callers can read optional
    ''' attributes directly.
    ''' </summary>
    Public Function GetAttrValue(oNode As XmlAttribute) As String
        If oNode Is Nothing Then Return Nothing
        Return oNode.Value
    End Function

    ''' <summary>
    ''' Val reads only the leading number and always uses a period as the decimal point. For
    ''' example, "12.5pts" gives 12.5, "1,5" gives 1 and "abc" gives 0.
    ''' </summary>
    Public Function GetDouble(sValue As String) As Double
        Try
            Return Val(sValue)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Only "true" counts as True, in any case and with surrounding spaces ignored. Nothing, "1"
    ''' and "yes" all give False.
    ''' </summary>
    Public Function ReadBoolean(sValue As String) As Boolean
        If sValue Is Nothing Then
            Return False
        ElseIf UCase(sValue.Trim()) = "TRUE" Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' There is no bounds check. A value outside the array's index range throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function GetFieldName(iField As TTStandardHeaders) As String
        Return FieldName(iField)
    End Function

    Public Function LookupFieldName(sField As String) As TTStandardHeaders
        Dim i As Integer
        ' The loop starts at 1 to skip the empty entry. Matching is exact and case-sensitive, so
        ' "FirstName" falls through to Custom.
        For i = 1 To UBound(FieldName)
            If FieldName(i) = sField Then Return i
        Next
        Return TTStandardHeaders.Custom
    End Function

#End Region

#Region " File manipulation "

    ''' <summary>
    ''' Copies an entire directory structure
    ''' </summary>
    ''' <param name="sSource">The source path</param>
    ''' <param name="sPath">The path to copy to</param>
    ''' <remarks></remarks>
    Friend Sub CopyDirectory(sSource As String, sPath As String)
        ' Copies files first, then recurses into each subfolder, keeping its name under the
        ' target. File.Copy is called without overwrite, so an existing file in the target throws
        ' IOException partway through.
        Dim sFile As String, sTarget As String

        If Not System.IO.Directory.Exists(sPath) Then
            System.IO.Directory.CreateDirectory(sPath)
        End If

        For Each sFile In System.IO.Directory.GetFiles(sSource)
            sTarget = System.IO.Path.Combine(sPath, System.IO.Path.GetFileName(sFile))
            System.IO.File.Copy(sFile, sTarget)
        Next

        For Each sFile In System.IO.Directory.GetDirectories(sSource)
            sTarget = System.IO.Path.Combine(sPath, System.IO.Path.GetFileName(sFile))
            CopyDirectory(sFile, sTarget)
        Next
    End Sub

    ''' <summary>
    ''' Copies a file to the specified path
    ''' </summary>
    ''' <param name="sSource">The source file</param>
    ''' <param name="sPath">The path to write the new file</param>
    ''' <param name="sFileName">The new name of the file</param>
    ''' <returns>True if the file was copied successfully, False otherwise</returns>
    ''' <remarks></remarks>
    Friend Function CopyFile(sSource As String, sPath As String, sFileName As String) As Boolean
        ' sPath is joined to sFileName by plain concatenation, so it must end with a separator.
        ' For example, "C:\out\" with "img/a.png" creates "C:\out\img\" and writes
        ' "C:\out\img\a.png".
        Dim sSub As String = String.Empty
        Dim a() As String, i As Integer

        ' Forward slashes are converted so URL-style relative names split into folder parts.
        sFileName = Replace(sFileName, "/", "\")
        a = Split(sFileName, "\")

        '=== Check the path, and create any directories necessary to write the file
        Try
            ' The loop stops before the last part, which is the file name itself.
            For i = 0 To a.Length - 2
                sSub = sSub & a(i) & "\"
                If Not System.IO.Directory.Exists(sPath & sSub) Then
                    System.IO.Directory.CreateDirectory(sPath & sSub)
                End If
            Next

            System.IO.File.Copy(sSource, sPath & sFileName, True)
        Catch ex As System.IO.IOException
            Return False

        Catch ex As Exception
            Throw
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Converts the relative image paths that were stored in the narrative html to the full path on the computer running the Session Publisher.
    ''' </summary>
    Friend Function ConvertImagePathsToFull(sHTML As String, workingPath As String, Optional comeFromNarratives As Boolean = False) As String
        ' A null or empty workingPath returns the HTML unchanged.
        If Not String.IsNullOrEmpty(workingPath) Then
            Try
                Dim imagesPart As String = IIf(comeFromNarratives, "passages/images/", "images/")
                'Making a System.Uri object and converting it to AbsoluteUri property does the same thing I was doing manually to convert local paths to paths that work in browsers
                'Handily, if workingPath + "images\" is already a valid URI (and not a relative URI), it doesn't get converted. If workingPath and imagesPart aren't formatted properly, this line errors and does nothing.
                Dim imageUri As New Uri(workingPath + imagesPart)
                Dim replaceWith = "src=""" + imageUri.AbsoluteUri
                Dim matchThis As String = IIf(comeFromNarratives, "src=""passages\/images(\\|\/)", "src=""images(\\|/)")
                Dim imagePathMatch As New Regex(matchThis)
                sHTML = imagePathMatch.Replace(sHTML, replaceWith)
            Catch
                'Do nothing, just return the original sHTML.
            End Try
        End If
        Return sHTML
    End Function

    ''' <summary>
    ''' Removes the editor's _mce_src and _mce_style attributes. Each attribute is cut from its
    ''' leading space through its closing quote and the "&gt;" is kept, so this only works when the
    ''' attribute is the last one in its tag. Only the first _mce_src is removed, but every
    ''' _mce_style is removed.
    ''' </summary>
    Public Function RemoveMCETags(html As String) As String
        If Not String.IsNullOrEmpty(html) Then
            Dim s As String = html
            Dim n As Integer
            Dim i As Integer = s.IndexOf(" _mce_src=""", 0, StringComparison.CurrentCultureIgnoreCase) 'StringComparison changed to CurrentCultureIgnoreCase to support all culture types
            If i > 0 Then
                n = s.IndexOf(""">", i, StringComparison.CurrentCultureIgnoreCase)
                s = s.Remove(i, n - i + 1)
            End If

            i = s.IndexOf(" _mce_style=""", StringComparison.CurrentCultureIgnoreCase)
            While i > 0
                n = s.IndexOf(""">", i, StringComparison.CurrentCultureIgnoreCase)
                s = s.Remove(i, n - i + 1)
                i = s.IndexOf(" _mce_style=""", StringComparison.CurrentCultureIgnoreCase)
            End While

            Return s
        Else
            Return String.Empty
        End If
    End Function

#End Region

#Region " Bitmap conversions "

    ''' <summary>
    ''' The match is exact and case-sensitive, including the dot. ".JPG", ".jpeg" and unknown
    ''' extensions all give PNG.
    ''' </summary>
    Public Function GetImageFormat(extension As String) As System.Drawing.Imaging.ImageFormat
        Select Case extension
            Case ".jpg"
                Return System.Drawing.Imaging.ImageFormat.Jpeg
            Case ".bmp"
                Return System.Drawing.Imaging.ImageFormat.Bmp
            Case ".png"
                Return System.Drawing.Imaging.ImageFormat.Png
            Case ".gif"
                Return System.Drawing.Imaging.ImageFormat.Gif
            Case ".tif"
                Return System.Drawing.Imaging.ImageFormat.Tiff
            Case ".ico"
                Return System.Drawing.Imaging.ImageFormat.Icon
            Case Else
                Return System.Drawing.Imaging.ImageFormat.Png
        End Select
    End Function

    ''' <summary>
    ''' Takes a bitmap and returns it as a base-64 encoded string of the specified System.Drawing.Imaging.ImageFormat.
    ''' </summary>
    ''' <param name="bitmap">Bitmap to be converted to string.</param>
    ''' <param name="format">The System.Drawing.Imaging.ImageFormat to which the <paramref name="bitmap" /> will be converted.</param>
    ''' <returns>A base-64 encoded string representing <paramref name="bitmap" /> in the specified <paramref name="format" />.</returns>
    Public Function BitmapToBase64StringAsFormat(bitmap As Bitmap, format As System.Drawing.Imaging.ImageFormat) As String
        ' The bytes are re-encoded in the requested format, whatever format the bitmap was loaded
        ' from.
        Dim base64String As String = String.Empty
        Dim memStream As IO.MemoryStream = New IO.MemoryStream
        bitmap.Save(memStream, format)
        memStream.Position = 0
        Dim byteArray As Byte() = memStream.ToArray
        memStream.Close()

        base64String = Convert.ToBase64String(byteArray)

        Return base64String
    End Function

    ''' <summary>
    ''' Reads a file and returns its contents as a base-64 encoded string.
    ''' </summary>
    ''' <param name="fileName">The file to be converted to a string.</param>
    ''' <returns>A base-64 encoded string containing the binary data of the specified file.</returns>
    Public Function ImageFileToBase64String(fileName As String) As String
        ' The file's bytes are encoded as they are, without decoding, so any file type works.
        Return Convert.ToBase64String(IO.File.ReadAllBytes(fileName))
    End Function

    ''' <summary>
    ''' Converts an icon to a Base64String for transmission online
    ''' </summary>
    ''' <param name="icoIcon">Icon to convert</param>
    ''' <returns>Returns an icon encoded as a base-64 string.</returns>
    Public Function IconToBase64String(icoIcon As Icon) As String
        Dim base64String As String = String.Empty
        Dim memStream As IO.MemoryStream = New IO.MemoryStream
        ' Icon.Save writes ICO data, so the result decodes as an .ico file.
        icoIcon.Save(memStream)
        memStream.Position = 0
        Dim byteArray As Byte() = memStream.ToArray
        memStream.Close()

        base64String = Convert.ToBase64String(byteArray)

        Return base64String
    End Function

#End Region

#Region " Metadata Reads/Writes "

    ''' <summary>
    ''' SortedList enumerates keys in sorted order, so the same pairs always produce the same
    ''' string. Keys and values must not contain either separator, or ReadMetadata will split them
    ''' differently.
    ''' </summary>
    Public Function WriteMetadata(source As SortedList(Of String, String), valueSeperator As String, itemSeperator As String) As String
        Dim output As String = String.Empty

        For Each sKey In source.Keys
            If Not String.IsNullOrEmpty(output) Then output += itemSeperator
            output += sKey + valueSeperator + source(sKey)
        Next

        Return output
    End Function

    ''' <summary>
    ''' Items without a value separator are skipped, and a repeated key keeps its last value. Text
    ''' after a second value separator is dropped, so "a=1=2" gives a = "1". An empty source gives
    ''' an empty list.
    ''' </summary>
    Public Function ReadMetadata(source As String, valueSeperator As String, itemSeperator As String) As SortedList(Of String, String)
        Dim output As New SortedList(Of String, String)
        Dim metadataRelations As String() = Split(source, itemSeperator)

        For Each relationship In metadataRelations
            Dim metadataLine As String() = Split(relationship, valueSeperator)
            If metadataLine.Length > 1 Then
                If output.ContainsKey(metadataLine(0)) Then
                    output(metadataLine(0)) = metadataLine(1)
                Else
                    output.Add(metadataLine(0), metadataLine(1))
                End If
            End If
        Next

        Return output
    End Function


#End Region

#Region " Display messages "

    ''' <summary>
    ''' Placeholders are 1-based "{1}", not the "{0}" used by String.Format. Every occurrence is
    ''' replaced, and a Nothing parameter removes the placeholder.
    ''' </summary>
    Public Function DisplayString(message As String, param1 As String) As String
        Return message.Replace("{1}", param1)
    End Function

    Public Function DisplayString(message As String, param1 As String, param2 As String) As String
        Return message.Replace("{1}", param1).Replace("{2}", param2)
    End Function

    Public Function DisplayString(message As String, param1 As String, param2 As String, param3 As String) As String
        Return message.Replace("{1}", param1).Replace("{2}", param2).Replace("{3}", param3)
    End Function

#End Region

End Module
