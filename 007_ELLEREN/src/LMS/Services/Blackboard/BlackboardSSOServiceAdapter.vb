' Supplies the fixed endpoint path string returned by EndPointPath, overriding the base adapter's
' property.
Namespace LMS.Services.Blackboard
Class BlackboardSSOServiceAdapter
Inherits BaseSSOServiceAdapter
    Public Overrides ReadOnly Property EndPointPath As String
        Get
            Return "webapps/ttss-Blackboard-DraleZa-bb_bb60/garbeno"
        End Get
    End Property
End Class
End Namespace
