''' <summary>
''' Plain data classes describe a ResponseWare test and are serialized to JSON with Newtonsoft.Json.
''' A test definition holds a list of questions, and each question is a subclass of the abstract
''' base question whose type string is set by the subclass constructor. Answers, matches, hot spot
''' rectangles of unit-range points and image slides belong to these questions. Fields marked
''' JsonIgnore are kept out of the JSON. ResponseWareResult carries the outcome of a server call,
''' and on failure it raises an error log event with the exception chain as text.
''' </summary>
Public Class RWTestDefinition
	Public name, guid, description As String
	Public questions As New List(Of RWBaseQuestion)

	''' <summary>
	''' JsonIgnore keeps this guid out of the serialized test, so it exists only on the object in
	''' memory.
	''' </summary>
	<Newtonsoft.Json.JsonIgnore()>
    Public responsewareGuid As String = ""

    ''' <summary>
    ''' Appends to the end of questions with no check for duplicates or Nothing, so question order
    ''' is insertion order.
    ''' </summary>
    Public Sub AddQuestion(question As RWBaseQuestion)
		questions.Add(question)
	End Sub

End Class
Public Class RWAnswer
	Public displayValue As String
	Public transmitValue As String
	Public text As String

End Class
Public Class RWMatch
	Public bulletText As String
	Public displayText As String

