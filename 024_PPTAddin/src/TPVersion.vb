' Holds a version and platform parsed from a string such as "6.4 1", where the first
' space-separated token is the version and the second is the platform by name or number. The
' comparison operators look only at Version, so instances that differ only in platform compare as
' equal.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop
Imports Lorvonia.TTSessionLibrary

Public Class TPVersion
    Public Enum TPPlatform
        Unknown = 0
        PC = 1
        Mac = 2
    End Enum

    ''' <summary>
    ''' Each read builds a new instance with the field defaults, version 6.4 on PC.
    ''' </summary>
    Public Shared ReadOnly Property Current As TPVersion
        Get
            Return New TPVersion
        End Get
    End Property

    Public Shared ReadOnly Property TP6_4 As TPVersion
        Get
            Return New TPVersion("6.4 1")
        End Get
    End Property

    Public Version As New Version(6, 4)
    Public Platform As TPPlatform = TPPlatform.PC

    Private Sub New()
    End Sub

    Public Sub New(ByVal versionData As String)
        Dim splitString() As String = Split(versionData, " ")
        ' A missing or unparsable second token leaves Platform Unknown; a number such as 1 parses
        ' to PC, and Enum.Parse also accepts numbers that match no defined member.
        If (splitString.Length > 1) Then
            Try
                Platform = [Enum].Parse(GetType(TPPlatform), splitString(1))
            Catch e As Exception
                Platform = TPPlatform.Unknown
            End Try
        Else
            Platform = TPPlatform.Unknown
        End If

        If (splitString.Length > 0) Then
            Try
                ' Version needs two to four dot-separated numbers, and anything else, such as an
                ' empty first token, falls back to 1.0.0.0.
                Version = New Version(splitString(0))
            Catch e As Exception
                ' Fallback version.
                Version = New Version(1, 0, 0, 0)
            End Try
        Else
            Version = New Version(1, 0, 0, 0)
        End If
    End Sub

    Public Overrides Function ToString() As String
        ' Gives, for example, "6.4 PC"; a platform value with no defined name leaves only the
        ' version and a trailing space.
        Return Version.ToString & " " & [Enum].GetName(GetType(TPPlatform), Platform)
    End Function

    Public Shared Operator <(ByVal item1 As TPVersion, ByVal item2 As TPVersion) As Boolean
        Return (item1.Version.CompareTo(item2.Version) < 0)
    End Operator

    Public Shared Operator =(ByVal item1 As TPVersion, ByVal item2 As TPVersion) As Boolean
        Return (item1.Version.CompareTo(item2.Version) = 0)
    End Operator

    Public Shared Operator <>(ByVal item1 As TPVersion, ByVal item2 As TPVersion) As Boolean
        Return Not (item1.Version.CompareTo(item2.Version) = 0)
    End Operator

    Public Shared Operator >(ByVal item1 As TPVersion, ByVal item2 As TPVersion) As Boolean
        Return (item1.Version.CompareTo(item2.Version) > 0)
    End Operator
End Class
