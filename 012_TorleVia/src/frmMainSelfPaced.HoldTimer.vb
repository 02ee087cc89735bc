Option Strict Off
Option Explicit On

Partial Public Class frmMainSelfPaced

#Region " Windows Forms Designer Code "
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form still disposes even if disposing the component list
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer


#End Region


    ''' <summary>
    ''' Each tick steps the time once; during the first 800 ms of a hold it steps one minute at a
    ''' time.
    ''' </summary>
    Private Sub oHoldTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oHoldTimer.Tick
        ' Check what our hold stamp is currently set to. If the hold stamp is Nothing, set it to now.
        If oHoldStamp = Nothing Then oHoldStamp = Now
        ' Find out how long the buttons have been held. 
        Dim oHoldTime As TimeSpan = Now - oHoldStamp
        'Determine wether we are adding or subtracting time.
        If bAddingTime Then
            ' If we have not been holding long enough to add more time, just add a minute.
            If oHoldTime.TotalMilliseconds < 800 AndAlso bButtonHeldLong = False Then
                Me.AddTime(1)
            Else ' If a button has been held the whole time, check how much time is left to add. If its a multiple of 5, then add five minutes.
                ' Minutes is only the minutes part of the duration, so 1:05:00 also counts as
                ' aligned. From 23 minutes, the ticks give 24, 25, 30, 35.
                If oTestDuration.Minutes Mod 5 = 0 Then ' If the test duration is a multiple of 5 minutes, add 5 minutes and increase the stamp length
                    Me.AddTime(5)
                Else ' Add one minute until the test duration is a mutliple of 5 then go back to adding 5 at a time.
                    Me.AddTime(1)
                End If
                ' Once set, later ticks take this branch whatever the elapsed time.
                bButtonHeldLong = True
            End If
        Else ' If we not adding time, subtract time instead.
            'Just removing a minute every time. I did not do the special cancelations for removing time.
            If oHoldTime.TotalMilliseconds < 800 AndAlso bButtonHeldLong = False Then
                Me.RemoveTime(1)
            Else ' If a button has been held the whole time, remove five minutes when the test duration is a multiple of 5.
                ' From 23 minutes, the ticks give 22, 21, 20, 15.
                If oTestDuration.Minutes Mod 5 = 0 Then
                    Me.RemoveTime(5)
                Else
                    Me.RemoveTime(1)
                End If
                bButtonHeldLong = True
            End If
        End If
    End Sub
End Class
