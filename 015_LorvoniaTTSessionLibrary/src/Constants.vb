' Holds shared string constants: element names for question metadata, session markers, parameter
' names, and the separators, folder name and file extension used when text and screenshots are
' stored.
Option Strict On
Option Explicit On
Option Infer On

Module Constants
    Public Const HTML_TEXT As String = "HTMLTEXT"
    Public Const RUBRIC As String = "RUBRIC"
    Public Const DIFFICULTY As String = "DIFFICULTY"
    Public Const BLOOMS As String = "BLOOMS"
    Public Const CLASSIFICATION As String = "CLASSIFICATION"

    Public Const VALID_ANSWERS As String = "01234567890"
    Public Const ANONYMOUS_GARBAGE As String = "AnonymousGarbage"
    Public Const MASTER_VERSION As String = "MASTER"
    Public Const X_PARAM As String = "x"
    Public Const Y_PARAM As String = "y"
    Public Const Z_PARAM As String = "z"

    ''' <summary>
    ''' Bracketed markers are literal strings, not control characters.
    ''' </summary>
    Public Const NEW_LINE_SEPARATOR As String = "[;crlf;]"
    Public Const RESULTS_FIELD_SEPARATOR As String = "[;]"
    Public Const DEFAULT_TAG_SEPARATOR As String = ", "
    ''' <summary>
    ''' The trailing backslash lets a file name be appended directly.
    ''' </summary>
    Public Const SCREENSHOTS_SUB_DIRECTORY As String = "Screenshots\"
    Public Const JPG_EXT As String = ".jpg"
End Module
