' Implements a Windows Forms control that charts how often each answer to a question was chosen,
' as 2D or 3D bars, optionally beside a second (linked) question, with a table view, a no-data
' label and leaderboard panels as alternatives. PopulateChartData copies answer texts, counts, a
' divisor and per-answer colours from the question's results into fields, then repaints the chart
' panel. The Paint handler then calls DrawChart or DrawDualCharts, which size everything from the
' panel and draw bars through DrawRect and TranslatePoint. DrawRect returns a hit rectangle per
' bar, kept in oSeriesPaths in answer order. The mouse handler maps clicks through those
' rectangles to answers to mark them correct or incorrect and rescore. GetChartBitmap runs the
' same populate-then-draw path onto an off-screen bitmap, so population must always happen before
' any drawing.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports System.Windows.Forms

Imports Lorvonia.TTSessionLibrary
Imports Turning.Datastore
Imports System.Text

Public Class TTChart

    ''' <summary>
    ''' Pairs a question with its linked question; the shared LastState field below keeps a single
    ''' instance of it for every TTChart.
    ''' </summary>
    Private Class ResultsLastState
        Public oLastQuestion As TTQuestion = Nothing
        Public oLinkedQuestion As TTQuestion = Nothing
    End Class

    ''' <summary>
    ''' Immutable pairing of display text with the question it stands for, so a list item can carry
    ''' its question along with its caption.
    ''' </summary>
    Private Class MyComboItem
        Private sText As String
        Private oQuestion As ITTQuestion
        Public Sub New(ByVal Text As String, ByVal Question As ITTQuestion)
            Me.sText = Text
            Me.oQuestion = Question
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return Me.sText
            End Get
        End Property
        Public ReadOnly Property Question() As ITTQuestion
            Get
                Return Me.oQuestion
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Layout record for the chart; of its fields, only eDataLabelFormat is read by the drawing and
    ''' label code here. As a new structure its fields start at zero, so the label format starts as
    ''' Per0Dec.
    ''' </summary>
    Private Structure ChartInformation
        Public dTop As Double
        Public dLeft As Double
        Public dWidth As Double
        Public dHeight As Double
        Public eDataLabelFormat As DataLabelFormat
    End Structure

    ''' <summary>
    ''' Label formats for the number above each bar: whole percent, percent with one or two
    ''' decimals, or the raw response count.
    ''' </summary>
    Private Enum DataLabelFormat
        Per0Dec = 0
        Per1Dec = 1
        Per2Dec = 2
        AbsCount = 3
    End Enum

    ''' <summary>
    ''' Chooses which branch of DisplayControls runs: the normal chart/table views for None, or the
    ''' leaderboard panel with a matching title for the other three.
    ''' </summary>
    Public Enum TPLeaderBoard
        None = 0
        TeamLeaderBoard = 1
        ParticipantLeaderBoard = 2
        FastestResponders = 3
    End Enum

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Default property: chart(eType) tells whether a question type can be drawn as bars.
    ''' ShortAnswer, Numeric and Essay cannot.
    ''' </summary>
    Default Public ReadOnly Property CanGraphData(ByVal eType As TTQuestionType) As Boolean
        Get
            ' Every type not listed here, M2M included, counts as graphable; PopulateChartData,
            ' both GetChartBitmap overloads, the Paint handler and the correct-answer menu all
            ' gate on this.
            Select Case eType
                Case TTQuestionType.ShortAnswer, TTQuestionType.Essay, TTQuestionType.Numeric
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Returns the question most recently passed to PopulateChartData; it is kept even when that
    ''' question produced no results.
    ''' </summary>
    Public ReadOnly Property Question() As ITTQuestion
        Get
            Return m_oQuestion
        End Get
    End Property

    ''' <summary>
    ''' Current question; set only by PopulateChartData, and read by painting, display-mode
    ''' switching and the correct/incorrect handlers.
    ''' </summary>
    Dim m_oQuestion As ITTQuestion
    ''' <summary>
    ''' When not Nothing, painting goes through DrawDualCharts and the mouse handler ignores clicks
    ''' on bars.
    ''' </summary>
    Dim m_oLinkedQuestion As ITTQuestion
    Dim m_oQuestionTitle As String = String.Empty
    ''' <summary>
    ''' Starts True; while True the y axis grows upward from a baseline near the panel bottom, so
    ''' bar heights and depth offsets are subtracted from Y.
    ''' </summary>
    Dim bFlip As Boolean = True
    ''' <summary>
    ''' Current display mode; the menu handlers set it before calling DisplayControls, which reads
    ''' it.
    ''' </summary>
    Public LeaderBoard As TPLeaderBoard = TPLeaderBoard.None
    Public m_bEditMode As Boolean = False

    Public Property EditMode() As Boolean
        Get
            Return m_bEditMode
        End Get
        Set(value As Boolean)
            m_bEditMode = value
        End Set
    End Property
    ''' <summary>
    ''' Selects which total from the results becomes the divisor for percentages: the number of
    ''' people who answered or the number of answers given.
    ''' </summary>
    Public Enum DenominatorInfo
        Responders
        Responses
    End Enum

    ''' <summary>
    ''' Fixed origin passed to TranslatePoint when only the offset for an angle and length is
    ''' wanted, not a moved point.
    ''' </summary>
    Private oZeroPoint As Point = New Point(0, 0)
    ''' <summary>
    ''' One hit rectangle per drawn bar (or per pair in dual mode), rebuilt on every draw; list
    ''' index i corresponds to answer i, which the mouse handler relies on.
    ''' </summary>
    Private oSeriesPaths As List(Of Rectangle) = New List(Of Rectangle)
    ''' <summary>
    ''' One-based number of the answer last clicked; ToggleCorIncor and the set-as-correct handler
    ''' subtract one to index the answer list.
    ''' </summary>
    Dim iAnswerCorrect As Integer
    ''' <summary>
    ''' Answer captions for the x axis, already shortened by TrimAnswers; DrawChart assumes at least
    ''' as many captions as counts.
    ''' </summary>
    Dim m_oAxisLabels() As String
    ''' <summary>
    ''' Response count per answer from the current results; its length sets the number of bars in
    ''' DrawChart.
    ''' </summary>
    Dim m_oElements() As Double
    ''' <summary>
    ''' Counts for the linked question; holds a single zero element when there is no linked
    ''' question.
    ''' </summary>
    Dim m_oElements2() As Double
    ''' <summary>
    ''' Divisor for percentage labels of the main series; PopulateChartData never leaves it at zero.
    ''' </summary>
    Dim m_oDivisor As Integer
    Dim m_oDivisor2 As Integer
    ''' <summary>
    ''' Ten answer-caption labels for the table view, filled in column order by DrawText and
    ''' refreshed by UpdateText; slots 0 to 9 match the ten chart colours.
    ''' </summary>
    Dim oAnswerLabels(9) As Label
    Dim oCountLabels(9) As Label
    ''' <summary>
    ''' Extra pixels added to the x position of a data label: every label in DrawChart, and only the
    ''' linked-series label in DrawDualCharts.
    ''' </summary>
    Dim m_LabelOffset As Integer = 0
    Private _DrawToImage As Boolean = False

    Enum TPAWChartType
        Chart2D
        Chart3D
    End Enum

    ''' <summary>
    ''' Shared, so every TTChart instance sees the same object.
    ''' </summary>
    Shared LastState As ResultsLastState = New ResultsLastState

    Private _ChartType As TPAWChartType
    Private _DisplayFont As Font
    Private _TableFont As Font
    ''' <summary>
    ''' Ten bar colours, indices 0 to 9; PopulateChartData overwrites them from each answer's
    ''' correct/incorrect/no-value state, so answer i is drawn in colour i.
    ''' </summary>
    Private _ChartColors(9) As Color
    ''' <summary>
    ''' Dual-chart colours: index 0 fills the linked question's bars, index 1 the main question's
    ''' bars.
    ''' </summary>
    Private _DualChartColors() As Color = New Color() {Color.Blue, Color.Red}
    Private _UseAntiAliasing As Boolean = False
    Private _ShowAxisLabels As Boolean
    Private _AngleAxisLabels As Boolean
    Private _Denominator As DenominatorInfo
    ''' <summary>
    ''' Colour for answers marked correct, and for every bar of an M2M question.
    ''' </summary>
    Private _CorrectColor As Color = Color.FromArgb(0, 128, 0)
    Private _IncorrectColor As Color = Color.FromArgb(255, 0, 0)
    Private _NoValueColor As Color = Color.FromArgb(128, 128, 128)
    ''' <summary>
    ''' Only its eDataLabelFormat is changed, by the four format menu handlers; both draw methods
    ''' and DetermineDataLabels read it on each paint.
    ''' </summary>
    Private m_sChartInfo As ChartInformation = New ChartInformation
    ''' <summary>
    ''' When False, DrawDualCharts leaves room at the bottom for btnToggle (plus 20 pixels more in
    ''' 2D); when True the whole panel height is used.
    ''' </summary>
    Private _UseFullHeight As Boolean

    ''' <summary>
    ''' Read only inside PopulateChartData, so a change affects the labels only after the next
    ''' population.
    ''' </summary>
    Public Property Denominator() As DenominatorInfo
        Get
            Denominator = _Denominator
        End Get
        Set(ByVal Value As DenominatorInfo)
            _Denominator = Value
        End Set
    End Property

    Public Property ChartType() As TPAWChartType
        Get
            Return _ChartType
        End Get
        Set(ByVal Value As TPAWChartType)
            _ChartType = Value
        End Set
    End Property

    Public Property DisplayFont() As Font
        Get
            DisplayFont = _DisplayFont
        End Get
        Set(ByVal Value As Font)
            _DisplayFont = Value
        End Set
    End Property

    Public Property TableFont() As Font
        Get
            TableFont = _TableFont
        End Get
        Set(ByVal Value As Font)
            _TableFont = Value
        End Set
    End Property

    ''' <summary>
    ''' Index must lie in 0 to 9; anything else throws from the ten-element array.
    ''' </summary>
    Public Property ChartColors(ByVal index As Integer) As Color
        Get
            Return _ChartColors(index)
        End Get
        Set(ByVal Value As Color)
            _ChartColors(index) = Value
        End Set
    End Property

    Public Property DualChartColors(ByVal index As Integer) As Color
        Get
            Return _DualChartColors(index)
        End Get
        Set(ByVal Value As Color)
            _DualChartColors(index) = Value
        End Set
    End Property

    Public Property CorrectColor() As Color
        Get
            CorrectColor = _CorrectColor
        End Get
        Set(ByVal Value As Color)
            _CorrectColor = Value
        End Set
    End Property

    Public Property IncorrectColor() As Color
        Get
            IncorrectColor = _IncorrectColor
        End Get
        Set(ByVal Value As Color)
            _IncorrectColor = Value
        End Set
    End Property

    Public Property NoValueColor() As Color
        Get
            NoValueColor = _NoValueColor
        End Get
        Set(ByVal Value As Color)
            _NoValueColor = Value
        End Set
    End Property

    Public Property UseAntiAliasing() As Boolean
        Get
            Return _UseAntiAliasing
        End Get
        Set(ByVal value As Boolean)
            _UseAntiAliasing = value
        End Set
    End Property

    Public Property ShowAxisLabels() As Boolean
        Get
            Return _ShowAxisLabels
        End Get
        Set(ByVal Value As Boolean)
            _ShowAxisLabels = Value
        End Set
    End Property

    Public Property AngleAxisLabels() As Boolean
        Get
            Return _AngleAxisLabels
        End Get
        Set(ByVal Value As Boolean)
            _AngleAxisLabels = Value
        End Set
    End Property

    ''' <summary>
    ''' Horizontal pixel shift applied to data labels in both draw methods; see m_LabelOffset.
    ''' </summary>
    Public Property LabelOffset() As Integer
        Get
            Return m_LabelOffset
        End Get

        Set(Value As Integer)
            m_LabelOffset = Value
        End Set
    End Property

    ''' <summary>
    ''' Consulted only by DrawDualCharts; DrawChart always uses the full panel height.
    ''' </summary>
    Public Property UseFullHeight() As Boolean
        Get
            Return Me._UseFullHeight
        End Get

        Set(Value As Boolean)
            Me._UseFullHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' SetDefaults runs after InitializeComponent so the fonts, chart type and the ten grey colours
    ''' are in place before any populate or paint call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads everything the draw methods read: captions, counts and divisor for the main question,
    ''' bar colours from each answer's value type, the label-format menu checks and panel
    ''' visibility, then linked-question counts and divisor. The panel is refreshed before the
    ''' linked data is set, so the dual chart appears on the next paint after this call returns.
    ''' oParticipants is handed to GetResults for the main question only.
    ''' </summary>
    Public Sub PopulateChartData(ByVal oQuestion As ITTQuestion, Optional ByVal oLinkedQuestion As ITTQuestion = Nothing, Optional oParticipants As List(Of TTParticipant) = Nothing)

        Dim bNoData As Boolean = True

        lblNoData.Visible = False

        ' With no question nothing changes: the previous question, counts and colours all remain.
        If oQuestion Is Nothing Then
            bNoData = True
            Exit Sub
        Else
            m_oQuestion = oQuestion

            Dim results As TTResults

            ' The question is treated as multiple choice for results and answers; a question
            ' object that does not implement ITTMultiChoiceQuestion makes this cast throw
            ' InvalidCastException.
            With CType(m_oQuestion, ITTMultiChoiceQuestion)

                ' Results are computed for the given participants; the linked question below
                ' always uses its unfiltered results.
                results = .GetResults(oParticipants)

                ' With no results, the earlier captions, counts and divisor are left in place and
                ' the panels are not touched.
                If results Is Nothing Then
                    bNoData = True
                Else
                    ' Captions and counts come from the same results object and are expected to
                    ' line up index for index; the drawing code indexes both with the same
                    ' counter.
                    m_oAxisLabels = results.GetAnswers
                    m_oElements = results.GetCounts
                    ' M2M questions always divide by responders, whatever Denominator
                    ' says.
                    If Denominator = DenominatorInfo.Responders OrElse m_oQuestion.TPQuestionType = TTQuestionType.M2M Then
                        m_oDivisor = results.Responders
                    Else
                        m_oDivisor = results.Responses
                    End If

                    ' A zero total is replaced by 1 so divisions cannot fail; as a result the draw
                    ' methods' zero-divisor branches are not reached through this path, and a
                    ' question with no responders shows its counts times 100 as percentages.
                    If m_oDivisor = 0 Then
                        m_oDivisor = 1
                    End If

                    Dim iColor As Integer
                    ' Each of the first AnswerCount answers sets its own bar colour; value types
                    ' other than the three listed keep the colour left from an earlier question.
                    ' More than ten answers would overrun the ten-colour array.
                    If m_oQuestion.TPQuestionType <> TTQuestionType.M2M Then
                        For iColor = 0 To .AnswerCount - 1
                            Select Case .MultichoiceBase.Answers(iColor).ValueType
                                Case TTValueType.Correct
                                    Me.ChartColors(iColor) = _CorrectColor
                                Case TTValueType.Incorrect
                                    Me.ChartColors(iColor) = _IncorrectColor
                                Case TTValueType.NoValue
                                    Me.ChartColors(iColor) = _NoValueColor
                            End Select
                        Next
                    Else
                        ' M2M questions colour every bar as correct.
                        For iColor = 0 To Me._ChartColors.Length - 1
                            Me.ChartColors(iColor) = _CorrectColor
                        Next
                    End If

                    ' Captions are shortened here, before any drawing measures them, so the layout
                    ' uses the trimmed widths.
                    TrimAnswers()

                    ' Clears all four format checks first so exactly one ends up checked, matching
                    ' the format that persists across questions.
                    AbsoluteCountToolStripMenuItem.Checked = False
                    PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
                    PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
                    PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False

                    Select Case m_sChartInfo.eDataLabelFormat
                        Case DataLabelFormat.AbsCount
                            AbsoluteCountToolStripMenuItem.Checked = True
                        Case DataLabelFormat.Per0Dec
                            PercentageNoDecimalPlacesToolStripMenuItem.Checked = True
                        Case DataLabelFormat.Per1Dec
                            PercentageOneDecimalPlaceToolStripMenuItem.Checked = True
                        Case DataLabelFormat.Per2Dec
                            PercentageTwoDecimalPlacesToolStripMenuItem.Checked = True
                    End Select

                    Me.cmsRightClick.Enabled = True

                    ' Types such as essay or numeric get the no-data label and lose both context
                    ' menus; the caption and count arrays are still filled above so the table view
                    ' can use them.
                    If Not CanGraphData(m_oQuestion.TPQuestionType) Then
                        Me.pnlFIBDisplay.Visible = False
                        Me.pnlChartDisplay.Visible = False
                        Me.cmsRightClick.Enabled = False
                        Me.cmsToggle.Enabled = False
                        Me.lblNoData.Visible = True
                    Else
                        pnlFIBDisplay.Visible = False
                        pnlChartDisplay.Visible = True
                        cmsRightClick.Enabled = True
                        cmsToggle.Enabled = True
                    End If

                    ' Forces an immediate repaint with the new data; any exception raised while
                    ' repainting is swallowed so population still runs through to the
                    ' linked-question part.
                    Try
                        If Not pnlChartDisplay.IsDisposed Then
                            pnlChartDisplay.Refresh()
                        End If
                    Catch

                    End Try
                End If

            End With

            'Linked Question
            If oLinkedQuestion IsNot Nothing AndAlso CanGraphData(oLinkedQuestion.TPQuestionType) Then
                ' Storing a linked question here is what makes the Paint handler switch to
                ' DrawDualCharts.
                m_oLinkedQuestion = oLinkedQuestion

                ' Results for the linked question are taken without a participant filter.
                Dim resultsLinked As TTResults = m_oLinkedQuestion.GetResults

                ' Unlike the main question, the M2M type does not force the responder total here;
                ' Denominator alone decides.
                If Denominator = DenominatorInfo.Responders Then
                    m_oDivisor2 = resultsLinked.Responders
                Else
                    m_oDivisor2 = resultsLinked.Responses
                End If

                If m_oDivisor2 = 0 Then
                    m_oDivisor2 = 1
                End If

                m_oElements2 = resultsLinked.GetCounts
            Else
                ' A one-element array holding zero keeps m_oElements2 non-Nothing, so length
                ' checks in DrawDualCharts stay valid.
                m_oLinkedQuestion = Nothing
                ReDim m_oElements2(0)
                m_oDivisor2 = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Renders the single-question chart into a new bitmap 50 pixels wider than iWidth, or returns
    ''' Nothing for a type CanGraphData rejects. The chart panel is resized first because DrawChart
    ''' takes all its layout from the panel's width and height.
    ''' </summary>
    Public Function GetChartBitmap(ByVal oQuestion As ITTQuestion, Optional ByVal iWidth As Integer = 200, Optional ByVal iHeight As Integer = 200, Optional oParticipants As List(Of TTParticipant) = Nothing) As Bitmap
        ' These sizes are what DrawChart reads, so the drawing fits iWidth by iHeight even though
        ' the bitmap is wider.
        pnlChartDisplay.Width = iWidth
        pnlChartDisplay.Height = iHeight

        Dim oReturnBitmap As Bitmap = New Bitmap(iWidth + 50, iHeight)
        Dim graphicsObj As Graphics = Graphics.FromImage(oReturnBitmap)

        ' The type is checked before PopulateChartData, so for a non-graphable question the
        ' control's stored data is left as it was.
        If CanGraphData(oQuestion.TPQuestionType) Then
            PopulateChartData(oQuestion, Nothing, oParticipants)
            DrawChart(graphicsObj)
            graphicsObj.Flush()
        Else
            oReturnBitmap = Nothing
        End If

        Return oReturnBitmap

    End Function

    ''' <summary>
    ''' Dual version: both questions must be graphable, otherwise Nothing is returned and nothing is
    ''' populated. No participant filter is passed, so both series use full results.
    ''' </summary>
    Public Function GetChartBitmap(ByVal oQuestion As ITTQuestion, oLinkedQuestion As ITTQuestion, Optional ByVal iWidth As Integer = 200, Optional ByVal iHeight As Integer = 200) As Bitmap

        pnlChartDisplay.Width = iWidth
        pnlChartDisplay.Height = iHeight

        Dim OReturnBitmap As Bitmap = New Bitmap(iWidth + 50, iHeight)
        Dim graphicsObj As Graphics = Graphics.FromImage(OReturnBitmap)

        ' Both types are read directly, so a Nothing linked question throws here rather than
        ' falling back to a single chart.
        If CanGraphData(oQuestion.TPQuestionType) AndAlso CanGraphData(oLinkedQuestion.TPQuestionType) Then
            PopulateChartData(oQuestion, oLinkedQuestion, Nothing)
            DrawDualCharts(graphicsObj)
            graphicsObj.Flush()
        Else
            OReturnBitmap = Nothing
        End If

        Return OReturnBitmap

    End Function

    ''' <summary>
    ''' Draws the single-series chart onto the given surface. The steps are: build data labels;
    ''' derive bar width, gap width and 3D depth from the panel width; reserve space for axis labels
    ''' (angled labels may shrink their margin and widen the chart); reserve space for data labels
    ''' and depth; scale counts to pixels; draw the 3D floor, bars, angled captions and data labels.
    ''' oSeriesPaths is rebuilt as bars are drawn.
    ''' </summary>
    Private Sub DrawChart(ByRef oGraphics As Graphics)

        Dim fntDisplayFont As Font = DisplayFont
        ' Takes a copy of all ten colours, so a question with more than ten counts would overrun
        ' this array when bars are drawn.
        Dim clrBrushes() As Color = {ChartColors(0), ChartColors(1), ChartColors(2), ChartColors(3), ChartColors(4), ChartColors(5), ChartColors(6), ChartColors(7), ChartColors(8), ChartColors(9)}

        Dim bChartType3D As Boolean = False

        If ChartType = TPAWChartType.Chart3D Then
            bChartType3D = True
        End If

        Dim bShowAxisLabels As Boolean = ShowAxisLabels
        Dim bAngleAxisLabels As Boolean = AngleAxisLabels

        If _UseAntiAliasing Then
            oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        End If

        Dim iIndex As Integer
        Dim iIndex2 As Integer
        Dim dRowHeight As Double
        Dim dColWidth As Double
        Dim dDepth As Double
        Dim dAngle As Double
        Dim oSize As New SizeF

        oSize = New SizeF

        ' One bar per count; the captions array is indexed by the same counter and must be at
        ' least this long.
        Dim iElementsCount As Integer = m_oElements.Length
        Dim dElementMaxValue As Double
        Dim oPath As New Drawing2D.GraphicsPath

        ' Largest count, starting from zero; it scales bar heights and, for absolute labels, sets
        ' the padding width. All-zero counts leave it at 0.
        For iIndex = 0 To m_oElements.Length - 1
            If m_oElements(iIndex) > dElementMaxValue Then
                dElementMaxValue = m_oElements(iIndex)
            End If
        Next

        Dim aDataLabels(m_oElements.Length - 1) As String
        Dim sDataLabel As String

        ' Each label is left-padded with spaces to a common width so labels of different
        ' magnitudes line up, then the percent formats are wrapped by the localized Percent
        ' resource.
        Select Case m_sChartInfo.eDataLabelFormat
            Case DataLabelFormat.AbsCount
                ' The widest count sets the pad: with a largest count of 125, a count of 7 becomes
                ' "  7".
                Dim LargestNumCharacterCount As Integer = CInt(dElementMaxValue).ToString.Length
                Dim iStringPad As Integer

                For iIndex = 0 To m_oElements.Length - 1

                    aDataLabels(iIndex) = CInt(m_oElements(iIndex))
                    iStringPad = LargestNumCharacterCount - aDataLabels(iIndex).Length

                    If iStringPad > 0 Then
                        For iIndex2 = 0 To iStringPad - 1
                            aDataLabels(iIndex) = " " & aDataLabels(iIndex)
                        Next
                    End If

                Next
            ' Ratio rounded to two decimals then scaled to a whole percent; 1 of 4 gives 0.25,
            ' then 25, padded to " 25". Three digits such as 100 get no padding.
            Case DataLabelFormat.Per0Dec
                For iIndex = 0 To m_oElements.Length - 1

                    ' Reached only when the divisor is 0; PopulateChartData replaces a zero
                    ' divisor with 1, so that path never leads here.
                    If m_oDivisor = 0 Then
                        aDataLabels(iIndex) = "  0"
                    Else
                        aDataLabels(iIndex) = (Math.Round(Val(m_oElements(iIndex) / m_oDivisor), 2) * 100)

                        Select Case aDataLabels(iIndex).Length
                            Case 1
                                aDataLabels(iIndex) = "  " & aDataLabels(iIndex)
                            Case 2
                                aDataLabels(iIndex) = " " & aDataLabels(iIndex)
                        End Select

                    End If
                    aDataLabels(iIndex) = Common.DisplayString(My.Resources.Localization.Percent, aDataLabels(iIndex))

                Next
            ' One decimal place: the ratio is rounded to three decimals before scaling; a whole
            ' result gets ".0" appended so every label has a fractional part to pad against.
            Case DataLabelFormat.Per1Dec
                For iIndex = 0 To m_oElements.Length - 1

                    If m_oDivisor = 0 Then
                        aDataLabels(iIndex) = "  0.0"
                    Else

                        ' Example: 1 of 8 is 0.125, giving 12.5; 4 of 4 gives 100, which becomes
                        ' "100.0".
                        aDataLabels(iIndex) = (Math.Round(Val(m_oElements(iIndex) / m_oDivisor), 3) * 100)

                        If Not aDataLabels(iIndex).Contains(".") Then
                            aDataLabels(iIndex) = aDataLabels(iIndex) & ".0"
                        End If

                        ' Pads by the length of the integer part so decimal points align: "12.5"
                        ' gets one space, "5.0" two, "100.0" none.
                        Select Case aDataLabels(iIndex).Substring(0, aDataLabels(iIndex).IndexOf(".")).Length
                            Case 0
                                aDataLabels(iIndex) = "   " & aDataLabels(iIndex)
                            Case 1
                                aDataLabels(iIndex) = "  " & aDataLabels(iIndex)
                            Case 2
                                aDataLabels(iIndex) = " " & aDataLabels(iIndex)
                        End Select

                    End If
                    aDataLabels(iIndex) = Common.DisplayString(My.Resources.Localization.Percent, aDataLabels(iIndex))

                Next
            ' Two decimal places: rounded to four decimals, then made to show exactly two; 1 of 8
            ' gives 12.5, which becomes "12.50", padded to " 12.50".
            Case DataLabelFormat.Per2Dec
                For iIndex = 0 To m_oElements.Length - 1
                    If m_oDivisor = 0 Then
                        aDataLabels(iIndex) = "  0.00"
                    Else
                        aDataLabels(iIndex) = (Math.Round(Val(m_oElements(iIndex) / m_oDivisor), 4) * 100)

                        If Not aDataLabels(iIndex).Contains(".") Then
                            aDataLabels(iIndex) = aDataLabels(iIndex) & ".00"
                        ElseIf aDataLabels(iIndex).Substring(aDataLabels(iIndex).IndexOf(".") + 1).Length = 1 Then
                            aDataLabels(iIndex) = aDataLabels(iIndex) & "0"
                        End If

                        Select Case aDataLabels(iIndex).Substring(0, aDataLabels(iIndex).IndexOf(".")).Length
                            Case 0
                                aDataLabels(iIndex) = "   " & aDataLabels(iIndex)
                            Case 1
                                aDataLabels(iIndex) = "  " & aDataLabels(iIndex)
                            Case 2
                                aDataLabels(iIndex) = " " & aDataLabels(iIndex)
                        End Select

                    End If
                    aDataLabels(iIndex) = Common.DisplayString(My.Resources.Localization.Percent, aDataLabels(iIndex))

                Next
        End Select

        Dim oChartTopLeft As Point = New Point()

        Dim oBaseOrigin As Point = New Point

        ' Layout starts from the panel's full size; dHeight and dWidth are then reduced by each
        ' area reserved below.
        Dim dHeight As Double = pnlChartDisplay.Height
        Dim dWidth As Double = pnlChartDisplay.Width
        Dim dRectWidth As Double
        Dim dMargin As Double
        Dim dBaseMarginMult As Double
        Dim dLabelHeight As Double
        Dim bDrawBackRect As Boolean

        ' 3D uses a 35-degree depth direction and a depth of one third of the bar width; only 3D
        ' draws the grey floor.
        If bChartType3D Then
            dAngle = 35
            dBaseMarginMult = 0.333333
            bDrawBackRect = True
        Else
            dAngle = 0
            bDrawBackRect = False
        End If

        If iElementsCount >= 1 Then

            ' With the upward axis the baseline starts 5 pixels above the panel bottom; the left
            ' edge moves in to 30 when axis labels are off.
            If bFlip Then
                If bShowAxisLabels Then
                    oChartTopLeft = New Point(5, CInt(dHeight - 5))
                Else
                    oChartTopLeft = New Point(30, CInt(dHeight - 5))
                End If
                oBaseOrigin = oZeroPoint

            Else
                oChartTopLeft = New Point(5, 5)
                oBaseOrigin = oZeroPoint

            End If

            ' dRowHeight is a fresh local and so always 0 here, which means this block always
            ' runs; despite the name it holds the width of one bar.
            If dRowHeight = 0 Then

                ' 2D bars share 80% of the width, e.g. 400 pixels across 4 answers gives 80 each.
                ' In 3D, 85% is shared and then reduced by a quarter (one third over four thirds),
                ' giving 63.75 for the same case, leaving room for the depth.
                If bChartType3D Then
                    dRowHeight = dWidth * 0.85 / iElementsCount
                    dRowHeight -= (dRowHeight / (((1 + dBaseMarginMult) / dBaseMarginMult)))
                Else
                    dRowHeight = dWidth * 0.8 / iElementsCount
                End If

                ' Caps a bar at 15% of the primary screen's working-area width, so few answers on
                ' a wide panel do not give very wide bars.
                If dRowHeight > (Screen.PrimaryScreen.WorkingArea.Width * 0.15) Then
                    dRowHeight = Screen.PrimaryScreen.WorkingArea.Width * 0.15
                End If

            End If

            ' The depth projects to the right, so that horizontal offset (plus 2 pixels back) is
            ' taken off the usable width; a 63.75-pixel bar gives depth about 21 and an offset of
            ' 17.
            If bChartType3D Then
                dDepth = dRowHeight * dBaseMarginMult
                dWidth = dWidth - Math.Abs(TranslatePoint(oZeroPoint, dAngle, dDepth).X()) + 2
            End If

            ' Leftover width is split into one gap on each side of every bar: 400 wide with 4 bars
            ' of 80 leaves 80, so 10 pixels per gap. If the bars fill the width the gap stays 0.
            If (iElementsCount * dRowHeight) < dWidth Then
                dColWidth = (dWidth - (iElementsCount * dRowHeight)) / (iElementsCount * 2)
            End If

            ' The widest and tallest caption set the margin and the height of the axis-label band.
            For iIndex = 0 To iElementsCount - 1
                oSize = oGraphics.MeasureString(m_oAxisLabels(iIndex), fntDisplayFont)

                If oSize.Width > dMargin Then
                    dMargin = oSize.Width
                End If

                If oSize.Height > dLabelHeight Then
                    dLabelHeight = oSize.Height
                End If
            Next

            ' Fixed padding: 25 pixels on the label band height and 60 on the margin, which
            ' becomes the length of the angled label box.
            dLabelHeight += 25
            dMargin += 60

            Dim dHeightAdjustment As Double
            Dim dDiagWidth As Double
            ' Angled labels take a 45-degree strip whose size depends on the margin; otherwise
            ' only a flat band of label height is reserved.
            If bShowAxisLabels AndAlso bAngleAxisLabels Then
                ' The horizontal (and vertical) extent of a label's height after a 45-degree turn:
                ' a 40-pixel band gives about 28.3 pixels.
                dDiagWidth = Math.Sqrt(((dLabelHeight ^ 2) / 2))
                oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                If bFlip Then
                    oBaseOrigin.Y -= dDiagWidth
                Else
                    oBaseOrigin.Y += dDiagWidth
                End If

                oBaseOrigin.X = oBaseOrigin.X + dDiagWidth

                ' Shortens the label length one pixel at a time until the strip's vertical reach
                ' is no more than half the panel height, so bars always keep at least half.
                While (Math.Abs(oBaseOrigin.Y) > (dHeight * 0.5) AndAlso dMargin > 0)
                    dMargin -= 1
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    If bFlip Then
                        oBaseOrigin.Y -= dDiagWidth
                    Else
                        oBaseOrigin.Y += dDiagWidth
                    End If

                    oBaseOrigin.X = oBaseOrigin.X + dDiagWidth
                End While

                ' Horizontal shift from a bar's left edge to where its rotated caption is
                ' anchored; a negative result means the first caption would start left of the
                ' panel.
                dHeightAdjustment = (dRowHeight + (xTranslationForAngle(dAngle, dDepth) / 2)) - oBaseOrigin.X

                ' If the first caption would begin left of the panel, the shortfall is taken out
                ' of the gaps (never below 0) and the chart moves right by the total width removed
                ' from the gaps.
                If (oChartTopLeft.X + dHeightAdjustment + dColWidth) < 0 And dColWidth > 0 Then

                    Dim oldColWidth As Double = dColWidth

                    dColWidth = (dWidth - (iElementsCount * dRowHeight) + dHeightAdjustment + dColWidth) / (iElementsCount * 2)
                    If dColWidth < 0 Then
                        dColWidth = 0
                    End If

                    dWidth -= (iElementsCount * 2) * (oldColWidth - dColWidth)
                    oChartTopLeft.X = oChartTopLeft.X + ((iElementsCount * 2) * (oldColWidth - dColWidth))

                End If

                ' If shrinking the gaps was not enough, the label length itself is shortened until
                ' the first caption fits.
                While (oChartTopLeft.X + dHeightAdjustment + dColWidth) < 0 AndAlso dMargin > 0

                    dMargin -= 1
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    If bFlip Then
                        oBaseOrigin.Y -= dDiagWidth
                    Else
                        oBaseOrigin.Y += dDiagWidth
                    End If

                    oBaseOrigin.X = oBaseOrigin.X + dDiagWidth

                    dHeightAdjustment = (dRowHeight + (xTranslationForAngle(dAngle, dDepth) / 2)) - oBaseOrigin.X

                End While

                ' The label strip's height is removed from the bar area and the baseline moves up
                ' by it; with a 200-pixel panel and a 100-pixel strip the baseline goes from 195
                ' to 95.
                If bFlip Then
                    dHeight = dHeight - Math.Abs(oBaseOrigin.Y)
                    oChartTopLeft.Y = oChartTopLeft.Y + oBaseOrigin.Y
                Else
                    dHeight -= oBaseOrigin.Y
                    oChartTopLeft.Y += oBaseOrigin.Y
                End If

            Else
                ' Without angled captions only a flat band of label height is reserved; no
                ' captions are drawn in this case.
                dHeight -= dLabelHeight

                If bFlip Then
                    oChartTopLeft.Y -= dLabelHeight
                Else
                    oChartTopLeft.Y += dLabelHeight
                End If

                If bChartType3D Then
                    dHeightAdjustment = dRowHeight + (xTranslationForAngle(dAngle, dDepth)) + (dColWidth * 0.5)
                Else
                    dHeightAdjustment = dRowHeight + (xTranslationForAngle(dAngle, dDepth)) + dColWidth
                End If
            End If

            ' Finds the longest integer part among the labels (or the whole label, minus percent
            ' signs, when it has no separator) so one sample string can be measured for the label
            ' size.
            Dim iSpaceNeeded As Integer = 0
            For iIndex = 0 To iElementsCount - 1
                'Find out which element is longest and take the length of that element
                If aDataLabels(iIndex).Contains(".") Then
                    sDataLabel = aDataLabels(iIndex).Substring(0, aDataLabels(iIndex).IndexOf("."))
                ElseIf aDataLabels(iIndex).Contains(",") Then
                    sDataLabel = aDataLabels(iIndex).Substring(0, aDataLabels(iIndex).IndexOf(","))
                Else
                    sDataLabel = aDataLabels(iIndex)
                    sDataLabel = Replace(sDataLabel, "%", "")
                End If

                If sDataLabel.Length > iSpaceNeeded Then
                    iSpaceNeeded = sDataLabel.Length
                End If

            Next

            ' A run of zeros of that length, between 1 and 6, stands for the widest number.
            Select Case iSpaceNeeded
                Case 1
                    sDataLabel = "0"
                Case 2
                    sDataLabel = "00"
                Case 3
                    sDataLabel = "000"
                Case 4
                    sDataLabel = "0000"
                Case 5
                    sDataLabel = "00000"
                Case Else
                    sDataLabel = "000000"
            End Select

            'Add the % character to the string size if needed by the selected ChartInfo.eDataLabelFormat
            Select Case m_sChartInfo.eDataLabelFormat
                Case DataLabelFormat.AbsCount
                    oSize = oGraphics.MeasureString(sDataLabel, fntDisplayFont)
                Case DataLabelFormat.Per0Dec
                    oSize = oGraphics.MeasureString(sDataLabel & "%", fntDisplayFont)
                Case DataLabelFormat.Per1Dec
                    oSize = oGraphics.MeasureString(sDataLabel & ".0%", fntDisplayFont)
                Case DataLabelFormat.Per2Dec
                    oSize = oGraphics.MeasureString(sDataLabel & ".00%", fntDisplayFont)
            End Select

            ' Two label heights are kept free above the bars, so the tallest bar still has room
            ' for its label.
            Dim dWidthNeeded As Double = oSize.Width
            Dim dHeightNeeded As Double = oSize.Height
            dHeight -= (2 * Math.Abs(dHeightNeeded))
            ' Offset that centres a label over its bar, including half the 3D depth offset when
            ' present.
            Dim dFontOffset As Double = ((dRowHeight + xTranslationForAngle(dAngle, dDepth)) / 2) - (dWidthNeeded / 2)

            ' Fixed nudges per chart type and format; they are combined with the +10 added when
            ' labels are drawn, so in 2D the net shift is zero.
            If bChartType3D Then
                Select Case m_sChartInfo.eDataLabelFormat
                    Case DataLabelFormat.Per0Dec, DataLabelFormat.Per1Dec, DataLabelFormat.Per2Dec
                    Case DataLabelFormat.AbsCount
                        dFontOffset -= 5
                End Select
            Else
                Select Case m_sChartInfo.eDataLabelFormat
                    Case DataLabelFormat.AbsCount
                        dFontOffset -= 10
                    Case DataLabelFormat.Per0Dec
                        dFontOffset -= 10
                    Case DataLabelFormat.Per1Dec
                        dFontOffset -= 10
                    Case DataLabelFormat.Per2Dec
                        dFontOffset -= 10
                End Select
            End If

            ' Number of inner bar boundaries; each contributes two gaps to the base width.
            Dim iCount As Integer

            If iElementsCount > 1 Then
                iCount = iElementsCount - 1
            Else
                iCount = 0
            End If

            ' Total floor width: bars plus one gap on each side of every bar, which with the
            ' earlier example is 320 + 20 + 60 = 400 pixels.
            Dim dBaseWidth As Double = dRowHeight * iElementsCount + ((dColWidth * 2) + ((iCount * 2) * dColWidth))

            ' In 3D the upward projection of the depth is reserved too, so the back of the tallest
            ' bar stays inside the panel.
            If bChartType3D Then
                dHeight -= Math.Abs(yTranslationForAngle(dAngle, dDepth) + 2)
            Else
                dHeight -= 2
            End If

            If dHeight < 0 Then
                dHeight = 0
            End If

            ' Pixels per response: 200 pixels of height with a largest count of 8 gives 25, so a
            ' count of 3 draws 75 pixels tall. All-zero counts draw flat bars.
            If dElementMaxValue > 0 Then
                dRectWidth = dHeight / dElementMaxValue
            Else
                dRectWidth = 0
            End If


            ' Back corner of the floor, pushed along the depth direction 4 pixels beyond the bars'
            ' own depth so the floor extends behind them.
            oBaseOrigin = TranslatePoint(oChartTopLeft, dAngle, dDepth + 4)

            ' In 3D the floor is outlined, then filled light grey; the fill follows the outline,
            ' so it is painted over the outline's inner half.
            If bDrawBackRect Then
                If bChartType3D Then

                    oPath.AddLine(oChartTopLeft, New Point(oChartTopLeft.X + dBaseWidth, oChartTopLeft.Y))
                    oPath.AddLine(New Point(oBaseOrigin.X + dBaseWidth, oBaseOrigin.Y), oBaseOrigin)
                    oPath.AddLine(oChartTopLeft, oBaseOrigin)

                    Dim oPen As Pen = New Pen(Color.Black, 2)
                    If _UseAntiAliasing Then
                        oPen.Width = 1
                    End If

                    oGraphics.DrawPath(oPen, oPath)
                    oGraphics.FillPath(New SolidBrush(Color.LightGray), oPath)
                Else
                    oPath.AddLine(oChartTopLeft, New Point(oChartTopLeft.X + dBaseWidth, oChartTopLeft.Y))

                    Dim oPen As Pen = New Pen(Color.Black, 2)
                    oGraphics.DrawPath(oPen, oPath)
                End If
            End If

            ' Hit rectangles are rebuilt in bar order, so the mouse handler's list index is the
            ' answer index.
            oSeriesPaths.Clear()
            For iIndex = 0 To iElementsCount - 1
                If bFlip Then
                    ' Draw chart from the bottom up
                    Dim oRect As Rectangle = DrawRect(m_oElements(iIndex) * dRectWidth, dRowHeight, clrBrushes(iIndex), New Point(CInt(oChartTopLeft.X + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth), oChartTopLeft.Y - 1), dAngle, dDepth, oGraphics)
                    ' Each bar starts after i bars and 2i gaps plus one leading gap, e.g. bar 2
                    ' with 80-pixel bars and 10-pixel gaps starts 190 pixels from the left.
                    oSeriesPaths.Add(oRect)
                End If
            Next

            If bFlip Then
                If bChartType3D Then
                    dHeight = dHeight - Math.Abs(yTranslationForAngle(dAngle, dDepth)) + 2
                Else
                    dHeight += 2
                End If
            Else
                If bChartType3D Then
                    dHeight = dHeight + Math.Abs(yTranslationForAngle(dAngle, dDepth)) + 2
                Else
                    dHeight += 2
                End If
            End If

            ' Captions are drawn only when they are shown and angled; the flat-band case reserves
            ' space but draws none.
            If bShowAxisLabels Then
                If bAngleAxisLabels Then

                    Dim oLabelRect As RectangleF
                    Dim oMatrix As New Matrix

                    ' Calculate the bottom left point of the rotated rectangle.
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    ' Moves the anchor down to the bottom of the label strip; the strip's Y offset
                    ' is negative with the upward axis.
                    If bFlip Then
                        oChartTopLeft.Y -= oBaseOrigin.Y
                    End If

                    ' Right-aligned, no-wrap text in a box of the margin's length, so after
                    ' rotation the end of each caption meets its bar.
                    Dim oFormat As New StringFormat(StringFormatFlags.NoWrap)
                    oFormat.Alignment = StringAlignment.Far
                    oFormat.LineAlignment = StringAlignment.Near

                    If bChartType3D Then

                        For iIndex = 0 To iElementsCount - 1
                            oPath.Reset()

                            oMatrix.Reset()
                            ' Box for one caption: anchored half a bar left of the bar's start,
                            ' shifted by the height adjustment and the rotated label height; 3D
                            ' uses the full band height and 2D half of it.
                            oLabelRect = New RectangleF(CSng(oChartTopLeft.X - (dRowHeight * 0.5) + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), CSng(oChartTopLeft.Y), CSng(dMargin), CSng(dLabelHeight))

                            oPath.AddString(m_oAxisLabels(iIndex), fntDisplayFont.FontFamily, CInt(fntDisplayFont.Style), fntDisplayFont.Size, oLabelRect, oFormat)
                            ' Rotates the caption path by -45 degrees about the box's top-left
                            ' point, which makes it rise toward the upper right.
                            oMatrix.RotateAt(-45, New Point(CInt(oChartTopLeft.X - (dRowHeight * 0.5) + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), oChartTopLeft.Y))
                            oPath.Transform(oMatrix)

                            oGraphics.FillPath(Brushes.Black, oPath)
                        Next

                    Else

                        For iIndex = 0 To iElementsCount - 1
                            oPath.Reset()
                            oMatrix.Reset()

                            oLabelRect = New RectangleF(CSng(oChartTopLeft.X - (dRowHeight * 0.5) + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), CSng(oChartTopLeft.Y), CSng(dMargin), CSng(dLabelHeight / 2))

                            oPath.AddString(m_oAxisLabels(iIndex), fntDisplayFont.FontFamily, CInt(fntDisplayFont.Style), fntDisplayFont.Size, oLabelRect, oFormat)
                            oMatrix.RotateAt(-45, New Point(CInt(oChartTopLeft.X - (dRowHeight * 0.5) + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), oChartTopLeft.Y))
                            oPath.Transform(oMatrix)

                            oGraphics.FillPath(Brushes.Black, oPath)
                        Next

                    End If

                    ' Restores the baseline that was moved down for captions.
                    oChartTopLeft.Y += oBaseOrigin.Y

                End If
            End If

            ' Data labels sit one label height above the top of each bar.
            oChartTopLeft.Y = oChartTopLeft.Y - dHeightNeeded
            Dim oBrush As New SolidBrush(Color.Black)

            For iIndex = 0 To iElementsCount - 1
                If bFlip Then
                    ' Bar top is the baseline minus count times pixels per count; the 3D depth
                    ' projection (negative with the upward axis) lifts the label above the top
                    ' face.
                    oGraphics.DrawString(aDataLabels(iIndex), fntDisplayFont, oBrush, CSng(oChartTopLeft.X + (iIndex * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dFontOffset + 10 + m_LabelOffset), CSng(oChartTopLeft.Y - (m_oElements(iIndex) * dRectWidth) + yTranslationForAngle(dAngle, dDepth) - 1))
                End If
            Next

            oBrush.Dispose()

            Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Draws the main and linked questions as pairs of bars in each answer slot. The layout matches
    ''' DrawChart but with two bars per slot; captions are always laid out at an angle; each series
    ''' may be scaled separately in percent modes; and labels come from DetermineDataLabels.
    ''' </summary>
    Private Sub DrawDualCharts(ByRef oGraphics As Graphics)

        ' Without a linked question this is the same as the single chart.
        If Microsoft.VisualBasic.IsNothing(m_oLinkedQuestion) Then
            DrawChart(oGraphics)
            Exit Sub
        End If

        Dim fntDisplayFont As Font = DisplayFont

        Dim bChartType3D As Boolean = False
        If ChartType = TPAWChartType.Chart3D Then
            bChartType3D = True
        End If

        Dim iIndex As Integer
        ' Always True, so the angled-caption layout is always reserved here, while the captions
        ' themselves are drawn only if ShowAxisLabels is on.
        Dim bShowAxisLabels2 As Boolean = True
        Dim dRowHeight As Double
        Dim dColWidth As Double
        Dim dDepth As Double
        Dim dAngle As Double
        Dim oSize As New SizeF

        oSize = New SizeF

        Dim iElementsCount As Integer = m_oElements.Length

        Dim dElementMaxValue As Double
        Dim dElement1MaxValue As Double
        Dim dElement2MaxValue As Double
        Dim dElementAdjustedMaxValue As Double

        If _UseAntiAliasing Then
            oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        End If

        Dim oPath As New Drawing2D.GraphicsPath

        ' The longer of the two count arrays sets the slot count; each access below checks its own
        ' array length.
        iElementsCount = IIf(m_oElements.Length < m_oElements2.Length, m_oElements2.Length, m_oElements.Length)

        ' Separate maxima per series are needed for the percent scaling; the overall maximum pads
        ' the absolute labels.
        For iIndex = 0 To iElementsCount - 1
            Dim dCurrentElementValue As Double
            If iIndex < m_oElements.Length Then
                dCurrentElementValue = m_oElements(iIndex)
                If dCurrentElementValue > dElement1MaxValue Then
                    dElement1MaxValue = dCurrentElementValue
                End If
            End If

            If iIndex < m_oElements2.Length Then
                dCurrentElementValue = m_oElements2(iIndex)
                If dCurrentElementValue > dElement2MaxValue Then
                    dElement2MaxValue = dCurrentElementValue
                End If
            End If

        Next

        dElementMaxValue = IIf(dElement1MaxValue > dElement2MaxValue, dElement1MaxValue, dElement2MaxValue)


        ' Label arrays match their own count arrays, not the slot count.
        Dim aDataLabels(m_oElements.Length - 1) As String
        Dim aDataLabels2(m_oElements2.Length - 1) As String

        ' Both series use the overall maximum for the absolute-count pad width so their labels
        ' line up.
        DetermineDataLabels(aDataLabels, m_oElements, dElementMaxValue, m_oDivisor)
        DetermineDataLabels(aDataLabels2, m_oElements2, dElementMaxValue, m_oDivisor2)

        Dim oChartTopLeft As New Point
        Dim oBaseOrigin As New Point

        Dim dHeight As Double = pnlChartDisplay.Height
        Dim dWidth As Double = pnlChartDisplay.Width
        Dim dRectWidth As Double
        Dim dMargin As Double
        Dim dBaseMarginMult As Double
        Dim dLabelHeight As Double
        Dim bDrawBackRect As Boolean

        ' Leaves room at the bottom for btnToggle, plus 20 pixels more in 2D, unless UseFullHeight
        ' is set.
        If Not UseFullHeight Then
            If bChartType3D Then
                dHeight -= btnToggle.Height
            Else
                dHeight -= (btnToggle.Height + 20)
            End If
        End If


        If bChartType3D Then
            dAngle = 35
            dBaseMarginMult = 0.333333
            bDrawBackRect = True
        Else
            dAngle = 0
            bDrawBackRect = False
        End If

        If iElementsCount >= 1 Then

            If bFlip Then

                oChartTopLeft = New Point(5, CInt(dHeight - 5))
                oBaseOrigin = oZeroPoint

            Else
                oChartTopLeft = New Point(5, 5)
                oBaseOrigin = oZeroPoint

            End If

            If dRowHeight = 0 Then

                If bChartType3D Then
                    ' Each slot holds two bars, so the share is divided over twice the slots: 400
                    ' pixels and 3 slots in 2D gives about 53 pixels per bar.
                    dRowHeight = dWidth * 0.85 / (iElementsCount * 2)
                    dRowHeight -= (dRowHeight / (((1 + dBaseMarginMult) / dBaseMarginMult)))
                Else
                    dRowHeight = dWidth * 0.8 / (iElementsCount * 2)
                End If

                If dRowHeight > (Screen.PrimaryScreen.WorkingArea.Width * 0.15) Then
                    dRowHeight = Screen.PrimaryScreen.WorkingArea.Width * 0.15
                End If

            End If

            If bChartType3D Then
                dDepth = (dRowHeight * dBaseMarginMult)
                dWidth = (dWidth - Math.Abs(TranslatePoint(oZeroPoint, dAngle, dDepth).X()) + 2)
            End If

            ' Gaps are counted per slot, not per bar, so the pair of bars in a slot touch each
            ' other.
            If (((iElementsCount * 2) * dRowHeight) < dWidth) Then
                dColWidth = (dWidth - ((iElementsCount * 2) * dRowHeight)) / (iElementsCount * 2)
            End If

            For iIndex = 0 To iElementsCount - 1
                ' Captions exist only for the main question's answers, so slots beyond them are
                ' skipped when measuring.
                If iIndex < m_oAxisLabels.Length Then
                    oSize = oGraphics.MeasureString(m_oAxisLabels(iIndex), fntDisplayFont)

                    If oSize.Width > dMargin Then
                        dMargin = oSize.Width
                    End If

                    If oSize.Height > dLabelHeight Then
                        dLabelHeight = oSize.Height
                    End If
                End If
            Next

            dLabelHeight += 25
            dMargin += 60

            Dim dHeightAdjustment As Double
            Dim dDiagWidth As Double
            ' Same margin-shrinking and first-caption fitting as in DrawChart, but gap arithmetic
            ' uses two bars per slot.
            If bShowAxisLabels2 Then
                dDiagWidth = Math.Sqrt(((dLabelHeight ^ 2) / 2))
                oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                If bFlip Then
                    oBaseOrigin.Y = oBaseOrigin.Y - dDiagWidth
                Else
                    oBaseOrigin.Y = oBaseOrigin.Y + dDiagWidth
                End If

                oBaseOrigin.X = oBaseOrigin.X + dDiagWidth

                While (Math.Abs(oBaseOrigin.Y) > (dHeight * 0.5) AndAlso dMargin > 0)
                    dMargin -= 1
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    If bFlip Then
                        oBaseOrigin.Y = oBaseOrigin.Y - dDiagWidth
                    Else
                        oBaseOrigin.Y = oBaseOrigin.Y + dDiagWidth
                    End If

                    oBaseOrigin.X = oBaseOrigin.X + dDiagWidth
                End While

                dHeightAdjustment = (dRowHeight + (xTranslationForAngle(dAngle, dDepth) / 2)) - oBaseOrigin.X

                If (oChartTopLeft.X + dHeightAdjustment + dColWidth) < 0 And dColWidth > 0 Then

                    Dim oldColWidth As Double = dColWidth
                    dColWidth = ((dWidth - ((iElementsCount * 2) * dRowHeight) + dHeightAdjustment + dColWidth) / (iElementsCount * 2))
                    If dColWidth < 0 Then
                        dColWidth = 0
                    End If

                    dWidth = dWidth - (((iElementsCount * 2) * (oldColWidth - dColWidth)))
                    oChartTopLeft.X = oChartTopLeft.X + (((iElementsCount * 2) * (oldColWidth - dColWidth)))

                End If

                While (oChartTopLeft.X + dHeightAdjustment + dColWidth) < 0 AndAlso dMargin > 0

                    dMargin -= 1
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    If bFlip Then
                        oBaseOrigin.Y = oBaseOrigin.Y - dDiagWidth
                    Else
                        oBaseOrigin.Y = oBaseOrigin.Y + dDiagWidth
                    End If

                    oBaseOrigin.X = oBaseOrigin.X + dDiagWidth

                    dHeightAdjustment = (dRowHeight + (xTranslationForAngle(dAngle, dDepth) / 2)) - oBaseOrigin.X

                End While

                If bFlip Then
                    dHeight = dHeight - Math.Abs(oBaseOrigin.Y)
                    oChartTopLeft.Y = oChartTopLeft.Y + oBaseOrigin.Y
                Else
                    dHeight = dHeight - oBaseOrigin.Y
                    oChartTopLeft.Y = oChartTopLeft.Y + oBaseOrigin.Y
                End If

            Else
                dHeight -= dLabelHeight

                If bFlip Then
                    oChartTopLeft.Y = oChartTopLeft.Y - dLabelHeight
                Else
                    oChartTopLeft.Y = oChartTopLeft.Y + dLabelHeight
                End If

                If bChartType3D Then
                    dHeightAdjustment = dRowHeight + (xTranslationForAngle(dAngle, dDepth)) + (dColWidth * 0.5)
                Else
                    dHeightAdjustment = dRowHeight + (xTranslationForAngle(dAngle, dDepth)) + dColWidth
                End If
            End If

            Dim iSpaceNeeded As Integer = 0
            Dim sDataLabel As String

            ' Unlike DrawChart, the full label length (padding and percent sign included) is used,
            ' and only the main series' labels are considered.
            For iIndex = 0 To aDataLabels.Length - 1
                sDataLabel = aDataLabels(iIndex)
                If sDataLabel.Length > iSpaceNeeded Then
                    iSpaceNeeded = sDataLabel.Length
                End If
            Next


            Select Case iSpaceNeeded
                Case 1
                    sDataLabel = "0"
                Case 2
                    sDataLabel = "00"
                Case 3
                    sDataLabel = "000"
                Case 4
                    sDataLabel = "0000"
                Case 5
                    sDataLabel = "00000"
                Case Else
                    sDataLabel = "000000"
            End Select

            ' In edit mode every label is "0", so a single zero is measured.
            If m_bEditMode Then
                sDataLabel = "0"
            End If

            'Add the % character to the string size if needed by the selected ChartInfo.eDataLabelFormat
            Select Case m_sChartInfo.eDataLabelFormat
                Case DataLabelFormat.AbsCount
                    oSize = oGraphics.MeasureString(sDataLabel, fntDisplayFont)
                Case DataLabelFormat.Per0Dec
                    oSize = oGraphics.MeasureString(sDataLabel & "%", fntDisplayFont)
                Case DataLabelFormat.Per1Dec
                    oSize = oGraphics.MeasureString(sDataLabel & ".0%", fntDisplayFont)
                Case DataLabelFormat.Per2Dec
                    oSize = oGraphics.MeasureString(sDataLabel & ".00%", fntDisplayFont)
            End Select

            Dim dWidthNeeded As Double = oSize.Width
            Dim dHeightNeeded As Double = oSize.Height
            dHeight -= (2 * Math.Abs(dHeightNeeded))
            Dim dFontOffset As Double = ((dRowHeight + xTranslationForAngle(dAngle, dDepth)) / 2) - (dWidthNeeded / 2)

            If bChartType3D Then
                Select Case m_sChartInfo.eDataLabelFormat
                    Case DataLabelFormat.Per0Dec, DataLabelFormat.Per1Dec, DataLabelFormat.Per2Dec
                    Case DataLabelFormat.AbsCount
                        dFontOffset -= 5
                End Select
            Else
                ' 2D nudges per format; these differ from DrawChart's and combine with the +10
                ' added when labels are drawn.
                Select Case m_sChartInfo.eDataLabelFormat
                    Case DataLabelFormat.AbsCount
                        dFontOffset -= 10
                    Case DataLabelFormat.Per0Dec
                        dFontOffset -= 15
                    Case DataLabelFormat.Per2Dec
                        dFontOffset -= 15
                End Select
            End If

            Dim iCount As Integer

            If iElementsCount > 1 Then
                iCount = iElementsCount - 1
            Else
                iCount = 0
            End If

            ' Floor width: two bars per slot plus one gap on each side of every slot.
            Dim dBaseWidth As Double = dRowHeight * 2 * iElementsCount + ((dColWidth * 2) + ((iCount * 2) * dColWidth))

            If bChartType3D Then
                dHeight = dHeight - Math.Abs(yTranslationForAngle(dAngle, dDepth) + 2)
            Else
                dHeight = dHeight - 2
            End If

            If dHeight < 0 Then
                dHeight = 0
            End If

            ' In absolute mode both series share one pixels-per-count scale. In percent modes the
            ' series with the higher peak percentage fills the full height and the other is scaled
            ' so peak heights keep their percentage ratio.
            If dElementMaxValue > 0 Then

                If m_sChartInfo.eDataLabelFormat = DataLabelFormat.AbsCount Then
                    dRectWidth = dHeight / dElementMaxValue
                    dElementAdjustedMaxValue = dHeight / dElementMaxValue
                Else
                    ' Example: series one peaks at 8 of 10 (0.8) and series two at 3 of 6 (0.5);
                    ' with 160 pixels, series one uses 20 per count (peak 160) and series two
                    ' about 33.3 per count, so its peak is 100, which is 0.5/0.8 of 160.
                    Dim dRatio1 As Double = (dElement1MaxValue / Me.m_oDivisor)
                    Dim dRatio2 As Double = (dElement2MaxValue / Me.m_oDivisor2)

                    If dRatio1 > dRatio2 Then
                        dRectWidth = dHeight / dElement1MaxValue
                        If dElement2MaxValue > 0 Then dElementAdjustedMaxValue = ((dHeight * (dRatio2 / dRatio1)) / dElement2MaxValue)
                    Else
                        dElementAdjustedMaxValue = dHeight / dElement2MaxValue
                        If dElement1MaxValue > 0 Then dRectWidth = ((dHeight * (dRatio1 / dRatio2)) / dElement1MaxValue)
                    End If

                End If

            Else
                dRectWidth = 0
            End If

            oBaseOrigin = TranslatePoint(oChartTopLeft, dAngle, dDepth + 4)

            If bDrawBackRect Then
                If bChartType3D Then

                    oPath.AddLine(oChartTopLeft, New Point(CInt(oChartTopLeft.X + dBaseWidth), oChartTopLeft.Y))
                    oPath.AddLine(New Point(CInt(oBaseOrigin.X + dBaseWidth), oBaseOrigin.Y), oBaseOrigin)
                    oPath.AddLine(oChartTopLeft, oBaseOrigin)

                    Dim oPen As Pen = New Pen(Color.Black, 2)
                    If _UseAntiAliasing Then
                        oPen.Width = 1
                    End If

                    oGraphics.DrawPath(oPen, oPath)
                    oGraphics.FillPath(New SolidBrush(Color.LightGray), oPath)
                Else
                    oPath.AddLine(oChartTopLeft, New Point(CInt(oChartTopLeft.X + dBaseWidth), oChartTopLeft.Y))

                    Dim oPen As Pen = New Pen(Color.Black, 2)
                    oGraphics.DrawPath(oPen, oPath)
                End If
            End If
            ' Holds the last bar drawn in a slot, which becomes that slot's hit rectangle.
            Dim oRect As Rectangle

            oSeriesPaths.Clear()
            For iIndex = 0 To iElementsCount - 1
                If bFlip Then
                    Dim dValue As Double = 0
                    Dim dBarWidth As Double = dRowHeight
                    ' Slot i starts after i pairs of bars and 2i gaps plus one leading gap.
                    Dim dNewPointX As Double = oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth
                    Dim oPoint As Point = New Point(dNewPointX, oChartTopLeft.Y - 1)

                    ' The linked question's bar comes first in the slot, in dual colour 0.
                    If iIndex < m_oElements2.Length Then
                        dValue = (m_oElements2(iIndex) * dElementAdjustedMaxValue)
                        oRect = DrawRect(dValue, dBarWidth, _DualChartColors(0), oPoint, dAngle, dDepth, oGraphics)
                    End If

                    ' The main question's bar is placed one bar width to the right, in dual colour
                    ' 1.
                    If iIndex < m_oElements.Length Then
                        oPoint.X = oPoint.X + dRowHeight
                        dValue = (m_oElements(iIndex) * dRectWidth)
                        oRect = DrawRect(dValue, dBarWidth, _DualChartColors(1), oPoint, dAngle, dDepth, oGraphics)
                    End If


                    ' When the main series has a value in this slot, its bar is what gets recorded
                    ' for hit testing.
                    oSeriesPaths.Add(oRect)
                End If
            Next


            If bFlip Then
                If bChartType3D Then
                    dHeight = dHeight - Math.Abs(yTranslationForAngle(dAngle, dDepth)) + 2
                Else
                    dHeight = dHeight + 2
                End If
            Else
                If bChartType3D Then
                    dHeight = dHeight + Math.Abs(yTranslationForAngle(dAngle, dDepth)) + 2
                Else
                    dHeight = dHeight + 2
                End If
            End If

            ' Captions are drawn only when ShowAxisLabels is on, but their space was reserved
            ' regardless.
            If _ShowAxisLabels Then
                If bShowAxisLabels2 Then


                    Dim oLabelRect As RectangleF
                    Dim oMatrix As New Matrix

                    ' Calculate the bottom left point of the rotated rectangle.
                    oBaseOrigin = TranslatePoint(oZeroPoint, 45, dMargin)

                    If bFlip Then
                        oChartTopLeft.Y = oChartTopLeft.Y - oBaseOrigin.Y
                    End If

                    Dim oFormat As New StringFormat(StringFormatFlags.NoWrap)
                    oFormat.Alignment = StringAlignment.Far
                    oFormat.LineAlignment = StringAlignment.Near

                    If bChartType3D Then

                        ' One caption per main-question answer, anchored at the start of its slot.
                        For iIndex = 0 To m_oAxisLabels.Length - 1
                            oPath.Reset()
                            oMatrix.Reset()
                            oLabelRect = New RectangleF(CSng((oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth)), CSng(oChartTopLeft.Y), CSng(dMargin), CSng(dLabelHeight))


                            oPath.AddString(m_oAxisLabels(iIndex), fntDisplayFont.FontFamily, CInt(fntDisplayFont.Style), fntDisplayFont.Size, oLabelRect, oFormat)
                            oMatrix.RotateAt(-45, New Point(CInt(oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), oChartTopLeft.Y))
                            oPath.Transform(oMatrix)

                            oGraphics.FillPath(Brushes.Black, oPath)
                        Next

                    Else

                        For iIndex = 0 To m_oAxisLabels.Length - 1
                            oPath.Reset()
                            oMatrix.Reset()
                            oLabelRect = New RectangleF(CSng((oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth)), CSng(oChartTopLeft.Y), CSng(dMargin), CSng(dLabelHeight / 2))

                            oPath.AddString(m_oAxisLabels(iIndex), fntDisplayFont.FontFamily, CInt(fntDisplayFont.Style), fntDisplayFont.Size, oLabelRect, oFormat)
                            oMatrix.RotateAt(-45, New Point(CInt(oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dHeightAdjustment + dDiagWidth), oChartTopLeft.Y))
                            oPath.Transform(oMatrix)

                            oGraphics.FillPath(Brushes.Black, oPath)
                        Next
                    End If

                    oChartTopLeft.Y = oChartTopLeft.Y + oBaseOrigin.Y

                End If
            End If

            oChartTopLeft.Y = oChartTopLeft.Y - dHeightNeeded
            ' Hidden each time the dual chart is drawn.
            lblChartToggle.Visible = False

            ' Main-series labels are placed over the second bar of the slot and linked-series
            ' labels over the first, each at its own scaled bar height.
            For iIndex = 0 To iElementsCount - 1
                If bFlip Then
                    If iIndex < aDataLabels.Length Then
                        oGraphics.DrawString(aDataLabels(iIndex), fntDisplayFont, Brushes.Black, CSng(oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dFontOffset + 10 + dRowHeight), CSng(oChartTopLeft.Y - (m_oElements(iIndex) * dRectWidth) + yTranslationForAngle(dAngle, dDepth) - 1))
                    End If

                    If iIndex < aDataLabels2.Length Then
                        oGraphics.DrawString(aDataLabels2(iIndex), fntDisplayFont, Brushes.Black, CSng(oChartTopLeft.X + (iIndex * 2 * dRowHeight) + (iIndex * 2 * dColWidth) + dColWidth + dFontOffset + 10 + m_LabelOffset), CSng(oChartTopLeft.Y - (m_oElements2(iIndex) * dElementAdjustedMaxValue) + yTranslationForAngle(dAngle, dDepth) - 1))
                    End If
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Draws one bar from a baseline point and returns its hit rectangle. A zero angle and depth
    ''' (or a projection that rounds to no movement) gives a flat 2D rectangle; otherwise a 3D prism
    ''' with front, top and side faces. dHeight is the bar's length in pixels and dWidth its width.
    ''' </summary>
    Private Function DrawRect(ByVal dHeight As Double, ByVal dWidth As Double, ByVal oColor As Color, ByVal oOrigin As Point, ByVal dAngle As Double, ByVal dDepth As Double, ByRef oGraphics As Graphics) As Rectangle

        Dim oTopLeft As Point
        Dim oTopRight As Point
        Dim oBottomRight As Point
        Dim oBottomLeft As Point
        Dim oBackRight As Point
        Dim oBackLeft As Point
        Dim oNewOrigin As Point
        Dim oPath As New Drawing2D.GraphicsPath
        Dim oReturnRect As Rectangle

        Dim shadedColor As New Color


        ' Darker shade at 70% of each channel for the 3D gradient's far end; for example a channel
        ' of 128 becomes 90.
        shadedColor = Color.FromArgb(CType(oColor.R * 0.7, Integer), CType(oColor.G * 0.7, Integer), CType(oColor.B * 0.7, Integer))

        oNewOrigin = oOrigin
        ' Back corner of the bar, offset along the depth direction; in 2D it stays at the origin.
        If Not (dAngle = 0) Or Not (dDepth = 0) Then
            oNewOrigin = TranslatePoint(oOrigin, dAngle, dDepth)
        End If

        ' Equal points mean no visible depth, so the bar is drawn as a flat rectangle.
        If oNewOrigin.X = oOrigin.X AndAlso oNewOrigin.Y = oOrigin.Y Then
            'No 3D effect = 2D Chart
            If Me.Height <> 0 Then
                ' With the upward axis the rectangle rises from the origin: origin (15,195), width
                ' 80, height 75 spans Y 120 to 195.
                If bflip Then
                    oTopRight = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)
                    oBottomRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y - dHeight))
                    oBottomLeft = New Point(oOrigin.X, CInt(oOrigin.Y - dHeight))
                Else
                    oTopRight = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)
                    oBottomRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y + dHeight))
                    oBottomLeft = New Point(oOrigin.X, CInt(oOrigin.Y + dHeight))
                End If
            Else
                If bflip Then
                    oTopRight = New Point(CInt(oOrigin.X + Me.Width), oOrigin.Y)
                End If
            End If
            Dim oRect As RectangleF
            ' Fill area for the brush, made from the bar's corners; a zero count yields zero
            ' height.
            oRect = New RectangleF(oBottomLeft.X, oBottomLeft.Y, oBottomRight.X - oBottomLeft.X, oTopRight.Y - oBottomRight.Y)

            ' A zero-height bar becomes a 2-pixel line in the bar's colour; the gradient brush,
            ' which needs a non-empty rectangle, is built only for bars with height.
            If oRect.Height = 0 Then
                Dim oPoints1(4) As PointF
                oPoints1(0) = oOrigin
                oPoints1(1) = oTopRight
                oPoints1(2) = oBottomRight
                oPoints1(3) = oBottomLeft
                oPoints1(4) = oOrigin

                oPath.AddLines(oPoints1)
                Dim oPen As Pen = New Pen(oColor, 2)
                oGraphics.DrawPath(oPen, oPath)
            Else
                ' Both gradient ends are the same colour, so 2D bars are filled solid and outlined
                ' in black.
                Dim oBrush As LinearGradientBrush = New LinearGradientBrush(oRect, oColor, oColor, LinearGradientMode.Vertical)
                Dim oPoints(4) As PointF
                oPoints(0) = oOrigin
                oPoints(1) = oTopRight
                oPoints(2) = oBottomRight
                oPoints(3) = oBottomLeft
                oPoints(4) = oOrigin

                oPath.AddLines(oPoints)
                Dim oPen As Pen = New Pen(Color.Black, 2)
                oGraphics.DrawPath(oPen, oPath)
                oGraphics.FillPath(oBrush, oPath)
            End If

            ' The hit rectangle spans the bar's width from the top of the panel down to the
            ' baseline, so a click above a short bar still hits it.
            oReturnRect = New Rectangle(oOrigin.X, 0, CInt(dWidth), oOrigin.Y)
        Else
            'Must be a 3D chart
            If bFlip Then
                ' Corners by coordinate: the baseline right end, that point moved back along the
                ' depth, the back top-right and back top-left corners, and the front top-left and
                ' top-right corners.
                oTopRight = New Point(CInt(oOrigin.X + dWidth), oOrigin.Y)
                oBackRight = New Point(CInt(oNewOrigin.X + dWidth), oNewOrigin.Y)
                oTopLeft = New Point(CInt(oNewOrigin.X + dWidth), CInt(oNewOrigin.Y - dHeight))
                oBackLeft = New Point(oNewOrigin.X, CInt(oNewOrigin.Y - dHeight))
                oBottomLeft = New Point(oOrigin.X, CInt(oOrigin.Y - dHeight))
                oBottomRight = New Point(CInt(oOrigin.X + dWidth), CInt(oOrigin.Y - dHeight))

                ' The gradient runs vertically from the bar colour at the top to the shaded colour
                ' at the bottom.
                Dim oRect As New RectangleF(oBottomLeft.X, oBackLeft.Y, oTopLeft.X - oBottomLeft.X, oTopRight.Y - oTopLeft.Y)
                Dim oBrush As New LinearGradientBrush(oRect, oColor, shadedColor, LinearGradientMode.Vertical)
                ' Outer outline of the prism, closed back at the origin.
                Dim oPoints(6) As PointF
                oPoints(0) = oOrigin
                oPoints(1) = oTopRight
                oPoints(2) = oBackRight
                oPoints(3) = oTopLeft
                oPoints(4) = oBackLeft
                oPoints(5) = oBottomLeft
                oPoints(6) = oOrigin

                oPath.AddLines(oPoints)
                Dim oPen As Pen = New Pen(Color.Black, 2)
                If _UseAntiAliasing Then
                    oPen.Width = 1
                End If
                ' The fill is painted before the outline so the outline stays fully visible.
                oGraphics.FillPath(oBrush, oPath)
                oGraphics.DrawPath(oPen, oPath)
                oPath.Reset()

                ' Inner edges where the front face meets the top and side faces, drawn after the
                ' fill so they sit on top.
                oPath.AddLine(oBottomLeft, oBottomRight)
                oPath.AddLine(oTopRight, oBottomRight)
                oPath.AddLine(oBottomRight, oTopLeft)
                oGraphics.DrawPath(oPen, oPath)

                ' Hit rectangle widened by the depth's horizontal offset so clicks on the side
                ' face count too.
                oReturnRect = New Rectangle(oOrigin.X, 0, CInt(dWidth + (oNewOrigin.X - oOrigin.X)), oOrigin.Y)
            End If
        End If

        Return oReturnRect

    End Function

    ''' <summary>
    ''' Moves a point a given length in the direction dAngle degrees above the x axis. cb works out
    ''' to sin(90°) = 1, so the offset is (cos a · L, sin a · L). With the upward axis, 35 degrees
    ''' and length 21.25 from the origin gives (17, -12), and 45 degrees with length 160 gives (113,
    ''' -113).
    ''' </summary>
    Private Function TranslatePoint(ByVal oPoint As Point, ByVal dAngle As Single, ByVal dLength As Double) As Point

        Dim dAngle2 As Single = 90 - dAngle
        Dim ab, cb, ac As Double
        Dim oReturnPoint As Point

        ' The third angle of a right triangle whose other angles are dAngle and 90 - dAngle is
        ' always the right angle, so this sine is 1.
        cb = Math.Sin(Math.PI - DegreesToRadians(dAngle) - DegreesToRadians(dAngle2))
        ab = Math.Sin(DegreesToRadians(dAngle))
        ac = Math.Sin(DegreesToRadians(dAngle2))

        Dim x, y As Double

        x = (ac / cb) * dLength
        y = (ab / cb) * dLength

        ' With the upward axis the vertical offset is subtracted so the point moves up the screen.
        If bFlip Then
            oReturnPoint = New Point(CInt(oPoint.X + x), CInt(oPoint.Y - y))
        Else
            oReturnPoint = New Point(CInt(oPoint.X + x), CInt(oPoint.Y + y))
        End If

        Return oReturnPoint

    End Function

    ''' <summary>
    ''' Horizontal part of the depth offset; zero for 2D so it adds nothing to widths and label
    ''' centring.
    ''' </summary>
    Private Function xTranslationForAngle(ByVal dAngle As Double, ByVal dLength As Double) As Double

        If dAngle <> 0 Then
            Return TranslatePoint(oZeroPoint, dAngle, dLength).X
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Vertical part of the depth offset; negative with the upward axis, used to lift labels and
    ''' reserve height in 3D.
    ''' </summary>
    Private Function yTranslationForAngle(ByVal dAngle As Double, ByVal dLength As Double) As Double

        If dAngle <> 0 Then
            Return TranslatePoint(oZeroPoint, dAngle, dLength).Y
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Multiplies by pi/180 in single precision.
    ''' </summary>
    Private Function DegreesToRadians(ByVal siDegree As Single) As Single
        Return CSng(0.017453292519943295 * (siDegree))
    End Function

    ''' <summary>
    ''' Builds the table view inside pnlFIBDisplay: five rows in each of columns 0, 1, 4 and 5, with
    ''' captions in the even columns and counts in the odd ones. This fills all ten slots of both
    ''' label arrays.
    ''' </summary>
    Private Sub DrawText()

        Dim oPanel As Panel
        Dim oLabel As Label
        Dim iIndex As Integer
        Dim iIndex2 As Integer
        Dim iLabel1Index As Integer
        Dim iLabel2Index As Integer

        ' Jumping from 2 to 4 skips columns 2 and 3, so the columns used are 0, 1, 4 and 5.
        For iIndex = 0 To 5

            ' The column counter changes within the loop, so later columns still get placed
            ' correctly.
            If iIndex = 2 Then
                iIndex = 4
            End If

            For iIndex2 = 0 To 4
                ' Even rows get white cells and odd rows light grey, giving striped rows;
                ' otherwise both branches build the same label.
                If iIndex2 = 0 Or iIndex2 Mod 2 = 0 Then

                    oPanel = New Panel
                    oPanel.BackColor = Color.White
                    oPanel.Dock = DockStyle.Fill


                    oLabel = New Label
                    oLabel.Dock = DockStyle.Fill

                    ' Column 0 fills caption slots 0 to 4 and column 4 slots 5 to 9; columns 1 and
                    ' 5 do the same for counts.
                    If iIndex Mod 2 = 0 Then
                        oAnswerLabels(iLabel1Index) = oLabel
                        oLabel.TextAlign = ContentAlignment.MiddleLeft

                        If iLabel1Index <= m_oAxisLabels.Length - 1 Then
                            oLabel.Text = Trim(m_oAxisLabels(iLabel1Index))
                        End If
                    Else
                        oCountLabels(iLabel2Index) = oLabel
                        oLabel.TextAlign = ContentAlignment.MiddleRight

                        ' Slots beyond the available data are left with an empty label so the
                        ' table keeps its ten rows.
                        If iLabel2Index <= m_oElements.Length - 1 Then
                            oLabel.Text = m_oElements(iLabel2Index)
                        End If
                    End If

                    oLabel.Font = TableFont
                    oPanel.Controls.Add(oLabel)
                    pnlFIBDisplay.Controls.Add(oPanel, iIndex, iIndex2)

                Else
                    oPanel = New Panel
                    oPanel.BackColor = Color.WhiteSmoke
                    oPanel.Dock = DockStyle.Fill

                    oLabel = New Label
                    oLabel.Anchor = (((AnchorStyles.Top Or AnchorStyles.Bottom) _
                                      Or AnchorStyles.Left) _
                                      Or AnchorStyles.Right)
                    oLabel.Dock = DockStyle.Fill

                    If iIndex Mod 2 = 0 Then
                        oAnswerLabels(iLabel1Index) = oLabel

                        oLabel.TextAlign = ContentAlignment.MiddleLeft

                        If iLabel1Index <= m_oAxisLabels.Length - 1 Then
                            oLabel.Text = Trim(m_oAxisLabels(iLabel1Index))
                        End If
                    Else
                        oCountLabels(iLabel2Index) = oLabel

                        oLabel.TextAlign = ContentAlignment.MiddleRight

                        If iLabel2Index <= m_oElements.Length - 1 Then
                            oLabel.Text = m_oElements(iLabel2Index)
                        End If
                    End If

                    oLabel.Font = TableFont
                    oPanel.Controls.Add(oLabel)
                    pnlFIBDisplay.Controls.Add(oPanel, iIndex, iIndex2)

                End If

                ' Each column type keeps its own running index across both of its columns.
                If iIndex Mod 2 = 0 Then
                    iLabel1Index += 1
                Else
                    iLabel2Index += 1
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the ten table cells with current captions and counts, blanking unused rows. All
    ''' ten slots in both arrays must already hold labels, as DrawText leaves them.
    ''' </summary>
    Private Sub UpdateText()

        Dim iIndex As Integer

        For iIndex = 0 To 9
            oAnswerLabels(iIndex).Font = TableFont
            oCountLabels(iIndex).Font = TableFont

            ' Row count follows the captions, so the counts array must be at least as long as the
            ' captions array.
            If iIndex < m_oAxisLabels.Length Then
                oAnswerLabels(iIndex).Text = m_oAxisLabels(iIndex)
                oCountLabels(iIndex).Text = m_oElements(iIndex)
            Else
                oAnswerLabels(iIndex).Text = String.Empty
                oCountLabels(iIndex).Text = String.Empty
            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies LeaderBoard to the UI: sets the mode-menu checks, then shows exactly one of the
    ''' chart, table or leaderboard panels (or the no-data label) and enables buttons and menus to
    ''' suit.
    ''' </summary>
    Public Sub DisplayControls()

        Select Case Me.LeaderBoard

            Case TPLeaderBoard.None

                mnuNone.Checked = True
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = False

                If m_oQuestion IsNot Nothing Then

                    ' Short-answer and numeric questions use the text table, refreshed through
                    ' UpdateText.
                    If m_oQuestion.TPQuestionType = TTQuestionType.ShortAnswer OrElse m_oQuestion.TPQuestionType = TTQuestionType.Numeric Then
                        pnlChartDisplay.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlFIBDisplay.Visible = True

                        lblNoData.Visible = False
                        lblNoData.SendToBack()

                        cmsRightClick.Enabled = False
                        cmsToggle.Enabled = False
                        btnEditMode.Visible = False
                        lblChartToggle.Visible = False

                        btnToggle.Visible = False
                        cboLink.Visible = False
                        lblComparative.Visible = False

                        UpdateText()
                    ElseIf m_oQuestion.TPQuestionType = TTQuestionType.Essay Then
                        ' Essays have no chart or table; only the no-data label shows.
                        pnlFIBDisplay.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlChartDisplay.Visible = False

                        lblNoData.Visible = True
                        lblNoData.BringToFront()

                        cmsRightClick.Enabled = False
                        cmsToggle.Enabled = False

                        btnEditMode.Visible = False
                        lblChartToggle.Visible = False
                        btnToggle.Visible = False
                        cboLink.Visible = False
                        lblComparative.Visible = False
                    Else

                        pnlFIBDisplay.Visible = False
                        pnlLeaderBoard.Visible = False
                        pnlChartDisplay.Visible = True

                        lblNoData.Visible = False
                        lblNoData.SendToBack()

                        ' A link index of 0 or -1 is treated as no comparison, leaving the chart
                        ' editable; any other choice disables editing, the right-click menu and
                        ' the display-mode button.
                        If cboLink.SelectedIndex = 0 OrElse cboLink.SelectedIndex = -1 Then
                            cmsToggle.Enabled = True
                            cmsRightClick.Enabled = True
                            btnToggle.Visible = True
                            btnEditMode.Visible = True
                        Else
                            cmsToggle.Enabled = True
                            cmsRightClick.Enabled = False
                            btnEditMode.Enabled = False
                            btnChangeDisplay.Enabled = False
                            btnToggle.Enabled = True
                            btnEditMode.Selected = False
                        End If

                    End If

                Else
                    ' With no question, everything is hidden except the no-data label, and the
                    ' link combo is disabled.
                    pnlChartDisplay.Visible = False
                    pnlFIBDisplay.Visible = False
                    pnlLeaderBoard.Visible = False

                    lblNoData.Visible = True
                    lblNoData.BringToFront()

                    cmsRightClick.Enabled = False
                    cmsToggle.Enabled = False
                    btnEditMode.Visible = False
                    lblChartToggle.Visible = False
                    btnToggle.Visible = False

                    cboLink.Enabled = False

                End If

            Case TPLeaderBoard.TeamLeaderBoard

                ' Leaderboard modes set the control's Text to a localized title and show only the
                ' leaderboard panel.
                Me.Text = My.Resources.Localization.TeamLeaderboard
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = True
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = False

                pnlChartDisplay.Visible = False
                pnlFIBDisplay.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                btnToggle.Visible = False
                btnEditMode.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False

            Case TPLeaderBoard.ParticipantLeaderBoard

                Me.Text = My.Resources.Localization.ParticipantLeaderboard
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = False
                mnuPartLeaderBoard.Checked = True

                pnlChartDisplay.Visible = False
                pnlFIBDisplay.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                mnuPartLeaderBoard.Checked = True
                btnToggle.Visible = False
                btnEditMode.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False

            Case TPLeaderBoard.FastestResponders

                Me.Text = My.Resources.Localization.FastestResponders
                mnuNone.Checked = False
                mnuTeamLeaderboard.Checked = False
                mnuFastestResponders.Checked = True
                mnuPartLeaderBoard.Checked = False

                pnlChartDisplay.Visible = False
                pnlFIBDisplay.Visible = False
                pnlLeaderBoard.Visible = True
                pnlLeaderBoard.BringToFront()
                mnuFastestResponders.Checked = True
                btnToggle.Visible = False
                btnEditMode.Visible = False
                lblChartToggle.Visible = False
                cboLink.Visible = False

        End Select

    End Sub

    Private Sub PopulateParticipantLeaderboard()


    End Sub

    Private Sub PopulateFastestResponders()

    End Sub

    Private Sub PopulateTeamLeaderBoard()

    End Sub

    ''' <summary>
    ''' Selecting item 0 returns to the no-comparison state that DisplayControls checks for.
    ''' </summary>
    Private Sub ResetLinkComboIndex()
        If Me.cboLink.Items.Count > 0 Then
            Me.cboLink.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Start-up state: 2D chart, no axis labels, and the same bold font for chart and table.
    ''' </summary>
    Private Sub SetDefaults()
        Me.ChartType = TPAWChartType.Chart2D
        Me.DisplayFont = New Font("Segoe UI", 10, FontStyle.Bold)
        Me.TableFont = New Font("Segoe UI", 10, FontStyle.Bold)
        Me.ShowAxisLabels = False
        Me.AngleAxisLabels = False

        ' Every bar starts grey; PopulateChartData replaces these from the answers' value types.
        Me.ChartColors(0) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(1) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(2) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(3) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(4) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(5) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(6) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(7) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(8) = Color.FromArgb(128, 128, 128)
        Me.ChartColors(9) = Color.FromArgb(128, 128, 128)

    End Sub

    ''' <summary>
    ''' Shortens captions longer than 15 characters to 12 characters taken from index 1 plus "...",
    ''' giving exactly 15 characters; shorter captions are unchanged.
    ''' </summary>
    Private Sub TrimAnswers()

        Dim iIndex As Integer

        If m_oAxisLabels IsNot Nothing Then
            For iIndex = 0 To m_oAxisLabels.Length - 1
                If m_oAxisLabels(iIndex).Length > 15 Then
                    m_oAxisLabels(iIndex) = m_oAxisLabels(iIndex).Substring(1, 12) & "..."
                End If
            Next
        End If
    End Sub

