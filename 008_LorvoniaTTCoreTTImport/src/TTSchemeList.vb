' Finds scheme definition files, parses each one as XML and keeps the import and export schemes
' that load and pass a version check. LoadSchemes gathers files from a Resources\Schemes folder
' beside the running assembly and from the repository schemes directory, then hands each parsed
' document to LoadImportScheme, LoadExportScheme or both. Those helpers name the scheme after its
' file, let the scheme read its own section of the document, and add it to the matching list only
' if loading succeeds and IsSupportedScheme accepts it. The lists are never cleared, so each call
' to LoadSchemes appends to what earlier calls loaded.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports System.IO

Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTCore.TTImport.TTSchemeColumn

Public Class TTSchemeList
    Private m_ImportSchemes As List(Of TTImportScheme) = New List(Of TTImportScheme)
    Private m_ExportSchemes As List(Of TTExportScheme) = New List(Of TTExportScheme)

    Private Const kSchemeExtension As String = ".tpex"
    Private Const kSupportedSchemeVersion As Double = 1.4

    Public Enum eSchemeLoadType
        Both
        ImportsOnly
        ExportsOnly
    End Enum

#Region " Properties "
    Public ReadOnly Property ImportSchemes() As List(Of TTImportScheme)
        Get
            Return m_ImportSchemes
        End Get
    End Property

    Public ReadOnly Property ExportSchemes() As List(Of TTExportScheme)
        Get
            Return m_ExportSchemes
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every call, imports first and then exports, so adding to or removing
    ''' from it leaves the stored lists unchanged.
    ''' </summary>
    Public ReadOnly Property Schemes() As List(Of TTBaseScheme)
        Get
            Dim allSchemes As List(Of TTBaseScheme) = New List(Of TTBaseScheme)
            allSchemes.AddRange(m_ImportSchemes)
            allSchemes.AddRange(m_ExportSchemes)
            Return allSchemes
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns False when neither folder holds a matching file or the folder setup throws;
    ''' otherwise True, even if no scheme was accepted.
    ''' </summary>
    Public Function LoadSchemes(Optional schemeLoadType As eSchemeLoadType = eSchemeLoadType.Both) As Boolean
        Dim strSchemePath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\Resources\Schemes"
        Try
            Dim directory As New System.IO.DirectoryInfo(strSchemePath)
            Dim userDirectory As New System.IO.DirectoryInfo(Turning.Repository.Repository.SchemesDirectory)

            Dim files As New List(Of FileInfo)
            Dim name As String = Nothing
            Dim xmlDoc As XmlDocument = Nothing

            If directory.Exists Then
                files.AddRange(directory.GetFiles("*" + kSchemeExtension))
            End If

            ' Files from the bundled folder come before user files, and a name found in both
            ' folders is loaded twice.
            If userDirectory.Exists Then
                files.AddRange(userDirectory.GetFiles("*" + kSchemeExtension))
            End If

            'Iterate through all Schemes and instantiate/load them
            If files.Count > 0 Then
                For Each file As FileInfo In files
                    ' A file that fails to parse or load is skipped so the remaining files still
                    ' load.
                    Try
                        name = Path.GetFileNameWithoutExtension(file.Name)

                        xmlDoc = New XmlDocument
                        xmlDoc.Load(file.FullName)

                        ' With Both, one document can yield an import scheme and an export scheme.
                        Select Case schemeLoadType
                            Case eSchemeLoadType.Both
                                LoadImportScheme(xmlDoc, name)
                                LoadExportScheme(xmlDoc, name)
                            Case eSchemeLoadType.ImportsOnly
                                LoadImportScheme(xmlDoc, name)
                            Case eSchemeLoadType.ExportsOnly
                                LoadExportScheme(xmlDoc, name)
                        End Select
                    Catch ex As Exception
                        'Do not add the scheme that failed but continue data load
                    End Try
                Next file

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub LoadImportScheme(xmlDoc As XmlDocument, name As String)
        Dim scheme As New TTImportScheme()
        scheme.Name = name

        ' The version is checked only after LoadFromXml succeeds.
        If scheme.LoadFromXml(xmlDoc) AndAlso IsSupportedScheme(scheme) Then
            m_ImportSchemes.Add(scheme)
        End If
    End Sub

    Private Sub LoadExportScheme(xmlDoc As XmlDocument, name As String)
        Dim scheme As New TTExportScheme()
        scheme.Name = name

        If scheme.LoadFromXml(xmlDoc) AndAlso IsSupportedScheme(scheme) Then
            m_ExportSchemes.Add(scheme)
        End If
    End Sub

    ''' <summary>
    ''' Accepts versions from 0 up to and including 1.4, so 1.4 passes while 1.5 or -1 is rejected.
    ''' </summary>
    Private Function IsSupportedScheme(scheme As TTBaseScheme) As Boolean
        Return scheme.Version >= 0 AndAlso scheme.Version <= kSupportedSchemeVersion
    End Function
End Class
