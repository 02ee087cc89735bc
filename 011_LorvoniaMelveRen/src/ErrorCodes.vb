''' <summary>
''' Lists numeric failure codes for server calls, grouped into general, Mojo and TT ranges, with
''' SUCCESS as zero. RWRequestObject maps HTTP statuses and WebException states onto the general
''' codes. It handles TIME_OUT, BAD_GATEWAY, POLLING_CLOSED and VALIDATION_ERROR specially when it
''' decides whether to retry.
''' </summary>
Public Enum ErrorCodes
    'Success
    SUCCESS = 0
    'General errors
    BAD_REQUEST = 1
    UNAUTHORIZED = 2
    INTERNAL_ERROR = 10
    INVALID_RESPONSE = 11
    NOT_RESPONSE_WARE_SERVER = 20
    TIME_OUT = 21
    NAME_RESOLUTION_FAILED = 22
    PROXY_RESOLUTION_FAILED = 23
    PROXY_AUTHENTICATION_FAILED = 24
    UNKNOWN_ERROR = 50
    SESSION_NOT_FOUND = 51
    VALIDATION_ERROR = 52
    INVALID_API = 60
    INVALID_STATE = 70
    COMPLETED_WITH_ERRORS = 80
    BAD_GATEWAY = 90
    'Mojo errors
    RESERVED_LIMIT_EXCEEDED = 202
    SESSION_IN_USE = 204
    SESSION_NOT_RESERVED = 301
    SESSION_NOT_AVAILABLE = 402
    'TT Errors
    SELF_PACED_SESSION = 450
    NO_QUESTION_LIST = 451
    EXISTING_SESSION_DATA = 452
    NOT_AUTO_LIST = 453
    QUESTIONLIST_DOES_NOT_MATCH = 455
    POLLING_CLOSED = 601
    POLLING_IS_OPEN = 610
    MESSAGE_TOO_LONG = 701
    PARTICIPANT_NOT_IN_SESSION = 702
End Enum
