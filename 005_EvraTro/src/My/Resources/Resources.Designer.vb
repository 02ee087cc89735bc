Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The part's licence text: the embedded EULA.html page.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Friend ReadOnly Property EULA() As String
            Get
                Using reader As New Global.System.IO.StreamReader(GetType(Resources).Assembly.GetManifestResourceStream("EvraTro.EULA.html"))
                    Return reader.ReadToEnd()
                End Using
            End Get
        End Property

    End Module

End Namespace
