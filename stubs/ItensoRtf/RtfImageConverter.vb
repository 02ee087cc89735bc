' Stands in for the image converter of the Itenso.Rtf library (third-party, not served): writes the document's pictures as image files.
Imports System.Drawing.Imaging

Namespace Itenso.Rtf
    Public Interface IRtfVisualImageAdapter
        ReadOnly Property TargetFormat As ImageFormat
        Function ResolveFileName(ByVal index As Integer) As String
    End Interface
End Namespace

Namespace Itenso.Rtf.Converter.Image
    Public Class RtfVisualImageAdapter
        Implements IRtfVisualImageAdapter
        Private ReadOnly m_Pattern As String
        Private ReadOnly m_Format As ImageFormat

        Public Sub New(ByVal fileNamePattern As String, ByVal targetFormat As ImageFormat)
            m_Pattern = fileNamePattern
            m_Format = targetFormat
        End Sub

        Public ReadOnly Property TargetFormat As ImageFormat Implements IRtfVisualImageAdapter.TargetFormat
            Get
                Return m_Format
            End Get
        End Property

        ''' <summary>{0} of the pattern takes the picture number, {1} the extension with its dot: "images\img{0}{1}" gives "images\img1.gif".</summary>
        Public Function ResolveFileName(ByVal index As Integer) As String Implements IRtfVisualImageAdapter.ResolveFileName
            Return String.Format(m_Pattern, index, "." & m_Format.ToString().ToLowerInvariant())
        End Function
    End Class

    Public Class RtfImageConvertSettings
        Public ReadOnly ImageAdapter As IRtfVisualImageAdapter
        Public Property ImagesPath As String
        Public Property BackgroundColor As Color?
        ''' <summary>Extra scale for the written image: 0 keeps the picture's own size.</summary>
        Public Property ScaleExtension As Single
        Public Sub New(ByVal adapter As IRtfVisualImageAdapter)
            ImageAdapter = adapter
        End Sub
    End Class

    Public Class RtfImageConverter
        Implements IRtfInterpreterListener
        Private ReadOnly m_Settings As RtfImageConvertSettings

        ''' <summary>Makes the images folder at once, so it exists even for a document without pictures.</summary>
        Public Sub New(ByVal settings As RtfImageConvertSettings)
            m_Settings = settings
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath(1)))
        End Sub

        Private Function FilePath(ByVal index As Integer) As String
            Return (m_Settings.ImagesPath & m_Settings.ImageAdapter.ResolveFileName(index)).Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' Itenso.Rtf gives interpreter listeners an InsertImage call carrying the picture's
        ''' format, sizes and hex data; this stub's listener gets only a running number and
        ''' RtfPipe's decoded picture.
        ''' </summary>
        Public Sub VisualFound(ByVal index As Integer, ByVal picture As RtfPipe.Picture) Implements IRtfInterpreterListener.VisualFound
            Dim fScale As Single = 1 + m_Settings.ScaleExtension
            Using oSource As Global.System.Drawing.Image = Global.System.Drawing.Image.FromStream(New MemoryStream(picture.Bytes))
                Using oTarget As New Bitmap(Math.Max(1, CInt(oSource.Width * fScale)), Math.Max(1, CInt(oSource.Height * fScale)))
                    Using g As Graphics = Graphics.FromImage(oTarget)
                        If m_Settings.BackgroundColor.HasValue Then g.Clear(m_Settings.BackgroundColor.Value)
                        g.DrawImage(oSource, 0, 0, oTarget.Width, oTarget.Height)
                    End Using
                    oTarget.Save(FilePath(index), m_Settings.ImageAdapter.TargetFormat)
                End Using
            End Using
        End Sub
    End Class
End Namespace
