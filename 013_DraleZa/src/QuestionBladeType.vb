' The question types the question-list editor offers for a question (QuestionBladeTypeConverter gives their display names).
Imports System.ComponentModel

<TypeConverter(GetType(QuestionBladeTypeConverter))>
Public Enum QuestionBladeType
    MULTIPLE_CHOICE
    SHORT_ANSWER
    NUMERIC_RESPONSE
    TRUE_FALSE
    MATCHING
    ESSAY
    GROUP_ASSIGNMENT
    PRIORITY_RANKING
    MOMENT2_MOMENT
End Enum
