' Sizes and mirrors the results form and turns chart values into text labels. SetFormDimensions
' switches the form between right-to-left and left-to-right layout, mirrors three buttons inside
' the chart panel, and then applies a minimum size and a default size, both scaled by
' _scaleFactor. DetermineDataLabels fills an array supplied by the caller with a label for each
' element value. It writes zeros in edit mode, padded whole numbers for raw data, or percentages
' of a divisor otherwise, depending on the chart's value format setting.
Imports System.Drawing.Imaging
Imports CYVIRO
Imports TTChart
Imports Repository

Partial Public Class frmResults
    Inherits Form
    Implements TTPollingController.ITTPollingViewer, TTPollingController.ITTSessionViewer

    Public Sub SetFormDimensions()
        If Common.m_bRightToLeft = True Then
            SuspendLayout()
            RightToLeftLayout = True
            Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes

            ' Each button is mirrored across pnlChart. A button at Left 10 and Width 80 in a
            ' 500-wide panel moves to 500 - 90 = 410, which keeps the same gap from the opposite
            ' edge.
            btnToggle.Left = pnlChart.Width - (btnToggle.Left + btnToggle.Width)
            btnToggle.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            btnEditMode.Left = pnlChart.Width - (btnEditMode.Left + btnEditMode.Width)
            btnEditMode.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            btnChangeDisplay.Left = pnlChart.Width - (btnChangeDisplay.Left + btnChangeDisplay.Width)
            btnChangeDisplay.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            ResumeLayout()
        Else
            SuspendLayout()
            RightToLeftLayout = False
            Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            btnToggle.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

            btnEditMode.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

            btnChangeDisplay.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

            ResumeLayout()
        End If

        ' Sizes are design values times the scale factor, so a width of 860 at a factor of 1.25
        ' becomes 1075.
        MinimumSize = New Size(CInt(575 * _scaleFactor.Width), CInt(375 * _scaleFactor.Height))

        Height = CInt(660 * _scaleFactor.Height)
        Width = CInt(860 * _scaleFactor.Width)
    End Sub



    ''' <summary>
    ''' oDataLabels needs at least as many slots as oElements. dElementMaxValue is read only for
    ''' raw-data padding.
    ''' </summary>
    Public Sub DetermineDataLabels(ByRef oDataLabels() As String, oElements() As Double, ByRef dElementMaxValue As Double, ByVal oDivisor As Integer)
        Dim e As Integer
        Dim iDataLabelPadding As Integer
        If m_bEditMode = True Then
            For e = 0 To oElements.Length - 1
                oDataLabels(e) = "0"
            Next

        Else
            Select Case m_Settings.AWChartValueFormat
                Case ITTChartSettings.DataValueFormat.RawData
                    Dim iMaxValue As Integer = CInt(dElementMaxValue)
                    ' The padding width is the digit count of the rounded maximum. A maximum of
                    ' 1234.4 gives 4, so the value 7 becomes "   7" and the labels right-align.
                    iDataLabelPadding = iMaxValue.ToString.Length
                    For e = 0 To oElements.Length - 1
                        oDataLabels(e) = CInt(oElements(e))
                        oDataLabels(e) = oDataLabels(e).PadLeft(iDataLabelPadding)
                    Next

                Case Else
                    ' A zero divisor becomes 1 to avoid dividing by zero. oDivisor is passed
                    ' ByVal, so the caller's value is left unchanged.
                    If oDivisor = 0 Then
                        oDivisor = 1
                    End If
                    For e = 0 To oElements.Length - 1
                        Select Case m_Settings.AWChartValueFormat
                            Case ITTChartSettings.DataValueFormat.VariableLengthPercenatage
                                ' An element of 3 with a divisor of 7 gives 42.857, which shows as
                                ' "43", "42.9" or "42.86" in the three formats.
                                oDataLabels(e) = FormatNumber(oElements(e) * 100 / oDivisor, 0)
                                iDataLabelPadding = 3

                            Case ITTChartSettings.DataValueFormat.OneDecimalPlacePercentage
                                oDataLabels(e) = FormatNumber(oElements(e) * 100 / oDivisor, 1)
                                iDataLabelPadding = 3

                            Case ITTChartSettings.DataValueFormat.TwoDecimalPlacePercentage
                                oDataLabels(e) = FormatNumber(oElements(e) * 100 / oDivisor, 2)
                                iDataLabelPadding = 3
                        End Select
                        ' Percent text is left-padded to width 3 before "%" is added, so "5"
                        ' becomes "  5%". Longer text is not cut.
                        oDataLabels(e) = oDataLabels(e).PadLeft(iDataLabelPadding)
                        oDataLabels(e) = oDataLabels(e) & "%"
                    Next
            End Select


        End If
    End Sub

End Class