#Region "EventCode"
    ''' <summary>
    ''' Flips the clicked answer between correct and incorrect, makes every unmarked answer
    ''' explicitly incorrect, rescores the question and repaints. It depends on iAnswerCorrect
    ''' having been set by the mouse handler.
    ''' </summary>
    Private Sub ToggleCorIncor()

        With CType(m_oQuestion, ITTMultiChoiceQuestion)
            Dim iIndex As Integer

            ' iAnswerCorrect is one-based, so the answer index is one less; a value of 0 would
            ' fail here.
            If m_oQuestion IsNot Nothing AndAlso .MultichoiceBase.Answers(iAnswerCorrect - 1) IsNot Nothing Then

                If .MultichoiceBase.Answers(iAnswerCorrect - 1).ValueType = TTValueType.Correct Then
                    .MultichoiceBase.Answers(iAnswerCorrect - 1).ValueType = TTValueType.Incorrect
                Else
                    .MultichoiceBase.Answers(iAnswerCorrect - 1).ValueType = TTValueType.Correct
                End If

                ' Once any answer is marked, unmarked ones become incorrect so the scoring sees a
                ' complete key.
                For iIndex = 0 To .AnswerCount - 1
                    If .MultichoiceBase.Answers(iIndex).ValueType = TTValueType.NoValue Then
                        .MultichoiceBase.Answers(iIndex).ValueType = TTValueType.Incorrect
                    End If
                Next

                ' Rescoring follows the change so results reflect the new key.
                m_oQuestion.Score()

                Me.Refresh()
            End If

        End With
    End Sub

#End Region

    ''' <summary>
    ''' Returns a copy of the text of the same length, with every control character such as a tab or
    ''' newline turned into a space.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String

        Dim iCounter As Integer
        Dim sSBuilder As StringBuilder = New StringBuilder

        For iCounter = 0 To SpecialCharString.Length - 1
            If Char.IsControl(SpecialCharString(iCounter)) = False Then
                sSBuilder.Append(SpecialCharString(iCounter).ToString)
            Else
                sSBuilder.Append(" ")
            End If
        Next

        Return sSBuilder.ToString()

    End Function

    ''' <summary>
    ''' Fills oDataLabels with one label per count. Edit mode gives "0" everywhere; the absolute
    ''' format pads counts to the digit width of dElementMaxValue; the percent formats round
    ''' count/divisor to two, three or four decimals, scale by 100, pad to 3, 5 or 6 characters and
    ''' add "%". The label array must be at least as long as oElements.
    ''' </summary>
    Public Sub DetermineDataLabels(ByRef oDataLabels() As String, ByVal oElements() As Double, ByRef dElementMaxValue As Double, ByVal oDivisor As Integer)
        Dim i As Integer

        ' Edit mode ignores the format and hides all values.
        If m_bEditMode Then
            For i = 0 To oElements.Length - 1
                oDataLabels(i) = "0"
            Next
            Exit Sub
        End If

        Dim iStringPadPerc As Integer
        Dim iStringPadPerc2 As Integer

        Select Case m_sChartInfo.eDataLabelFormat
            Case DataLabelFormat.AbsCount
                ' With a maximum of 125 the width is 3, so a count of 7 becomes "  7".
                Dim iLargestNumCharacterCount As Integer = CInt(dElementMaxValue).ToString.Length
                For i = 0 To oElements.Length - 1
                    oDataLabels(i) = CInt(oElements(i))
                    oDataLabels(i) = oDataLabels(i).PadLeft(iLargestNumCharacterCount, " "c)
                Next
                Exit Sub

            ' Each format sets the rounding precision and the padded width; for example 1 of 4
            ' becomes " 25%", and 1 of 8 becomes " 12.5%" with one decimal or "  12.5%" with two.
            Case DataLabelFormat.Per0Dec
                iStringPadPerc = 3
                iStringPadPerc2 = 2
            Case DataLabelFormat.Per1Dec
                iStringPadPerc = 5
                iStringPadPerc2 = 3
            Case DataLabelFormat.Per2Dec
                iStringPadPerc = 6
                iStringPadPerc2 = 4
        End Select

        For i = 0 To oElements.Length - 1
            If oDivisor = 0 Then
                oDataLabels(i) = "0"
            Else
                ' A zero divisor gives "0" before padding; otherwise the ratio is rounded first
                ' and scaled after.
                oDataLabels(i) = (Math.Round(Val(oElements(i) / oDivisor), iStringPadPerc2) * 100)
            End If
            oDataLabels(i) = oDataLabels(i).PadLeft(iStringPadPerc, " "c)
            oDataLabels(i) = oDataLabels(i) & "%"
        Next

    End Sub

    ''' <summary>
    ''' The control paints itself, in one pass, double-buffered, reducing flicker while bars redraw.
    ''' </summary>
    Private Sub TTChart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Context-menu action after a right-click on a bar: marks that answer correct (never toggles),
    ''' turns unmarked answers incorrect and rescores, without repainting.
    ''' </summary>
    Private Sub SetAsCorrectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetAsCorrectToolStripMenuItem.Click
        If m_oQuestion IsNot Nothing Then
            If CanGraphData(m_oQuestion.TPQuestionType) Then
                With CType(m_oQuestion, ITTMultiChoiceQuestion)
                    Dim iIndex As Integer

                    If .MultichoiceBase.Answers(iAnswerCorrect - 1) IsNot Nothing Then
                        .MultichoiceBase.Answers(iAnswerCorrect - 1).ValueType = TTValueType.Correct

                        For iIndex = 0 To .AnswerCount - 1
                            If .MultichoiceBase.Answers(iIndex).ValueType = TTValueType.NoValue Then
                                .MultichoiceBase.Answers(iIndex).ValueType = TTValueType.Incorrect
                            End If
                        Next
                        m_oQuestion.Score()
                    End If

                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the toggle menu just below the button, aligned with its left edge.
    ''' </summary>
    Private Sub btnToggle_Click1(ByVal sender As Object, ByVal e As EventArgs) Handles btnToggle.Click
        cmsToggle.Show(Me, New Point(btnToggle.Location.X, btnToggle.Location.Y + btnToggle.Height), ToolStripDropDownDirection.BelowRight)
    End Sub

    Private Sub btnChangeDisplay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeDisplay.Click
        cmsChangeDisplay.Show(Me, New Point(btnChangeDisplay.Location.X, btnChangeDisplay.Location.Y + btnChangeDisplay.Height), ToolStripDropDownDirection.BelowRight)
    End Sub

    ''' <summary>
    ''' Toggles edit mode; while it is on, the toggle and display-mode buttons are disabled and a
    ''' click on a bar flips that answer instead of opening the menu.
    ''' </summary>
    Private Sub btnEditMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditMode.Click

        If m_bEditMode Then
            btnToggle.Enabled = True
            btnChangeDisplay.Enabled = True
            btnEditMode.Selected = False
            m_bEditMode = False
        Else
            btnToggle.Enabled = False
            btnChangeDisplay.Enabled = False
            btnEditMode.Selected = True
            m_bEditMode = True
        End If

        If m_oQuestion IsNot Nothing Then
            ' Repopulates from the current question with no link and no participant filter, which
            ' drops any linked question.
            PopulateChartData(m_oQuestion, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Each format handler sets the shared label format, checks only its own menu item and
    ''' repaints; nothing needs repopulating because labels are built at paint time.
    ''' </summary>
    Private Sub PercentageNoDecimalPlacesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PercentageNoDecimalPlacesToolStripMenuItem.Click
        m_sChartInfo.eDataLabelFormat = DataLabelFormat.Per0Dec
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = True
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = False
        pnlChartDisplay.Refresh()
    End Sub

    Private Sub PercentageOneDecimalPlaceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PercentageOneDecimalPlaceToolStripMenuItem.Click
        m_sChartInfo.eDataLabelFormat = DataLabelFormat.Per1Dec
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = True
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = False
        pnlChartDisplay.Refresh()
    End Sub

    Private Sub PercentageTwoDecimalPlacesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PercentageTwoDecimalPlacesToolStripMenuItem.Click
        m_sChartInfo.eDataLabelFormat = DataLabelFormat.Per2Dec
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = True
        AbsoluteCountToolStripMenuItem.Checked = False
        pnlChartDisplay.Refresh()
    End Sub

    Private Sub AbsoluteCountToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AbsoluteCountToolStripMenuItem.Click
        m_sChartInfo.eDataLabelFormat = DataLabelFormat.AbsCount
        PercentageNoDecimalPlacesToolStripMenuItem.Checked = False
        PercentageOneDecimalPlaceToolStripMenuItem.Checked = False
        PercentageTwoDecimalPlacesToolStripMenuItem.Checked = False
        AbsoluteCountToolStripMenuItem.Checked = True
        pnlChartDisplay.Refresh()
    End Sub

    ''' <summary>
    ''' Maps a click to a bar using the hit rectangles from the last paint, only when no linked
    ''' question is shown. In edit mode a left or right click toggles that answer directly;
    ''' otherwise a right click opens the context menu with a caption for that answer.
    ''' </summary>
    Private Sub pnlChartDisplay_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlChartDisplay.MouseDown

        Dim bDown As Boolean = False
        Dim Index As Integer

        If m_oLinkedQuestion Is Nothing Then
            If m_bEditMode = True Then
                If e.Button = Windows.Forms.MouseButtons.Right OrElse e.Button = Windows.Forms.MouseButtons.Left Then
                    ' The first rectangle containing the point wins; leaving the loop early keeps
                    ' Index at that bar.
                    For Index = 0 To oSeriesPaths.Count - 1
                        If oSeriesPaths(Index).Contains(e.X, e.Y) Then
                            bDown = True
                            Exit For
                        End If
                    Next

                    If bDown Then
                        ' Stored one-based for ToggleCorIncor and the set-as-correct handler.
                        iAnswerCorrect = Index + 1
                        ToggleCorIncor()
                    End If
                End If
            Else
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    For Index = 0 To oSeriesPaths.Count - 1
                        If oSeriesPaths(Index).Contains(e.X, e.Y) Then
                            bDown = True
                            Exit For
                        End If
                    Next

                    If bDown Then
                        Dim oQuestion As ITTMultiChoiceQuestion = CType(m_oQuestion, ITTMultiChoiceQuestion)

                        iAnswerCorrect = Index + 1

                        If oQuestion IsNot Nothing Then
                            ' The menu caption offers to mark the answer incorrect if it is
                            ' already correct and correct otherwise, with the one-based answer
                            ' number inserted through the localized template.
                            If oQuestion.MultichoiceBase.Answers(Index).IsCorrect Then
                                cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkAnswerIncorrect, (Index + 1).ToString)
                            Else
                                cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkAnswerCorrect, (Index + 1).ToString)
                            End If
                        Else
                            cmsRightClick.Items(0).Text = Common.DisplayString(My.Resources.Localization.MarkAnswerCorrect, (Index + 1).ToString)
                        End If

                        ' The menu appears at the click position, given in this control's
                        ' coordinates.
                        cmsRightClick.Show(Me, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Redraws from the stored data on every paint; nothing is drawn for non-graphable types or
    ''' when no question is set.
    ''' </summary>
    Private Sub pnlChartDisplay_Paint(sender As Object, e As PaintEventArgs) Handles pnlChartDisplay.Paint
        If m_oQuestion IsNot Nothing Then
            If CanGraphData(m_oQuestion.TPQuestionType) Then
                If m_oLinkedQuestion Is Nothing Then
                    DrawChart(e.Graphics)
                Else
                    DrawDualCharts(e.Graphics)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sizes the no-data text in one-pixel font steps: first growing it until it fills at least 80%
    ''' of the label's width, then shrinking until it is no more than 90%. For a 300-pixel label,
    ''' the text ends up between 240 and 270 pixels wide when a font size falls in that range.
    ''' </summary>
    Private Sub lblNoData_Paint(sender As Object, e As PaintEventArgs)

        Dim oSize As SizeF
        oSize = e.Graphics.MeasureString(lblNoData.Text, lblNoData.Font, New SizeF(2000, lblNoData.Font.Size))

        ' Each step creates a new pixel-unit font one size larger and measures again.
        While (oSize.Width / lblNoData.Width) < 0.8
            lblNoData.Font = New Font(lblNoData.Font.FontFamily, lblNoData.Font.Size + 1, lblNoData.Font.Style, GraphicsUnit.Pixel)
            oSize = e.Graphics.MeasureString(lblNoData.Text, lblNoData.Font, New SizeF(2000, lblNoData.Font.Size))
        End While

        ' Any overshoot from growing is undone one size at a time.
        While (oSize.Width / lblNoData.Width) > 0.9
            lblNoData.Font = New Font(lblNoData.Font.FontFamily, lblNoData.Font.Size - 1, lblNoData.Font.Style, GraphicsUnit.Pixel)
            oSize = e.Graphics.MeasureString(lblNoData.Text, lblNoData.Font, New SizeF(2000, lblNoData.Font.Size))
        End While

    End Sub

#Region " cms click handlers "

    ''' <summary>
    ''' Leaderboard switches share a pattern: suspend layout, set the menu checks and mode, run the
    ''' populate step for that mode, apply DisplayControls, then resume layout.
    ''' </summary>
    Private Sub mnuFastestResponders_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFastestResponders.Click
        Me.SuspendLayout()

        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = True
        btnChangeDisplay.Selected = True

        Me.LeaderBoard = TPLeaderBoard.FastestResponders

        PopulateFastestResponders()
        DisplayControls()

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Back to the normal chart: DisplayControls runs first to show the right panel, then the chart
    ''' is repopulated without a link or participant filter.
    ''' </summary>
    Private Sub mnuNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNone.Click
        Me.SuspendLayout()

        mnuNone.Checked = True
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = False

        Me.LeaderBoard = TPLeaderBoard.None
        DisplayControls()

        If m_oQuestion IsNot Nothing Then
            PopulateChartData(m_oQuestion, Nothing, Nothing)
        End If

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Sets the participant leaderboard mode and shows its panel.
    ''' </summary>
    Private Sub mnuPartLeaderBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPartLeaderBoard.Click
        Me.SuspendLayout()

        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = False
        mnuPartLeaderBoard.Checked = True
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = True

        LeaderBoard = TPLeaderBoard.ParticipantLeaderBoard

        PopulateParticipantLeaderboard()
        DisplayControls()

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Sets the team leaderboard mode and shows its panel.
    ''' </summary>
    Private Sub mnuTeamLeaderboard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTeamLeaderboard.Click
        Me.SuspendLayout()

        mnuNone.Checked = False
        mnuTeamLeaderboard.Checked = True
        mnuPartLeaderBoard.Checked = False
        mnuFastestResponders.Checked = False
        btnChangeDisplay.Selected = True

        LeaderBoard = TPLeaderBoard.TeamLeaderBoard
        PopulateTeamLeaderBoard()
        DisplayControls()

        Me.ResumeLayout()
    End Sub

#End Region

End Class
