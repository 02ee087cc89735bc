' Supplies the question types and count labels that editors offer as choices, and converts
' question types to and from their localized display names. Content editors get eight types, and
' session editors get the same eight plus MOMENT2_MOMENT. QuestionBladeTypeConverter hooks into
' ComponentModel type conversion: ConvertTo turns an enum into text through GetDisplayName, and
' ConvertFrom turns text back through GetEnum. Both Select Case tables must therefore stay in step
' for a name to round-trip.
Imports System.ComponentModel
Imports Lorvonia.TTSessionLibrary

Friend Class QuestionBladeEnum
    ''' <summary>
    ''' A VB array bound is the upper index, so values(7) holds eight entries, returned in the fixed
    ''' order below.
    ''' </summary>
    Public Function GetContentEditorValues() As Array
        Dim values(7) As QuestionBladeType

        values(0) = QuestionBladeType.MULTIPLE_CHOICE
        values(1) = QuestionBladeType.SHORT_ANSWER
        values(2) = QuestionBladeType.NUMERIC_RESPONSE
        values(3) = QuestionBladeType.TRUE_FALSE
        values(4) = QuestionBladeType.MATCHING
        values(5) = QuestionBladeType.ESSAY
        values(6) = QuestionBladeType.GROUP_ASSIGNMENT
        values(7) = QuestionBladeType.PRIORITY_RANKING

        Return values
    End Function

    Public Function GetSessionEditorValues() As Array
        ' values(8) gives nine slots; MOMENT2_MOMENT in the last one is the only type offered here
        ' and not by GetContentEditorValues.
        Dim values(8) As QuestionBladeType

        values(0) = QuestionBladeType.MULTIPLE_CHOICE
        values(1) = QuestionBladeType.SHORT_ANSWER
        values(2) = QuestionBladeType.NUMERIC_RESPONSE
        values(3) = QuestionBladeType.TRUE_FALSE
        values(4) = QuestionBladeType.MATCHING
        values(5) = QuestionBladeType.ESSAY
        values(6) = QuestionBladeType.GROUP_ASSIGNMENT
        values(7) = QuestionBladeType.PRIORITY_RANKING
        values(8) = QuestionBladeType.MOMENT2_MOMENT

        Return values
    End Function

    Public Function GetMatchValues() As Array
        Dim values(8) As String

        ' Counts 2 to 10 land at index - 2 and fill all nine slots: count 2 goes to values(0) and
        ' count 10 to values(8). Each label comes from Common.DisplayString, given the XMatches
        ' resource and the count.
        For index As Integer = 2 To 10
            values(index - 2) = Common.DisplayString(My.Resources.Localization.XMatches, index)
        Next

        Return values
    End Function

    Public Function GetResponsesValues() As Array
        Dim values(8) As String

        ' Same mapping as GetMatchValues but with XResponses: count 2 fills values(0) and count 10
        ' fills values(8).
        For index As Integer = 2 To 10
            values(index - 2) = Common.DisplayString(My.Resources.Localization.XResponses, index)
        Next

        Return values
    End Function

    Public Function GetChoiceValues() As Array
        Dim values(9) As String

        ' Slot 0 takes the fixed single-choice label, so each plural count moves up one slot:
        ' count 2 lands in values(1) and count 10 in values(9), giving ten entries.
        values(0) = My.Resources.Localization.OneChoice
        For index As Integer = 2 To 10
            values(index - 1) = Common.DisplayString(My.Resources.Localization.XChoices, index)
        Next

        Return values
    End Function

End Class

Friend Class QuestionBladeTypeConverter
    Inherits EnumConverter

    Public Sub New(ByVal enumType As Type)
        MyBase.New(enumType)
    End Sub

    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, _
                                                  ByVal culture As System.Globalization.CultureInfo, _
                                                  ByVal value As Object, ByVal destinationType As Type) As Object

        ' Only an enum value converted to a string takes the localized path; every other request
        ' goes to EnumConverter.
        If (destinationType.Name = "String") AndAlso (value.GetType.IsEnum) Then

            Return GetDisplayName(CType(value, QuestionBladeType))

        Else

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End If
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, _
                                                    ByVal culture As System.Globalization.CultureInfo, _
                                                    ByVal value As Object) As Object
        ' Any string goes through GetEnum, so text that matches no localized name yields
        ' MULTIPLE_CHOICE instead of a conversion error.
        If (TypeOf value Is String) Then

            Return GetEnum(CStr(value))

        Else
            Return MyBase.ConvertFrom(context, culture, value)

        End If
    End Function

    Public Shared Function GetEnum(ByVal value As String) As QuestionBladeType
        Dim type As QuestionBladeType
        ' The input is compared against the resource strings in order, and the first match wins;
        ' unmatched text falls to the MULTIPLE_CHOICE default.
        Select Case value
            Case My.Resources.Localization.QT_MultiChoice
                type = QuestionBladeType.MULTIPLE_CHOICE
            Case My.Resources.Localization.QT_Short
                type = QuestionBladeType.SHORT_ANSWER
            Case My.Resources.Localization.QT_TrueFalse
                type = QuestionBladeType.TRUE_FALSE
            Case My.Resources.Localization.QT_Numeric
                type = QuestionBladeType.NUMERIC_RESPONSE
            Case My.Resources.Localization.QT_Matching
                type = QuestionBladeType.MATCHING
            Case My.Resources.Localization.QT_Essay
                type = QuestionBladeType.ESSAY
            Case My.Resources.Localization.QT_Demo
                type = QuestionBladeType.GROUP_ASSIGNMENT
            Case My.Resources.Localization.QT_Priority
                type = QuestionBladeType.PRIORITY_RANKING
            Case My.Resources.Localization.QT_M2M
                type = QuestionBladeType.MOMENT2_MOMENT
            Case Else
                type = QuestionBladeType.MULTIPLE_CHOICE
        End Select
        Return type
    End Function

    Public Shared Function GetDisplayName(ByVal value As QuestionBladeType) As String
        Dim result As String

        ' Must mirror GetEnum case for case; any value without a case here gets an empty name.
        Select Case value
            Case QuestionBladeType.MULTIPLE_CHOICE
                result = My.Resources.Localization.QT_MultiChoice
            Case QuestionBladeType.SHORT_ANSWER
                result = My.Resources.Localization.QT_Short
            Case QuestionBladeType.TRUE_FALSE
                result = My.Resources.Localization.QT_TrueFalse
            Case QuestionBladeType.NUMERIC_RESPONSE
                result = My.Resources.Localization.QT_Numeric
            Case QuestionBladeType.MATCHING
                result = My.Resources.Localization.QT_Matching
            Case QuestionBladeType.ESSAY
                result = My.Resources.Localization.QT_Essay
            Case QuestionBladeType.GROUP_ASSIGNMENT
                result = My.Resources.Localization.QT_Demo
            Case QuestionBladeType.PRIORITY_RANKING
                result = My.Resources.Localization.QT_Priority
            Case QuestionBladeType.MOMENT2_MOMENT
                result = My.Resources.Localization.QT_M2M
            Case Else
                result = ""
        End Select

        Return result
    End Function

End Class