End Class
Public Class RWPoint
    ''' <summary>
    ''' Required.Always makes deserialization fail when x or y is absent, and
    ''' DefaultValueHandling.Include writes a zero coordinate even under settings that drop default
    ''' values.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty(Required:=Newtonsoft.Json.Required.Always, DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
    Public x As Single

    <Newtonsoft.Json.JsonProperty(Required:=Newtonsoft.Json.Required.Always, DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
    Public y As Single

    Public Sub New()
	End Sub

	''' <summary>
	''' Stores the coordinates as given, with no clamping, unlike the PointF overload.
	''' </summary>
	Public Sub New(x As Single, y As Single)
		Me.x = x
		Me.y = y
	End Sub

	''' <summary>
	''' Clamps each coordinate into the range 0 to 1, so a PointF of (1.3, -0.2) becomes (1, 0).
	''' </summary>
	Public Sub New(sourcePoint As Drawing.PointF)
		Me.x = Clamp(sourcePoint.X, 0, 1)
		Me.y = Clamp(sourcePoint.Y, 0, 1)
	End Sub

	''' <summary>
	''' Works for any IComparable type; a value equal to min or max fails both strict comparisons
	''' and is returned unchanged.
	''' </summary>
	Public Shared Function Clamp(Of T As IComparable(Of T))(value As T, min As T, max As T) As T
		If value.CompareTo(min) < 0 Then
			Return min
		ElseIf value.CompareTo(max) > 0 Then
			Return max
		Else
			Return value
		End If
	End Function

End Class
Public Class RWCorrectAnswerRectangle
	Public topLeft As RWPoint
	Public bottomRight As RWPoint
End Class
Public Class RWHotSpotQuestion
    Inherits RWBaseQuestion
    'The size of this array should match the number of correct answers to the hot spot question.
    Public correctAnswerRectangles As New List(Of RWCorrectAnswerRectangle)

	Public hotspotFileId As String = Nothing

    Public Sub New()
        MyBase.New()

		' Sets the discriminator that marks this as a hot spot question; hotspotFileId stays
		' Nothing until it is assigned.
		Me.type = RWBaseQuestion.HOT_SPOT

	End Sub

End Class
Public Class RWBaseSlide
	Public html As String = String.Empty
	Public text As String = String.Empty
    ''' <summary>
    ''' Slides reuse the question constant INFO_SLIDE as their type.
    ''' </summary>
    Public type As String = RWBaseQuestion.INFO_SLIDE
    Public id As String = String.Empty
    Public files As List(Of String) = Nothing

    ''' <summary>
    ''' Private, so instances come only from Create.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Builds a slide whose html is an img tag pointing at imageUrl, for example 'a.png' gives
    ''' &lt;img src='a.png' /&gt;, and lists that same URL as its only file.
    ''' </summary>
    Public Shared Function Create(imageUrl As String) As RWBaseSlide
		Dim ret As New RWBaseSlide()

		ret.text = "Slide"
		ret.html = String.Format("<img src='{0}' />", imageUrl)
        ret.files = New List(Of String)
		ret.files.Add(imageUrl)

		Return ret

    End Function

End Class
''' <summary>
''' Abstract base for all question kinds; type is not set here, and each subclass constructor
''' assigns one of the constants below.
''' </summary>
Public MustInherit Class RWBaseQuestion
    Public Const MULTIPLE_CHOICE As String = "MULTIPLE_CHOICE"
    Public Const TEXT As String = "TEXT"
    Public Const HOT_SPOT As String = "HOT_SPOT"
    Public Const INFO_SLIDE As String = "INFO_SLIDE"
    Public Const SINGLE_ANSWER As String = "SINGLE_ANSWER"

    Public guid As String = ""
    ''' <summary>
    ''' The JsonIgnore fields below are never written to JSON and live only on the object in memory.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public responsewareGuid As String = ""
    <Newtonsoft.Json.JsonIgnore()>
    Public questionGuid As String = ""
    <Newtonsoft.Json.JsonIgnore()>
    Public isContentAltered As Boolean = False
	<Newtonsoft.Json.JsonIgnore()>
	Public imageTooLargeToLoad As Boolean = False 'Set to true when Question Image is too large to upload to server.

	Public html As String = String.Empty
	Public questionText As String

	Public anonymous As Boolean = False
	Public firstResponseOnly As Boolean = False
	Public type As String

	Public responseLimit As Integer = 1
	Public allowDuplicates As Boolean = False

End Class
Public Class RWMultipleChoiceQuestion
	Inherits RWBaseQuestion

	Public answers As New List(Of RWAnswer)
	Public Sub New()
		Me.type = RWBaseQuestion.MULTIPLE_CHOICE
	End Sub
End Class

''' <summary>
''' The implicit base constructor call gives this class the MULTIPLE_CHOICE type and the answers
''' list, so it adds only the matching list.
''' </summary>
Public Class RWMatchingQuestion
	Inherits RWMultipleChoiceQuestion

	Public matching As New List(Of RWMatch)
End Class
Public Class RWTextQuestion
	Inherits RWBaseQuestion
	Public Const ALL As String = "ALL"
	Public Const NONE As String = "NONE"
	Public Const WORDS As String = "WORDS"
	Public Const SENTENCES As String = "SENTENCES"

	''' <summary>
	''' Text questions default to an ALPHA_NUMERIC response of length 16, and autoCapitalization
	''' starts empty.
	''' </summary>
	Public responseType As String = "ALPHA_NUMERIC"
	Public length As Integer = 16
    Public autoCapitalization As String = String.Empty

    Public Sub New()
        Me.type = RWBaseQuestion.TEXT
    End Sub

End Class

Public Class RWNumericQuestion
	Inherits RWBaseQuestion
	Public responseType As String = "NUMERIC"
	Public length As Integer = 16
	Public Sub New()
		' Numeric questions share the TEXT type constant and differ from text questions only
		' through responseType NUMERIC.
		Me.type = RWBaseQuestion.TEXT
	End Sub
End Class

Public Class ResponseWareResult
	''' <summary>
	''' Success starts True and Failure starts UNKNOWN_ERROR, so a success result still carries
	''' UNKNOWN_ERROR in Failure; check Success first.
	''' </summary>
	Public Success As Boolean = True
	Public Failure As ErrorCodes = ErrorCodes.UNKNOWN_ERROR
    Public Exception As Exception = Nothing

    Friend Shared Function CreateSuccess() As ResponseWareResult
        Return New ResponseWareResult With {.Success = True}
    End Function

    ''' <summary>
    ''' Builds text for the exception chain from the message and stack trace of currentException,
    ''' then a Caused by: line with the recursive text for its inner exception. Because the
    ''' recursion handles the rest of the chain, the loop body runs once, and a Nothing argument
    ''' returns Nothing.
    ''' </summary>
    Private Shared Function GetExceptionText(currentException As Exception) As String
        Dim ret As String = Nothing

        Do While (currentException IsNot Nothing)
            ret &= "Exception '" & currentException.Message & "' occured at:" & vbCrLf & currentException.StackTrace
            If (currentException.InnerException IsNot Nothing) Then
                ret &= vbCrLf & "Caused by:" & vbCrLf & GetExceptionText(currentException.InnerException)
                Exit Do
            End If
            currentException = currentException.InnerException
            If (currentException IsNot Nothing) Then
                ret &= vbCrLf & vbCrLf
            End If
        Loop

        Return ret
    End Function

    ''' <summary>
    ''' Returns a failed result holding the code and the exception, and in every branch raises an
    ''' error log event that names the code through Enum.GetName.
    ''' </summary>
    Friend Shared Function CreateFailure(Failure As ErrorCodes, RootException As Exception) As ResponseWareResult
        Dim ret As New ResponseWareResult
        ret.Success = False
        ret.Failure = Failure
        ret.Exception = RootException

        ' A ResponseWareException also adds its _url to the message, and with no exception the log
        ' body is Nothing.
        If (TypeOf RootException Is ResponseWareServer.ResponseWareException) Then
            ResponseWareServer.RaiseErrorLogEvent("ResponseWareServer failure " & [Enum].GetName(GetType(ErrorCodes), Failure) & " calling '" & DirectCast(RootException, ResponseWareServer.ResponseWareException)._url & "'", GetExceptionText(RootException))
        ElseIf (RootException IsNot Nothing) Then
            ResponseWareServer.RaiseErrorLogEvent("ResponseWareServer failure " & [Enum].GetName(GetType(ErrorCodes), Failure), GetExceptionText(RootException))
        Else
            ResponseWareServer.RaiseErrorLogEvent("ResponseWareServer failure " & [Enum].GetName(GetType(ErrorCodes), Failure), Nothing)
        End If

        Return ret
    End Function

End Class
