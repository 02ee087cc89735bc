' Edits a grading scale in a modal dialog as an ordered list of Range objects (minimum score plus
' label), with one ttcPerformanceRange row control per range. Display loads the caller's ranges,
' or a default A to INC scale, into rows, then shows the dialog. On Cancel it returns the input
' list unchanged, otherwise the edited list. Row events write edits back and keep minimums
' strictly descending, ending at zero.
Imports System.Collections.Generic

Imports Turning.Repository.TTCourse

Public Class frmPerformanceScale
    ''' <summary>
    ''' Scratch reference to whichever row control was most recently created or repositioned.
    ''' </summary>
    Private _range As ttcPerformanceRange
    ''' <summary>
    ''' Parallel to _ranges: item i of both lists is the same scale entry, so every add or remove
    ''' must touch both at the same index.
    ''' </summary>
    Private ReadOnly _rangeControls As New List(Of ttcPerformanceRange)
    Private ReadOnly _ranges As New List(Of Range)

    Public Function Display(ByVal oCurrentRanges As List(Of Range)) As List(Of Range)
        Dim oRange As Range = Nothing

        If oCurrentRanges Is Nothing OrElse oCurrentRanges.Count = 0 Then
            oCurrentRanges = New List(Of Range)
            oCurrentRanges.Add(New Range(90, "A"))
            oCurrentRanges.Add(New Range(80, "B"))
            oCurrentRanges.Add(New Range(70, "C"))
            oCurrentRanges.Add(New Range(60, "D"))
            oCurrentRanges.Add(New Range(1, "F"))
            oCurrentRanges.Add(New Range(0, "INC"))
        End If
        For Each oRange In oCurrentRanges
            AddRange(oRange.Minimum, oRange.Text)
        Next
        ' After the loop oRange holds the last input range; if it is above zero a blank zero-floor
        ' row is appended, e.g. a scale ending at 60 "D" gains a row at 0.
        If oRange IsNot Nothing AndAlso oRange.Minimum > 0 Then
            AddRange(0, "")
        End If

        ' On Cancel the returned list is the input, or the default list built above if the input
        ' was empty.
        If Me.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return oCurrentRanges
        End If
        Return _ranges
    End Function


    Public Sub DeleteRange(ByVal index As Integer)
        Dim oRange As Range

        _ranges.RemoveAt(index)
        Dim oRemoved As ttcPerformanceRange = _rangeControls.Item(index)
        Me.Controls.Remove(oRemoved)
        _rangeControls.RemoveAt(index)
        ' The removed row may still be raising the event that led here, so it is disposed afterwards.
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New MethodInvoker(AddressOf oRemoved.Dispose))
        Else
            oRemoved.Dispose()
        End If
        ' Rows after the removed one shift up: each is renamed, restacked and given its new index,
        ' its minimum, and the previous range's minimum as its upper bound (0 for the first row).
        For i As Integer = index To _rangeControls.Count - 1
            oRange = _ranges.Item(i)
            _range = _rangeControls.Item(i)


            _range.Name = "Range" & i + 1
            _range.Top = _range.Height * i + 10
            _range.Left = 0
            _range.SetData(i, oRange.Minimum, IIf(i = 0, 0, _ranges.Item(i - 1).Minimum), oRange.Text)
        Next
        ' The last remaining range is forced to a zero minimum so the scale always reaches 0; at
        ' least one range must remain here.
        _ranges.Item(_ranges.Count - 1).Minimum = 0
        _range = _rangeControls.Item(_ranges.Count - 1)
        _range.Miniumum = 0
        Me.Height = _range.Top + 150
    End Sub

    Public Sub AddRange(ByVal dMin As Double, ByVal sText As String)
        Dim oRange As New Range(dMin, sText)
        _ranges.Add(oRange)
        _range = New ttcPerformanceRange
        _range.Name = "Range" & _ranges.Count
        Me.Controls.Add(_range)
        AddHandler _range.MinimumChanged, AddressOf oRange_MinimumChanged
        AddHandler _range.TextChanged, AddressOf oRange_TextChanged
        ' Rows stack by position, one row height apart, below a 10-pixel margin.
        _range.Top = _range.Height * (_ranges.Count - 1) + 10
        _range.Left = 0
        _rangeControls.Add(_range)

        Me.Height = _range.Top + 150

        pnlTop.Visible = False
        If _ranges.Count = 1 Then
            _range.SetData(_ranges.Count - 1, oRange.Minimum, 0, oRange.Text)
        Else
            ' A row's upper bound is the minimum of the range just above it.
            _range.SetData(_ranges.Count - 1, oRange.Minimum, _ranges.Item(_ranges.Count - 2).Minimum, oRange.Text)
        End If
    End Sub

    Private Sub oRange_MinimumChanged(ByVal sender As ttcPerformanceRange)
        Try
            If sender.Index < 0 OrElse sender.Index >= _ranges.Count Then
                Exit Sub
            End If
            _ranges.Item(sender.Index).Minimum = sender.Miniumum

            ' A minimum that is not below the preceding row's minimum removes this row entirely.
            If sender.Index > 0 AndAlso _ranges.Item(sender.Index).Minimum >= _ranges.Item(sender.Index - 1).Minimum Then
                DeleteRange(sender.Index)
                Exit Sub
            End If

            ' Later rows whose minimum is no longer lower are removed; e.g. 90, 80, 70, 60 with
            ' row 1 set to 65 drops 70 and keeps 60, giving 90, 65, 60.
            Do While sender.Index < _ranges.Count - 1 AndAlso _ranges.Item(sender.Index).Minimum <= _ranges.Item(sender.Index + 1).Minimum
                DeleteRange(sender.Index + 1)
            Loop

            ' If this is now the last row and above zero, a zero row is appended.
            If _ranges.Item(sender.Index).Minimum > 0 And sender.Index + 1 = _ranges.Count Then
                AddRange(0, "")
            End If

            If _ranges.Count > sender.Index + 1 Then
                ' The next row's upper bound follows this row's new minimum.
                _rangeControls.Item(sender.Index + 1).Maxiumum = _ranges.Item(sender.Index).Minimum
            End If

        Catch
        End Try
    End Sub

    Private Sub oRange_TextChanged(ByVal Sender As ttcPerformanceRange)
        ' Label edits are copied back to the range at the row's index.
        _ranges.Item(Sender.Index).Text = Sender.Text
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
        Dim oRange As Range = Nothing
        Dim oNewRange As Range
        'Reset the performance scale back to the default one.

        'First remove all the Ranges we have so far.

        Do While _ranges.Count > 0
            ' Both lists are emptied from the front in step so indexes stay aligned.
            _ranges.RemoveAt(0)
            Me.Controls.Remove(_rangeControls.Item(0))
            _rangeControls.Item(0).Dispose()
            _rangeControls.RemoveAt(0)
        Loop

        Dim Defaults As New List(Of Range)

        Defaults.Add(New Range(90, "A"))
        Defaults.Add(New Range(80, "B"))
        Defaults.Add(New Range(70, "C"))
        Defaults.Add(New Range(60, "D"))
        Defaults.Add(New Range(1, "F"))
        Defaults.Add(New Range(0, "INC"))

        ' Rebuilds rows the same way AddRange does, each bounded above by the previous default's
        ' minimum.
        For Each oRange In Defaults
            oNewRange = New Range(oRange.Minimum, oRange.Text)
            _ranges.Add(oNewRange)
            _range = New ttcPerformanceRange
            _range.Name = "Range" & _ranges.Count
            Me.Controls.Add(_range)
            AddHandler _range.MinimumChanged, AddressOf oRange_MinimumChanged
            AddHandler _range.TextChanged, AddressOf oRange_TextChanged
            _range.Top = _range.Height * (_ranges.Count - 1) + 10
            _range.Left = 0
            _rangeControls.Add(_range)

            If _ranges.Count = 1 Then
                _range.SetData(_ranges.Count - 1, oRange.Minimum, 0, oRange.Text)
            Else
                _range.SetData(_ranges.Count - 1, oRange.Minimum, _ranges.Item(_ranges.Count - 2).Minimum, oRange.Text)
            End If
        Next

        ' Form height is set from the last row's position, leaving room below it.
        Me.Height = _range.Top + 150

        pnlTop.Visible = False

    End Sub
End Class
