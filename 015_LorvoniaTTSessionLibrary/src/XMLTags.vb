Option Strict On
Option Explicit On
Option Infer On

''' <summary>
''' Element names written to and matched against session files. XML names are case-sensitive, so the
''' values must match stored tags exactly; changing one changes the file format.
''' </summary>
Module XMLTags
    'top level
    Public Const kSession As String = "session"
    ''' <summary>
    ''' Every value in this module is lowercase with no spaces, hyphens or underscores, so a tag
    ''' spelled with other casing, such as "Properties", is a different XML element and will not
    ''' match.
    ''' </summary>
    Public Const kProperties As String = "properties"
    ''' <summary>
    ''' "questionlist" and "questions" are separate element names; code that reads one will not find
    ''' data stored under the other.
    ''' </summary>
    Public Const kQuestionList As String = "questionlist"
    Public Const kQuestions As String = "questions"
    ''' <summary>
    ''' The value is singular, "rationale".
    ''' </summary>
    Public Const kRationales As String = "rationale"
    Public Const kVersions As String = "versions"
    Public Const kParticipantList As String = "participantlist"
    ''' <summary>
    ''' The plural "events" is a different string from kEvent's "event", and from the longer
    ''' "sessionevents" and "participantevents" tags.
    ''' </summary>
    Public Const kEvents As String = "events"
    ''' <summary>
    ''' The plural is formed by appending "s" to kRankingData's "rankingdata", giving
    ''' "rankingdatas".
    ''' </summary>
    Public Const kRankingDatas As String = "rankingdatas"
    Public Const kFeedback As String = "feedback"
    Public Const kResponders As String = "responders"
    'Properties
    'Session Properties
    Public Const kGUID As String = "guid"
    Public Const kSourceID As String = "sourceid"
    ''' <summary>
    ''' Same string as kDateCreated.
    ''' </summary>
    Public Const kCreationDate As String = "datecreated"
    Public Const kTTXMLVersion As String = "ttxmlversion"
    Public Const kProduct As String = "product"
    Public Const kProductVersion As String = "productversion"
    Public Const kOS As String = "os"
    Public Const kAnonymous As String = "anonymous"
    Public Const kSimulated As String = "simulated"
    Public Const kMerged As String = "merged"
    Public Const kSeatCount As String = "seatcount"
    'Version Properties
    Public Const kVersion As String = "version"
    ''' <summary>
    ''' Distinct from kVCode, whose value is "versioncode".
    ''' </summary>
    Public Const kVersionCode As String = "code"
    'Poll Properties
    Public Const kVersionQuestion As String = "question"
    ''' <summary>
    ''' Shares the string "guid" with kGUID, so a question id and a session id use the same element
    ''' name. A lookup by name alone finds whichever "guid" sits under the element it starts from.
    ''' </summary>
    Public Const kQuestionID As String = "guid"
    Public Const kAnswerMap As String = "answermap"
    Public Const kAnswer As String = "answer"
    Public Const kEvent As String = "event"
    Public Const kDescription As String = "description"
    ''' <summary>
    ''' "date" and "time" are separate tags from "datecreated", "starttime" and "endtime", so each
    ''' must be written and read under its own name.
    ''' </summary>
    Public Const kDate As String = "date"
    Public Const kTime As String = "time"

    ''' <summary>
    ''' The upper-case constant names are only a naming style; like the k-prefixed constants, each
    ''' one holds a plain lowercase element name.
    ''' </summary>
    Public Const SESSION_EVENTS As String = "sessionevents"
    Public Const EVENT_TYPE As String = "eventtype"
    Public Const PARAMETERS As String = "parameters"
    ''' <summary>
    ''' Singular of PARAMETERS; the two differ only by the trailing "s".
    ''' </summary>
    Public Const PARAMETER As String = "parameter"

    ''' <summary>
    ''' Uses "participantevents", which differs from both SESSION_EVENTS and the plain kEvents
    ''' "events".
    ''' </summary>
    Public Const PARTICIPANT_EVENTS As String = "participantevents"

    ''' <summary>
    ''' The poll tag is "attendancepoll" and ATTENDANCE_TAG is the shorter "attendance"; swapping
    ''' them changes which element is matched.
    ''' </summary>
    Public Const ATTENDANCE_POLL As String = "attendancepoll"
    Public Const ATTENDANCE_TAG As String = "attendance"

    Public Const kUserFeedback As String = "userfeedback"
    Public Const kDeviceID As String = "deviceid"
    ''' <summary>
    ''' kMessage is "message" and MESSAGES is "messages", so the two differ only by the trailing
    ''' "s".
    ''' </summary>
    Public Const kMessage As String = "message"

    Public Const MESSAGES As String = "messages"
    Public Const MESSAGE_TYPE As String = "messagetype"
    ''' <summary>
    ''' Both of these tags are distinct from kDeviceID's "deviceid", so a source or recipient device
    ''' is never read from a plain "deviceid" element.
    ''' </summary>
    Public Const SOURCE_DEVICE_ID As String = "sourcedeviceid"
    Public Const RECIPIENT_DEVICE_ID As String = "recipientdeviceid"

    Public Const kRepollGUID As String = "repollguid"
    'Question
    Public Const kReadOnly As String = "readonly"
    Public Const kQuestionText As String = "questiontext"
    ''' <summary>
    ''' The question tag contains "text" ("questiontexthtml"), while the rationale, answer, match
    ''' and narrative HTML tags have no "text" ("rationalehtml", "answerhtml", "matchhtml",
    ''' "narrativehtml").
    ''' </summary>
    Public Const kQuestionHTML As String = "questiontexthtml"
    Public Const kRationaleText As String = "rationaletext"
    Public Const kRationaleHTML As String = "rationalehtml"
    Public Const kStartTime As String = "starttime"
    Public Const kEndTime As String = "endtime"
    ''' <summary>
    ''' "elapsedtime" and kElapsed's "elapsed" are two different element names.
    ''' </summary>
    Public Const kElapsedTime As String = "elapsedtime"
    ''' <summary>
    ''' "countdowntime" and kCountdownTimer's "countdowntimer" differ only by the final "r", so each
    ''' tag matches just its own exact spelling.
    ''' </summary>
    Public Const kCountdownTime As String = "countdowntime"
    Public Const kFirstResponseOnly As String = "firstresponseonly"
    Public Const kShowResults As String = "showresults"
    Public Const kResponseGrid As String = "responsegrid"
    Public Const kMultiChoice As String = "multichoice"
    Public Const kCorrectValue As String = "correctvalue"
    Public Const kIncorrectValue As String = "incorrectvalue"
    Public Const kResponseLimit As String = "responselimit" 'not supported in the old verison
    Public Const kAllowDuplicates As String = "allowduplicates"
    Public Const kAllOrNothingScoring As String = "allornothingscoring"
    Public Const kBulletStyle As String = "bulletstyle"
    Public Const kCorrectAnswerIndicator As String = "correctanswerindicator"
    Public Const kSpeedScoring As String = "speedscoring"
    Public Const kPicture As String = "picture"
    Public Const kDemographic As String = "demographic"
    ''' <summary>
    ''' Same string as kPLTeam.
    ''' </summary>
    Public Const kTeam As String = "team"
    Public Const kGroupName As String = "groupname"
    Public Const kTrueFalse As String = "truefalse"
    Public Const kIncludeInParticipantList As String = "includeinparticipantlist"
    'MultiChoiceQuestion
    Public Const kAnswers As String = "answers"
    Public Const kAnswerText As String = "answertext"
    Public Const kAnswerHTML As String = "answerhtml"
    ''' <summary>
    ''' The generic "valuetype", kKeywordValueType "keywordvaluetype" and kNumericValueType
    ''' "numericvaluetype" are three separate tags.
    ''' </summary>
    Public Const kValueType As String = "valuetype"
    Public Const kManualValue As String = "manualvalue"
    Public Const kRecordHistory As String = "recordhistory"
    'EssayQuestion
    Public Const kEssay As String = "essay"
    'PriorityRankingQuestion
    Public Const kPriorityRanking As String = "priorityranking"
    ''' <summary>
    ''' "responseweights" is the container name and kWeight's "weight" is the child name. Neither
    ''' matches kVotingWeight's "votingweight".
    ''' </summary>
    Public Const kResponseWeights As String = "responseweights"
    'these responseweights are a legacy thing
    Public Const kWeight As String = "weight"
    'M2M Question
    Public Const kM2M As String = "m2m"
    Public Const kPeriodLength As String = "periodlength"
    Public Const kPeriodCount As String = "periodcount"
    Public Const kM2MData As String = "m2mdata"
    Public Const kTags As String = "tags"
    Public Const kTag As String = "tag"
    ''' <summary>
    ''' "name" is a short, generic tag, so matching on it alone does not say which parent it came
    ''' from.
    ''' </summary>
    Public Const kName As String = "name"
    'HotSpot Question
    Public Const kHotSpot As String = "hotspot"
    ''' <summary>
    ''' The value is the generic "image", not a hotspot-specific name.
    ''' </summary>
    Public Const kHotSpotImage As String = "image"
    Public Const kWidth As String = "width"
    Public Const kHeight As String = "height"
    Public Const kAreas As String = "areas"
    ''' <summary>
    ''' The bare "group" is distinct from "groupname", "questiongroup" and "questiongroups".
    ''' </summary>
    Public Const kGroup As String = "group"
    Public Const kShapes As String = "shapes"
    Public Const kRectangle As String = "rectangle"
    Public Const kLeft As String = "left"
    Public Const kTop As String = "top"
    Public Const kRight As String = "right"
    Public Const kBottom As String = "bottom"
    'Short Answer, this is actually a "Keyword" poll
    Public Const kShortAnswer As String = "shortanswer"
    Public Const kKeywordValueType As String = "keywordvaluetype"
    Public Const kCaseSensitive As String = "casesensitive"
    Public Const kWordCloud As String = "wordcloud"
    Public Const kKeywords As String = "keywords"
    Public Const kKeyword As String = "keyword"
    'Numeric
    Public Const kNumeric As String = "numeric"
    Public Const kAcceptableValue As String = "acceptablevalue"
    Public Const kMinValue As String = "minvalue"
    Public Const kMaxValue As String = "maxvalue"
    ''' <summary>
    ''' There is no As clause here, but with Option Infer On the constant takes the type String from
    ''' its literal. It can therefore be used like every other String constant in the module.
    ''' </summary>
    Public Const kNumericValueType = "numericvaluetype"
    'MatchingQuestion
    Public Const kMatching As String = "matching"
    Public Const kMatches As String = "matches"
    Public Const kMatch As String = "match"
    Public Const kMatchText As String = "matchtext"
    Public Const kMatchHTML As String = "matchhtml"
    Public Const kFiles As String = "files"
    Public Const kFile As String = "file"
    Public Const kPath As String = "path"
    Public Const kStandards As String = "standards"
    Public Const kStandard As String = "standard"
    Public Const kSource As String = "source"
    ''' <summary>
    ''' Same string as kCustomText; the parent element decides the meaning.
    ''' </summary>
    Public Const kText As String = "text"
    ''' <summary>
    ''' "state" is a separate tag from kTestState's "teststate".
    ''' </summary>
    Public Const kState As String = "state"
    'Other Question stuff
    Public Const kResponses As String = "responses"
    Public Const kResponse As String = "response"
    Public Const kResponseString As String = "responsestring"
    Public Const kRawResponse As String = "rawresponse"
    Public Const kElapsed As String = "elapsed"
    Public Const kResponseHistory As String = "responsehistory"
    Public Const kEntry As String = "entry"
    'Session Properties
    Public Const kAuto As String = "auto"
    Public Const kLMSSource As String = "lmssource"
    Public Const kLMSURL As String = "lmsurl"
    ''' <summary>
    ''' "created" is not the same tag as the "datecreated" held by kCreationDate and kDateCreated.
    ''' </summary>
    Public Const kCreated As String = "created"
    Public Const kModified As String = "modified"
    Public Const kRevision As String = "revision"
    'Headers
    Public Const kHeaders As String = "headers"
    ''' <summary>
    ''' These participant header tags differ from the "devicefirstname", "devicelastname",
    ''' "deviceuserid" and "deviceemail" tags used for attendance in metadata.
    ''' </summary>
    Public Const kFirstname As String = "firstname"
    Public Const kLastname As String = "lastname"
    Public Const kUserId As String = "userid"
    Public Const kEmail As String = "email"
    Public Const kTurningId As String = "turningid"
    Public Const kLmsId As String = "lmsid"
    Public Const kActiveLicense As String = "activelicense"
    Public Const kVotingWeight As String = "votingweight"
    Public Const kInitialPoints As String = "initialpoints"

    Public Const kCustom As String = "custom"
    ''' <summary>
    ''' Both this constant and kTeam hold "team", so a "team" element on its own cannot show which
    ''' of the two constants produced it.
    ''' </summary>
    Public Const kPLTeam As String = "team"

    Public Const kOptions As String = "options"
    Public Const kOption As String = "option"
    ''' <summary>
    ''' The value is the short "id".
    ''' </summary>
    Public Const kCustomID As String = "id"
    Public Const kCustomText As String = "text"
    Public Const kHidden As String = "hidden"
    'Participant
    Public Const kParticipants As String = "participants"
    Public Const kParticipant As String = "participant"
    ''' <summary>
    ''' "participantid" differs from both "participantlist" and "participants", and kAssignedDevice
    ''' "assigneddevice" differs from every device tag.
    ''' </summary>
    Public Const kParticipantId As String = "participantid"
    Public Const kAssignedDevice As String = "assigneddevice"
    'Device
    Public Const kDevices As String = "devices"
    Public Const kDevice As String = "device"
    'Wagering
    Public Const kWagering As String = "wagering"
    Public Const kWagers As String = "wagers"
    Public Const kWager As String = "wager"
    Public Const kPercentage As String = "percentage"
    Public Const kPoints As String = "points"
    Public Const kOriginalWager As String = "originalwager"
    'Responder
    Public Const kResponder As String = "responder"
    ''' <summary>
    ''' Distinct from kVersionCode, whose value is "code".
    ''' </summary>
    Public Const kVCode As String = "versioncode"
    ''' <summary>
    ''' "deviceindex" is a separate tag from kDeviceID's "deviceid", and is stored under its own
    ''' name.
    ''' </summary>
    Public Const kDeviceIndex As String = "deviceindex"
    Public Const kTestState As String = "teststate"
    'Grading
    Public Const kIsManual As String = "ismanual"
    ''' <summary>
    ''' "sessionmetadata" and kMetadata's "metadata" are separate element names.
    ''' </summary>
    Public Const kSessionMetaData As String = "sessionmetadata"
    Public Const kQuestionListGUID As String = "questionlistguid"
    Public Const kExcluded As String = "excluded"
    Public Const kSessionType As String = "sessiontype"
    Public Const kQuestionCount As String = "questioncount"
    Public Const kAverageScore As String = "averagescore"
    ''' <summary>
    ''' "gradeentries" is the plural of kGradeEntry's "gradeentry", the same container and child
    ''' pattern used by kAnswers and kAnswer or kResponses and kResponse.
    ''' </summary>
    Public Const kGradeEntries As String = "gradeentries"
    Public Const kGradeEntry As String = "gradeentry"
    ''' <summary>
    ''' The calculated, overridden and uploaded scores are stored under three separate tags, so no
    ''' one of them holds the value of another.
    ''' </summary>
    Public Const kCalculatedScore As String = "calculatedscore"
    Public Const kOverriddenScore As String = "overriddenscore"
    Public Const kUploadedScore As String = "uploadedscore"
    Public Const kResponseCount As String = "responsecount"
    'attendance in MetaData
    Public Const DEVICE_FIRST_NAME As String = "devicefirstname"
    Public Const DEVICE_LAST_NAME As String = "devicelastname"
    Public Const DEVICE_USER_ID As String = "deviceuserid"
    Public Const DEVICE_EMAIL As String = "deviceemail"
    ''' <summary>
    ''' The stored tags are "attendancepoints" and "attendancethreshold", not the participation
    ''' wording of the constant names.
    ''' </summary>
    Public Const kParticipationPoints As String = "attendancepoints"
    Public Const kParticipationThreshold As String = "attendancethreshold"
    Public Const kCalculatedMaxPoints As String = "calculatedmaxpoints"
    Public Const kUpdatableScores As String = "updatablescores"
    Public Const kOverriddenMaxPoints As String = "overriddenmaxpoints"


    ''' <summary>
    ''' Same string as kCreationDate.
    ''' </summary>
    Public Const kDateCreated As String = "datecreated"
    Public Const kLMSDescription As String = "lmsdescription"
    Public Const kLastUploadTime As String = "lastuploadtime"
    'SessionQuestionList Properties
    Public Const kScoring As String = "scoring"
    Public Const kQuestionGroups As String = "questiongroups"
    Public Const kQuestionGroup As String = "questiongroup"
    ''' <summary>
    ''' Same string as kVersionQuestion.
    ''' </summary>
    Public Const kQuestion As String = "question"
    Public Const kContentFile As String = "contentfile"
    Public Const kQuestionListTemplate As String = "questionlisttemplate"
    Public Const kNumberOfQuestions As String = "numberofquestions"
    Public Const kQuestionType As String = "questiontype"
    Public Const kNumberOfChoices As String = "numberofchoices"
    Public Const kQuestionFont As String = "questionfont"
    Public Const kQuestionFontSize As String = "questionfontsize"
    Public Const kAnswerFont As String = "answerfont"
    Public Const kAnswerFontSize As String = "answerfontsize"
    Public Const kCountdownTimer As String = "countdowntimer"
    Public Const kRationaleFont As String = "rationalefont"
    Public Const kRationaleFontSize As String = "rationalefontsize"
    Public Const kNarrativeFont As String = "narrativefont"
    Public Const kNarrativeFontSize As String = "narrativefontsize"
    Public Const kStandardFont As String = "standardfont"
    Public Const kStandardFontSize As String = "standardfontsize"
    'PriorityRanking
    Public Const kRankingData As String = "rankingdata"

    Public Const kIsPaired As String = "ispaired"
    Public Const kScale As String = "scale"
    ''' <summary>
    ''' The x, y and z criteria tags are each a letter followed by "criteria", and all three are
    ''' separate from the plain kCriteria "criteria".
    ''' </summary>
    Public Const kXCriteria As String = "xcriteria"
    Public Const kYCriteria As String = "ycriteria"
    Public Const kZCriteria As String = "zcriteria"
    Public Const kItems As String = "items"
    Public Const kItem As String = "item"
    ''' <summary>
    ''' "questionguid" is not the bare "guid" used by kQuestionID, nor "questionlistguid".
    ''' </summary>
    Public Const kQuestionGUID As String = "questionguid"
    Public Const kCriteria As String = "criteria"
    Public Const kFirstItem As String = "firstitem"
    Public Const kSecondItem As String = "seconditem"

    Public Const kQuestionListSource As String = "questionlistsource" 'legacy tag
    ''' <summary>
    ''' The value is "lmsname", not the constant's own name.
    ''' </summary>
    Public Const kSourceName As String = "lmsname" 'legacy tag
    Public Const kTestId As String = "testid" 'legacy tag

    Public Const kMetadata As String = "metadata"
    ''' <summary>
    ''' kKey and kValue use the plain names "key" and "value".
    ''' </summary>
    Public Const kKey As String = "key"
    Public Const kValue As String = "value"

    ' Narrative tags
    Public Const kNarrative As String = "narrative"
    Public Const kNarratives As String = "narratives"
    Public Const kNarrativeTitle As String = "narrativetitle"
    Public Const kNarrativeText As String = "narrativetext"
    Public Const kNarrativeHtml As String = "narrativehtml"
    ''' <summary>
    ''' "narrativeguid" is a tag of its own and does not use the shared "guid" element name.
    ''' </summary>
    Public Const kNarrativeGuid As String = "narrativeguid"

End Module
