' Declares the enumerations shared across the session library: session sources, question types,
' participant header fields, session status codes, participant display and bullet styles, score
' calculation modes, submit states, numeric range kinds and answer value kinds.
Option Strict On
Option Explicit On
Option Infer On

Public Enum TTSessionType
    QuestionList = -1000
    Unknown = -500
    Manual = -1
    DraleZa = 0
    TPAW = 1
    RCAW = 2
    TorleVia = 1000
    TestingPoint = 1001
    HighStakes = 1002
End Enum

''' <summary>
''' No member has value 8, since values jump from 7 to 9, and HotSpot and M2MLegacy sit far above
''' the rest, so cast stored integers with care.
''' </summary>
Public Enum TTQuestionType
    Unknown = 0
    SingleResponse = 1
    MultiResponse = 2 'TP6.5
    M2M = 3
    ShortAnswer = 4
    Essay = 5
    Matching = 6
    Numeric = 7
    PriorityRanking = 9
    HotSpot = 20
    M2MLegacy = 1000
End Enum

''' <summary>
''' Members take implicit values from 0 in order, so inserting one renumbers every later header.
''' </summary>
Public Enum TTStandardHeaders
    Custom
    FirstName
    LastName
    VotingWeight
    Address1
    Address2
    City
    State
    ZipCode
    Country
    Phone
    Mobile
    Fax
    Company
    Title
    Email
    Department
    StudentID
    InitialPoints
    UserData 'name of device for lms integrations
    DeviceID
End Enum

''' <summary>
''' Success is 0 and Unknown 1. Progress codes count up by one from 10, and error codes from 1001.
''' </summary>
Public Enum TTSessionCode
    Success
    Unknown
    LoadingSessionFile = 10
    LoadingParticipantList
    LoadingQuestions
    OnQuestion
    OnParticipant
    Scoring
    CalculatingResults
    LoadingResponses
    NotSessionFile = 1001
    UnsupportedVersion
    UnknownQuestionType
    InvalidQuestionStructure
    UnknownXMLNode
End Enum

Public Enum TTParticipantDisplay
    NAME = 0
    DEVICE_ID = 1
    USER_ID = 2
End Enum

Public Enum TTBulletStyle
    NUMERIC = 0
    NUMERIC_ZERO = 1
    ALPHA_UPPER = 2
    ALPHA_LOWER = 3
    ROMAN_UPPER = 4
    ROMAN_LOWER = 5
End Enum

Public Enum TTScoreCalculation
    SESSION = 0
    LAST_QUESTION = 1
End Enum

Public Enum TTSubmitStatus
    NoSubmit
    SubmitValid
    SubmitInvalid
    InProgress
End Enum

Public Enum NumericResponseValueType
    None
    CorrectOnly
    RangeOnly
    CorrectAndRange
End Enum

''' <summary>
''' Incorrect is -1, so the sign tells correct from incorrect and zero means no value.
''' </summary>
Public Enum TTValueType
    Incorrect = -1
    NoValue = 0
    Correct = 1
End Enum
