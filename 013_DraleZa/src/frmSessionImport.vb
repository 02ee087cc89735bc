' Asks what to do with a session file being imported, given what was found about it (ImportConditions).
Public Class frmSessionImport
    Inherits TTChoiceForm

    ''' <summary>
    ''' Every condition not named in Prompt's Select Case (the two NewSession values,
    ''' FileDoesNotExist, InvalidFileType, InvalidSession) gets the "outside the session folder"
    ''' prompt.
    ''' </summary>
    Public Enum ImportConditions
        NewSessionInternal
        NewSessionExternal
        LegacySession
        FilePathMatchWithGUID
        GUIDMatchOriginalExistsInternal
        GUIDMatchOriginalNotFoundInternal
        GUIDMatchOriginalExistsExternal
        GUIDMatchOriginalNotFoundExternal
        FileDoesNotExist
        InvalidFileType
        InvalidSession
    End Enum

    Public Enum ImportOptions
        Ignore
        Cancel
        ConvertReplace
        ConvertKeepOriginal
        MoveToRepository
        UpdateLocation
        LeaveAtLocation
        AddAgain
        CopyAndAdd
    End Enum

    ''' <summary>Set while several files are imported in one run: the dialog then also offers to cancel the rest.</summary>
    Public Shared Property MultiImport As Boolean

    ''' <summary>
    ''' Stays Ignore unless an offered button is clicked, so closing the window any other way
    ''' returns Ignore, the same as Skip.
    ''' </summary>
    Private _answer As ImportOptions = ImportOptions.Ignore

    Public Shared Function Prompt(ByVal sFile As String, ByVal eCondition As ImportConditions) As ImportOptions
        Using oForm As New frmSessionImport
            ' The text after the last backslash; with no backslash, LastIndexOf gives -1, so the
            ' whole string is used.
            Dim sName As String = sFile.Substring(sFile.LastIndexOf("\") + 1)
            Select Case eCondition
                Case ImportConditions.LegacySession
                    oForm.lblMessage.Text = Common.DisplayString("""{1}"" is a session of an older version. Convert it?", sName)
                    oForm.Offer("Convert and keep the original", ImportOptions.ConvertKeepOriginal)
                    oForm.Offer("Convert and replace", ImportOptions.ConvertReplace)
                Case ImportConditions.FilePathMatchWithGUID, ImportConditions.GUIDMatchOriginalExistsInternal
                    oForm.lblMessage.Text = Common.DisplayString("""{1}"" is already in the repository.", sName)
                    oForm.Offer("Add again", ImportOptions.AddAgain)
                Case ImportConditions.GUIDMatchOriginalExistsExternal
                    oForm.lblMessage.Text = Common.DisplayString("A copy of ""{1}"" is already in the repository.", sName)
                    oForm.Offer("Copy and add", ImportOptions.CopyAndAdd)
                Case ImportConditions.GUIDMatchOriginalNotFoundInternal, ImportConditions.GUIDMatchOriginalNotFoundExternal
                    oForm.lblMessage.Text = Common.DisplayString("""{1}"" was moved. Update its location in the repository?", sName)
                    oForm.Offer("Update location", ImportOptions.UpdateLocation)
                    ' Only a moved external file can also be moved into the repository; an
                    ' internal one can only have its location updated.
                    If eCondition = ImportConditions.GUIDMatchOriginalNotFoundExternal Then oForm.Offer("Move to the repository", ImportOptions.MoveToRepository)
                Case Else
                    oForm.lblMessage.Text = Common.DisplayString("""{1}"" is outside the session folder.", sName)
                    oForm.Offer("Move to the session folder", ImportOptions.MoveToRepository)
                    oForm.Offer("Leave where it is", ImportOptions.LeaveAtLocation)
            End Select
            ' Skip is offered for every condition; Cancel is added after it only while MultiImport
            ' is set.
            oForm.Offer("Skip", ImportOptions.Ignore)
            If MultiImport Then oForm.Offer(My.Resources.Localization.Cancel, ImportOptions.Cancel)
            ' The DialogResult is not used because every offered button returns OK; the choice is
            ' read from _answer.
            oForm.ShowDialog()
            Return oForm._answer
        End Using
    End Function

    Private Sub Offer(ByVal sText As String, ByVal eOption As ImportOptions)
        ' Each button closes the dialog with OK, and its Click handler records which option it
        ' stands for.
        Dim btn As Button = AddChoice(sText, DialogResult.OK)
        AddHandler btn.Click, Sub() _answer = eOption
        ' Each new button is moved to index 0 of the panel's controls, so the last one offered
        ' comes first in that collection.
        pnlButtons.Controls.SetChildIndex(btn, 0)
    End Sub
End Class
