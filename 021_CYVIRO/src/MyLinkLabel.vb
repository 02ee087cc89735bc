Imports Turning.Repository

Public Class MyLinkLabel
  Inherits LinkLabel

  ''' <summary>
  ''' Capture any errors drawing a link label.  Exceptions were being thrown in the native painting method.
  ''' </summary>
  ''' <param name="e"></param>
  Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
    Try
      MyBase.OnPaint(e)
    Catch ex As Exception
      TTLog.LogMessage(TTLog.LogEventType.Exception, Nothing, TTExceptionForm.RecursiveExceptionText(ex, 2))
      ' Rethrown with the control name and a background-thread note added; the original stays as
      ' the inner exception.
      Throw New Exception(ex.Message & " for '" & Me.Name & "'" & IIf(Threading.Thread.CurrentThread.IsBackground, " on Background Thread", String.Empty), ex)
    End Try
  End Sub
End Class
