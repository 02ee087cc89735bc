''' <summary>
''' This class is to encapsulate the information necessary for a Standard.
''' Objects of this type are found in the isaStandards to manage them for Text and Objects in TTSession and Question class
''' </summary>
''' <remarks></remarks>
Public Class TTStandard
    Implements IEquatable(Of TTStandard)

    Public ID As String
    Public Text As String
    Public Source As String
    Public State As String

    Public Shared AcademicBenchmarks As String = "Academic Benchmarks"
    Public Shared Custom As String = "Custom"

    ''' <summary>
    ''' Create a new object of this type to manage standard information
    ''' </summary>
    ''' <param name="sGUID">Essentially Long Code, can be null or empty string</param>
    ''' <param name="sText">Should be the standard summary that teachers use to identify standards</param>
    ''' <param name="sSource">ACADEMIC_BENCHMARKS/ActivEngage/Common Core</param>
    ''' <param name="sState">State that the standards are specific to</param>
    Public Sub New(ByVal sGUID As String,
                   ByVal sText As String,
                   Optional ByVal sSource As String = "",
                   Optional ByVal sState As String = "")

        ' An omitted or empty source is recorded as Custom.
        If sSource = String.Empty Then sSource = Custom
        ' An ID matching Guid.Empty is stored as empty, so such a standard is matched by text in
        ' Equals.
        If sGUID = PublicMethods.ShowGUID(Guid.Empty) Then sGUID = String.Empty
        ID = sGUID
        Text = sText
        Source = sSource
        State = sState
    End Sub

    ''' <summary>
    ''' Which test is used depends on the other standard. If it has an ID, the IDs are compared
    ''' ignoring case; otherwise the texts are compared exactly, including case.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As TTStandard) _
            As Boolean Implements IEquatable(Of TTStandard).Equals
        If other.ID IsNot Nothing AndAlso
            other.ID <> String.Empty Then
            ' GUID only gets set if the standard comes from Academic Benchmarks
            ' if their setup is not unique (by text or guid) we should have detected on entry
            ' by its nature it cannot happen from the web interface... thus the returned 
            ' items should always be unique and we should not have to do a second call in
            ' LP 5.3
            If UCase(ID) = UCase(other.ID) Then
                Return True
            Else
                Return False
            End If
        Else
            ' only text matched... careful compare... 
            ' since this standard is not currently from academic benchmarks we again do not
            ' have to worry about  about unique versions of the same standard text within a class.
            If Text = other.Text Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is TTStandard Then
            ' This goes through the = operator, which calls the typed Equals.
            Return CType(obj, TTStandard) = Me
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both operators call Equals on the first operand, so that operand must not be Nothing.
    ''' </summary>
    Public Shared Operator =(ByVal oFirst As TTStandard, ByVal oSecond As TTStandard) As Boolean
        Return oFirst.Equals(oSecond)
    End Operator

    Public Shared Operator <>(ByVal oFirst As TTStandard, ByVal oSecond As TTStandard) As Boolean
        Return Not oFirst.Equals(oSecond)
    End Operator
End Class
