' Declares settings the user controls share: attendance font size, registration participants per
' page, and saving and restoring a form's location.
Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Windows.Forms

Public Interface iTTUserControlSettings
    Property AttendanceFontSize As Int32
    Sub SaveFormLocation(ByVal oForm As Form)
    Sub LoadFormLocation(ByVal oForm As Form)
    Property RegistrationParticipantsPerPage As Int32
End Interface
