Imports System.Globalization
Imports System.Threading

Namespace Global.Lorvonia.TT.Utilities

    ''' <summary>
    ''' Small helpers that the session library and the import library share.
    ''' </summary>
    Public Module PublicMethods

        Private _savedCulture As CultureInfo

        ''' <summary>A GUID as 32 uppercase hex digits with no dashes.</summary>
        Public Function ShowGUID(ByVal oGUID As Guid) As String
            Return oGUID.ToString.Replace("-", "").ToUpper()
        End Function

        ''' <summary>
        ''' Strips leading zeros and uppercases the rest; all-zero numeric text is returned whole.
        ''' </summary>
        Public Function LTrimZeros(ByVal CurString As String) As String
            If CurString Is Nothing Then Return Nothing
            If IsNumeric(CurString) AndAlso CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 AndAlso Replace(CurString, "0", "") = "" Then
                Return CurString.ToUpper()
            End If
            For i As Integer = 0 To CurString.Length - 1
                If CurString.Substring(i, 1) <> "0" Then Return CurString.Substring(i).ToUpper()
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Switches the thread to the invariant culture so that numbers and dates are written and
        ''' read the same way on every machine; RestoreCultureInfo puts the user's culture back.
        ''' </summary>
        Public Sub SetCultureInfo()
            If _savedCulture Is Nothing Then _savedCulture = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        End Sub

        Public Sub RestoreCultureInfo()
            If _savedCulture IsNot Nothing Then Thread.CurrentThread.CurrentCulture = _savedCulture
            _savedCulture = Nothing
        End Sub

    End Module

End Namespace
