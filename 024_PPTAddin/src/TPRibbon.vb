' Builds the add-in's Office ribbon customization as an XML document in memory and returns it as
' one string. The single function creates a customUI root with one tab. It then fills five groups
' (content, participants, polling, sessions and preferences) and an optional testing group with
' menus, buttons, drop-downs and boxes. Control attributes name callback methods that Office calls
' by name, so these strings must stay in step with the handlers that answer them. Part of the tree
' depends on state read at call time: PPApp.Version, the UI culture of the current thread and
' g_oSettings.IsDebugMode.
Imports System.Xml
Imports System.IO
Imports System.Threading

''' <summary>
''' The module holds no fields. Each call builds a fresh XmlDocument, so repeated calls return
''' independent strings that reflect the culture, version and debug setting in force at that moment.
''' </summary>
Module TPRibbon
    ''' <summary>
    ''' Office lays out ribbon children in document order, so the order of the AppendChild calls
    ''' below is the order in which groups and controls appear. Every My.Resources.Localization
    ''' value is read when this runs, so labels follow the resource culture active at that time;
    ''' nothing is cached between calls.
    ''' </summary>
    Public Function CreateRibbonXML() As String
        ' Every element below is created by this one document, because an XmlElement can only be
        ' appended into the XmlDocument that created it.
        Dim xRibbonDoc As New XmlDocument()

        ' The root element of the customization. The tree under it is assembled first, and the
        ' root is attached to the document only near the end of the function.
        Dim xCustomUIElement As XmlElement = xRibbonDoc.CreateElement("customUI")
        ' Office only recognises the markup when the root carries this customUI schema namespace;
        ' changing the string would stop the whole tab from loading.
        xCustomUIElement.SetAttribute("xmlns", "http://schemas.microsoft.com/office/2006/01/customui")
        ' onLoad names the method Office calls after loading this markup, passing it the ribbon UI
        ' object. Any later refresh of the get* callbacks used throughout this document depends on
        ' that object being kept by the handler.
        xCustomUIElement.SetAttribute("onLoad", "OnLoad")

        Dim xRibbonElement As XmlElement = xRibbonDoc.CreateElement("ribbon")
        ' The value "false" keeps PowerPoint's built-in tabs and adds this tab beside them; "true"
        ' would hide the built-in ribbon.
        xRibbonElement.SetAttribute("startFromScratch", "false")
        xCustomUIElement.AppendChild(xRibbonElement)

        ' The tabs container, the only child of the ribbon element; the single custom tab goes
        ' inside it.
        Dim xTabs As XmlElement = xRibbonDoc.CreateElement("tabs")
        xRibbonElement.AppendChild(xTabs)

        ' The one custom tab that owns every group built below. customUI ids must be unique across
        ' the whole document, so no later control may reuse "DraleZa.Tab".
        Dim xTabElement As XmlElement = xRibbonDoc.CreateElement("tab")
        xTabElement.SetAttribute("id", "DraleZa.Tab")
        ' The default label is the product name from the assembly information, kept as is unless
        ' the version check below replaces it.
        xTabElement.SetAttribute("label", My.Application.Info.ProductName)
        ' If reading PPApp.Version throws, the empty Catch ignores the exception, and the
        ' mixed-case label set on the line above stays in place. Ribbon building then carries on.
        Try
            ' Only the version values 14 and 15 get an upper-case tab label. For a product name
            ' "Abc", the label becomes "ABC" for those two values and stays "Abc" for any other
            ' value.
            If PPApp.Version = 14 OrElse PPApp.Version = 15 Then
                ' ToUpper without arguments uses the current culture's casing rules, so the
                ' upper-cased result can differ between cultures; under Turkish rules, for
                ' example, "i" maps to a dotted capital I.
                xTabElement.SetAttribute("label", My.Application.Info.ProductName.ToUpper())
            End If
        Catch ex As Exception
        End Try
        ' callbackGetVisible is the visibility callback shared by most controls in this document.
        ' Office passes the control it is asking about, so that one handler must tell the controls
        ' apart by their id strings, and renaming an id here changes what the handler receives.
        xTabElement.SetAttribute("getVisible", "callbackGetVisible")

        ' The tab is attached before its groups exist. Groups appended to xTabElement later still
        ' land in the tree, because the tab is already a child of xTabs.
        xTabs.AppendChild(xTabElement)

        'Content
        Dim xContentGroup As XmlElement = xRibbonDoc.CreateElement("group")
        ' This group is appended first, so it is the leftmost group on the tab. The groups follow
        ' in the order Content, Participants, Polling, Sessions, Preferences, and then Testing
        ' when that group is added.
        xContentGroup.SetAttribute("id", "Content.Group")
        xContentGroup.SetAttribute("label", My.Resources.Localization.Content)
        xContentGroup.SetAttribute("getVisible", "callbackGetVisible")
        ' A group's image is what Office shows when the group collapses into a single button for
        ' lack of ribbon width; the shared callbackGetImage supplies it by control id.
        xContentGroup.SetAttribute("getImage", "callbackGetImage")
        xTabElement.AppendChild(xContentGroup)

        ' The "New" menu lists question types. The menu itself has no onAction; the buttons
        ' appended into it each carry their own handler name.
        Dim xInsertNewMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertNewMenu.SetAttribute("id", "NewContent")
        xInsertNewMenu.SetAttribute("label", My.Resources.Localization.NewText)
        xInsertNewMenu.SetAttribute("description", My.Resources.Localization.NewText)
        xInsertNewMenu.SetAttribute("screentip", My.Resources.Localization.InsertNewQuestion)
        ' The supertip is built by DisplayString from a localized template together with the
        ' literal "PowerPoint"; the result is fixed into the markup at this point.
        xInsertNewMenu.SetAttribute("supertip", DisplayString(My.Resources.Localization.InsertNewQuestionDescription, "PowerPoint"))
        ' Size "large" only applies to controls placed directly in a group. Buttons nested inside
        ' the menu do not take this attribute, which is why none of them set it.
        xInsertNewMenu.SetAttribute("size", "large")
        xInsertNewMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertNewMenu.SetAttribute("getVisible", "callbackGetVisible")
        xContentGroup.AppendChild(xInsertNewMenu)

        ' The first entry of the New menu. The question-type buttons that follow share one
        ' pattern: an id, a localized label and screentip, an onAction handler name, and the
        ' shared image and visibility callbacks.
        Dim xInsertNewMultipleChoiceButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewMultipleChoiceButton.SetAttribute("id", "MultipleChoice")
        xInsertNewMultipleChoiceButton.SetAttribute("label", My.Resources.Localization.MultipleChoice)
        xInsertNewMultipleChoiceButton.SetAttribute("screentip", My.Resources.Localization.MultipleChoice)
        ' Handler names mostly follow "control" plus the id, but not always (for example
        ' ResultSlide uses controlInsertResultSlide and SaveButton uses controlSave). When looking
        ' for a handler, search for the onAction string itself rather than deriving it from the
        ' id.
        xInsertNewMultipleChoiceButton.SetAttribute("onAction", "controlMultipleChoice")
        xInsertNewMultipleChoiceButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewMultipleChoiceButton.SetAttribute("getVisible", "callbackGetVisible")
        ' Appending to xInsertNewMenu rather than xContentGroup is what puts the button inside the
        ' drop menu; moving it to the group would turn it into a standalone ribbon button.
        xInsertNewMenu.AppendChild(xInsertNewMultipleChoiceButton)

        Dim xInsertNewShortAnswerButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewShortAnswerButton.SetAttribute("id", "ShortAnswer")
        xInsertNewShortAnswerButton.SetAttribute("label", My.Resources.Localization.ShortAnswer)
        xInsertNewShortAnswerButton.SetAttribute("screentip", My.Resources.Localization.ShortAnswer)
        xInsertNewShortAnswerButton.SetAttribute("onAction", "controlShortAnswer")
        xInsertNewShortAnswerButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewShortAnswerButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewShortAnswerButton)

        ' Word cloud sits third in the New menu. Like the other entries, it only does something if
        ' a public method with the exact name in onAction exists and takes the ribbon control
        ' argument Office passes.
        Dim xInsertNewWordCloudButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewWordCloudButton.SetAttribute("id", "WordCloud")
        xInsertNewWordCloudButton.SetAttribute("label", My.Resources.Localization.WordCloud)
        xInsertNewWordCloudButton.SetAttribute("screentip", My.Resources.Localization.WordCloud)
        xInsertNewWordCloudButton.SetAttribute("onAction", "controlWordCloud")
        xInsertNewWordCloudButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewWordCloudButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewWordCloudButton)


        ' The button id "NumericResponse" is what the shared image and visibility callbacks
        ' receive for this entry.
        Dim xInsertNewNumericButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewNumericButton.SetAttribute("id", "NumericResponse")
        xInsertNewNumericButton.SetAttribute("label", My.Resources.Localization.NumericResponse)
        xInsertNewNumericButton.SetAttribute("screentip", My.Resources.Localization.NumericResponse)
        xInsertNewNumericButton.SetAttribute("onAction", "controlNumericResponse")
        xInsertNewNumericButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewNumericButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewNumericButton)

        Dim xInsertNewHotSpotButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewHotSpotButton.SetAttribute("id", "HotSpot")
        xInsertNewHotSpotButton.SetAttribute("label", My.Resources.Localization.HotSpot)
        xInsertNewHotSpotButton.SetAttribute("screentip", My.Resources.Localization.HotSpot)
        xInsertNewHotSpotButton.SetAttribute("onAction", "controlHotSpot")
        xInsertNewHotSpotButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewHotSpotButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewHotSpotButton)

        ' The true/false entry repeats the same attribute set; a new question type copied from
        ' this block must receive a fresh id, or Office rejects the duplicate.
        Dim xInsertNewTrueFalseButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewTrueFalseButton.SetAttribute("id", "TrueFalse")
        xInsertNewTrueFalseButton.SetAttribute("label", My.Resources.Localization.TrueFalse)
        xInsertNewTrueFalseButton.SetAttribute("screentip", My.Resources.Localization.TrueFalse)
        xInsertNewTrueFalseButton.SetAttribute("onAction", "controlTrueFalse")
        xInsertNewTrueFalseButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewTrueFalseButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewTrueFalseButton)


        ' The essay entry follows the same pattern as the entries before it, with its own
        ' controlEssay handler name.
        Dim xInsertNewEssayButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewEssayButton.SetAttribute("id", "Essay")
        xInsertNewEssayButton.SetAttribute("label", My.Resources.Localization.Essay)
        xInsertNewEssayButton.SetAttribute("screentip", My.Resources.Localization.Essay)
        xInsertNewEssayButton.SetAttribute("onAction", "controlEssay")
        xInsertNewEssayButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewEssayButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewEssayButton)


        Dim xInsertNewDemographicButton As XmlElement = xRibbonDoc.CreateElement("button")
        ' From this entry on, Demographic, PriorityRanking and Likert carry a supertip with a
        ' longer localized tip instead of a screentip, so their hover text is the descriptive tip.
        xInsertNewDemographicButton.SetAttribute("id", "DemographicAssignment")
        xInsertNewDemographicButton.SetAttribute("label", My.Resources.Localization.Demographic)
        xInsertNewDemographicButton.SetAttribute("supertip", My.Resources.Localization.DemographicAssignmentTip)
        xInsertNewDemographicButton.SetAttribute("onAction", "controlDemographicAssignment")
        xInsertNewDemographicButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewDemographicButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewDemographicButton)

        ' Priority ranking follows the same layout as the demographic entry, with its own
        ' PriorityRankingTip resource.
        Dim xInsertNewPriorityButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewPriorityButton.SetAttribute("id", "PriorityRanking")
        xInsertNewPriorityButton.SetAttribute("label", My.Resources.Localization.PriorityRanking)
        xInsertNewPriorityButton.SetAttribute("supertip", My.Resources.Localization.PriorityRankingTip)
        xInsertNewPriorityButton.SetAttribute("onAction", "controlPriorityRanking")
        xInsertNewPriorityButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewPriorityButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewPriorityButton)

        ' Likert is the last entry that every culture sees. In non-English UI cultures, the New
        ' menu ends here.
        Dim xInsertNewLikertButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNewLikertButton.SetAttribute("id", "Likert")
        xInsertNewLikertButton.SetAttribute("label", My.Resources.Localization.Likert)
        xInsertNewLikertButton.SetAttribute("supertip", My.Resources.Localization.LikertTip)
        xInsertNewLikertButton.SetAttribute("onAction", "controlLikert")
        xInsertNewLikertButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNewLikertButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertNewMenu.AppendChild(xInsertNewLikertButton)


        ' The Ice Breaker submenu is added only when the current thread's UI culture has the
        ' two-letter language "en". Both "en-US" and "en-GB" qualify; "fr-FR" does not, and then
        ' the Analogy and WordScramble handlers cannot be reached from the ribbon.
        If Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
            ' A menu appended inside another menu becomes a cascading submenu. Here it is the last
            ' item of the New menu, after Likert.
            Dim xInsertNewIceBreakerMenu As XmlElement = xRibbonDoc.CreateElement("menu")
            xInsertNewIceBreakerMenu.SetAttribute("id", "IceBreaker")
            xInsertNewIceBreakerMenu.SetAttribute("label", My.Resources.Localization.IceBreaker)
            xInsertNewIceBreakerMenu.SetAttribute("supertip", My.Resources.Localization.IceBreakerTip)
            xInsertNewIceBreakerMenu.SetAttribute("getImage", "callbackGetImage")
            xInsertNewIceBreakerMenu.SetAttribute("getVisible", "callbackGetVisible")
            ' Because this is appended to xInsertNewMenu after all the question buttons, the
            ' submenu is the last item in the New menu.
            xInsertNewMenu.AppendChild(xInsertNewIceBreakerMenu)

            ' Analogy goes into the Ice Breaker submenu, not directly into the New menu; its
            ' getVisible callback is only consulted when that submenu exists.
            Dim xInsertNewAnalogyButton As XmlElement = xRibbonDoc.CreateElement("button")
            xInsertNewAnalogyButton.SetAttribute("id", "Analogy")
            xInsertNewAnalogyButton.SetAttribute("label", My.Resources.Localization.Analogy)
            xInsertNewAnalogyButton.SetAttribute("screentip", My.Resources.Localization.Analogy)
            xInsertNewAnalogyButton.SetAttribute("onAction", "controlAnalogy")
            xInsertNewAnalogyButton.SetAttribute("getImage", "callbackGetImage")
            xInsertNewAnalogyButton.SetAttribute("getVisible", "callbackGetVisible")
            xInsertNewIceBreakerMenu.AppendChild(xInsertNewAnalogyButton)

            ' WordScramble is the second and final item of the English-only submenu.
            Dim xInsertNewWordScrambleButton As XmlElement = xRibbonDoc.CreateElement("button")
            xInsertNewWordScrambleButton.SetAttribute("id", "WordScramble")
            xInsertNewWordScrambleButton.SetAttribute("label", My.Resources.Localization.WordScramble)
            xInsertNewWordScrambleButton.SetAttribute("screentip", My.Resources.Localization.WordScramble)
            xInsertNewWordScrambleButton.SetAttribute("onAction", "controlWordScramble")
            xInsertNewWordScrambleButton.SetAttribute("getImage", "callbackGetImage")
            xInsertNewWordScrambleButton.SetAttribute("getVisible", "callbackGetVisible")
            xInsertNewIceBreakerMenu.AppendChild(xInsertNewWordScrambleButton)
        End If

        ' The large Objects menu holds six submenus (CAI, Charts, Countdown, Grids, Prompt, Stats)
        ' and one direct button. Its getEnabled callback, getEnabledReadOnly, decides for the
        ' whole menu at once: disabling a menu makes everything inside it unreachable.
        Dim xInsertObjectsMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertObjectsMenu.SetAttribute("id", "Objects")
        xInsertObjectsMenu.SetAttribute("label", My.Resources.Localization.Objects)
        xInsertObjectsMenu.SetAttribute("screentip", My.Resources.Localization.InsertObject)
        xInsertObjectsMenu.SetAttribute("supertip", My.Resources.Localization.InsertObjectDescription)
        xInsertObjectsMenu.SetAttribute("size", "large")
        xInsertObjectsMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertObjectsMenu.SetAttribute("getVisible", "callbackGetVisible")
        ' getEnabledReadOnly is shared with the ConvertToPicture button in the Tools menu, so one
        ' condition enables or disables both controls together.
        xInsertObjectsMenu.SetAttribute("getEnabled", "getEnabledReadOnly")
        xContentGroup.AppendChild(xInsertObjectsMenu)

        ' The CAI submenu is the first item of the Objects menu. Its seven buttons each name their
        ' own onAction handler.
        Dim xCorrectAnswerIndicatorMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xCorrectAnswerIndicatorMenu.SetAttribute("id", "CAI")
        xCorrectAnswerIndicatorMenu.SetAttribute("label", My.Resources.Localization.CorrectAnswerIndicator)
        xCorrectAnswerIndicatorMenu.SetAttribute("supertip", My.Resources.Localization.CorrectAnswerIndicatorTip)
        xCorrectAnswerIndicatorMenu.SetAttribute("getImage", "callbackGetImage")
        xCorrectAnswerIndicatorMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xCorrectAnswerIndicatorMenu)

        ' The submenu buttons from here on use the same pattern as the question buttons: a
        ' localized label and screentip, a handler name, and the shared image and visibility
        ' callbacks.
        Dim xInsertRectangleButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertRectangleButton.SetAttribute("id", "Rectangle")
        xInsertRectangleButton.SetAttribute("label", My.Resources.Localization.Rectangle)
        xInsertRectangleButton.SetAttribute("screentip", My.Resources.Localization.Rectangle)
        xInsertRectangleButton.SetAttribute("onAction", "controlRectangle")
        xInsertRectangleButton.SetAttribute("getImage", "callbackGetImage")
        xInsertRectangleButton.SetAttribute("getVisible", "callbackGetVisible")
        ' Appended to xCorrectAnswerIndicatorMenu, so the button appears inside the CAI submenu
        ' two levels below the Objects menu.
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertRectangleButton)

        Dim xInsertCheckmarkButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertCheckmarkButton.SetAttribute("id", "Checkmark")
        xInsertCheckmarkButton.SetAttribute("label", My.Resources.Localization.Checkmark)
        xInsertCheckmarkButton.SetAttribute("screentip", My.Resources.Localization.Checkmark)
        xInsertCheckmarkButton.SetAttribute("onAction", "controlCheckmark")
        xInsertCheckmarkButton.SetAttribute("getImage", "callbackGetImage")
        xInsertCheckmarkButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertCheckmarkButton)

        Dim xInsertSmileyButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertSmileyButton.SetAttribute("id", "Smiley")
        xInsertSmileyButton.SetAttribute("label", My.Resources.Localization.Smiley)
        xInsertSmileyButton.SetAttribute("screentip", My.Resources.Localization.Smiley)
        xInsertSmileyButton.SetAttribute("onAction", "controlSmiley")
        xInsertSmileyButton.SetAttribute("getImage", "callbackGetImage")
        xInsertSmileyButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertSmileyButton)

        Dim xInsertStarButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertStarButton.SetAttribute("id", "Star")
        xInsertStarButton.SetAttribute("label", My.Resources.Localization.Star)
        xInsertStarButton.SetAttribute("screentip", My.Resources.Localization.Star)
        xInsertStarButton.SetAttribute("onAction", "controlStar")
        xInsertStarButton.SetAttribute("getImage", "callbackGetImage")
        xInsertStarButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertStarButton)

        Dim xInsertArrowButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertArrowButton.SetAttribute("id", "Arrow")
        xInsertArrowButton.SetAttribute("label", My.Resources.Localization.Arrow)
        xInsertArrowButton.SetAttribute("screentip", My.Resources.Localization.Arrow)
        xInsertArrowButton.SetAttribute("onAction", "controlArrow")
        xInsertArrowButton.SetAttribute("getImage", "callbackGetImage")
        xInsertArrowButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertArrowButton)

        ' The id "BlinkingRectangle" differs from the variable name; the callbacks and the handler
        ' name follow the id string, not the variable.
        Dim xInsertBlinkingRectButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertBlinkingRectButton.SetAttribute("id", "BlinkingRectangle")
        xInsertBlinkingRectButton.SetAttribute("label", My.Resources.Localization.BlinkingRectangle)
        xInsertBlinkingRectButton.SetAttribute("screentip", My.Resources.Localization.BlinkingRectangle)
        xInsertBlinkingRectButton.SetAttribute("onAction", "controlBlinkingRectangle")
        xInsertBlinkingRectButton.SetAttribute("getImage", "callbackGetImage")
        xInsertBlinkingRectButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertBlinkingRectButton)

        ' Custom is the seventh and last item in the CAI submenu.
        Dim xInsertCustomButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertCustomButton.SetAttribute("id", "Custom")
        xInsertCustomButton.SetAttribute("label", My.Resources.Localization.Custom)
        xInsertCustomButton.SetAttribute("screentip", My.Resources.Localization.Custom)
        xInsertCustomButton.SetAttribute("onAction", "controlCustom")
        xInsertCustomButton.SetAttribute("getImage", "callbackGetImage")
        xInsertCustomButton.SetAttribute("getVisible", "callbackGetVisible")
        xCorrectAnswerIndicatorMenu.AppendChild(xInsertCustomButton)

        ' The Charts submenu, second in the Objects menu, holds six chart styles in the order they
        ' are appended below.
        Dim xInsertChartMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertChartMenu.SetAttribute("id", "Charts")
        xInsertChartMenu.SetAttribute("label", My.Resources.Localization.Charts)
        xInsertChartMenu.SetAttribute("supertip", My.Resources.Localization.ChartsTip)
        xInsertChartMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertChartMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertChartMenu)

        ' The first chart style; its handler name controlVertical follows the "control" plus id
        ' pattern.
        Dim xInsertVerticalButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertVerticalButton.SetAttribute("id", "Vertical")
        xInsertVerticalButton.SetAttribute("label", My.Resources.Localization.Vertical)
        xInsertVerticalButton.SetAttribute("screentip", My.Resources.Localization.Vertical)
        xInsertVerticalButton.SetAttribute("onAction", "controlVertical")
        xInsertVerticalButton.SetAttribute("getImage", "callbackGetImage")
        xInsertVerticalButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertVerticalButton)

        Dim xInsertHorizontalButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertHorizontalButton.SetAttribute("id", "Horizontal")
        xInsertHorizontalButton.SetAttribute("label", My.Resources.Localization.Horizontal)
        xInsertHorizontalButton.SetAttribute("screentip", My.Resources.Localization.Horizontal)
        xInsertHorizontalButton.SetAttribute("onAction", "controlHorizontal")
        xInsertHorizontalButton.SetAttribute("getImage", "callbackGetImage")
        xInsertHorizontalButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertHorizontalButton)

        ' The id "Pie" is paired with the ThreeDPie resource for its label, so the text the user
        ' sees and the id the callbacks receive differ.
        Dim xInsertPieButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertPieButton.SetAttribute("id", "Pie")
        xInsertPieButton.SetAttribute("label", My.Resources.Localization.ThreeDPie)
        xInsertPieButton.SetAttribute("screentip", My.Resources.Localization.ThreeDPie)
        xInsertPieButton.SetAttribute("onAction", "controlPie")
        xInsertPieButton.SetAttribute("getImage", "callbackGetImage")
        xInsertPieButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertPieButton)

        ' DistributedPie follows the same pattern as Pie but uses a label resource that matches
        ' its id.
        Dim xInsertDistributedPieButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertDistributedPieButton.SetAttribute("id", "DistributedPie")
        xInsertDistributedPieButton.SetAttribute("label", My.Resources.Localization.DistributedPie)
        xInsertDistributedPieButton.SetAttribute("screentip", My.Resources.Localization.DistributedPie)
        xInsertDistributedPieButton.SetAttribute("onAction", "controlDistributedPie")
        xInsertDistributedPieButton.SetAttribute("getImage", "callbackGetImage")
        xInsertDistributedPieButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertDistributedPieButton)

        Dim xInsertOffsetButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertOffsetButton.SetAttribute("id", "Offset")
        xInsertOffsetButton.SetAttribute("label", My.Resources.Localization.Offset)
        xInsertOffsetButton.SetAttribute("screentip", My.Resources.Localization.Offset)
        xInsertOffsetButton.SetAttribute("onAction", "controlOffset")
        xInsertOffsetButton.SetAttribute("getImage", "callbackGetImage")
        xInsertOffsetButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertOffsetButton)

        ' The Doughnut button follows the same pattern as the other chart styles, with its own
        ' controlDoughnut handler.
        Dim xInsertDoughnutButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertDoughnutButton.SetAttribute("id", "Doughnut")
        xInsertDoughnutButton.SetAttribute("label", My.Resources.Localization.Doughnut)
        xInsertDoughnutButton.SetAttribute("screentip", My.Resources.Localization.Doughnut)
        xInsertDoughnutButton.SetAttribute("onAction", "controlDoughnut")
        xInsertDoughnutButton.SetAttribute("getImage", "callbackGetImage")
        xInsertDoughnutButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertDoughnutButton)

        ' ResponsesOnly is the sixth and last entry in the Charts submenu.
        Dim xInsertResponsesOnlyButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertResponsesOnlyButton.SetAttribute("id", "ResponsesOnly")
        xInsertResponsesOnlyButton.SetAttribute("label", My.Resources.Localization.ResponsesOnly)
        xInsertResponsesOnlyButton.SetAttribute("screentip", My.Resources.Localization.ResponsesOnly)
        xInsertResponsesOnlyButton.SetAttribute("onAction", "controlResponsesOnly")
        xInsertResponsesOnlyButton.SetAttribute("getImage", "callbackGetImage")
        xInsertResponsesOnlyButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertChartMenu.AppendChild(xInsertResponsesOnlyButton)

        ' The Countdown submenu, third in the Objects menu, holds five buttons.
        Dim xInsertCountdownMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertCountdownMenu.SetAttribute("id", "Countdown")
        xInsertCountdownMenu.SetAttribute("label", My.Resources.Localization.Countdown)
        xInsertCountdownMenu.SetAttribute("supertip", My.Resources.Localization.CountdownTip)
        xInsertCountdownMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertCountdownMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertCountdownMenu)

        ' The first countdown style in the submenu; its id "Square" is the value the shared image
        ' callback keys on.
        Dim xInsertSquareButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertSquareButton.SetAttribute("id", "Square")
        xInsertSquareButton.SetAttribute("label", My.Resources.Localization.Square)
        xInsertSquareButton.SetAttribute("screentip", My.Resources.Localization.Square)
        xInsertSquareButton.SetAttribute("onAction", "controlSquare")
        xInsertSquareButton.SetAttribute("getImage", "callbackGetImage")
        xInsertSquareButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCountdownMenu.AppendChild(xInsertSquareButton)

        Dim xInsertLetterButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertLetterButton.SetAttribute("id", "Letter")
        xInsertLetterButton.SetAttribute("label", My.Resources.Localization.Letter)
        xInsertLetterButton.SetAttribute("screentip", My.Resources.Localization.Letter)
        xInsertLetterButton.SetAttribute("onAction", "controlLetter")
        xInsertLetterButton.SetAttribute("getImage", "callbackGetImage")
        xInsertLetterButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCountdownMenu.AppendChild(xInsertLetterButton)

        Dim xInsertClockButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertClockButton.SetAttribute("id", "Clock")
        xInsertClockButton.SetAttribute("label", My.Resources.Localization.Clock)
        xInsertClockButton.SetAttribute("screentip", My.Resources.Localization.Clock)
        xInsertClockButton.SetAttribute("onAction", "controlClock")
        xInsertClockButton.SetAttribute("getImage", "callbackGetImage")
        xInsertClockButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCountdownMenu.AppendChild(xInsertClockButton)

        Dim xInsertGemstoneButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertGemstoneButton.SetAttribute("id", "Gemstone")
        xInsertGemstoneButton.SetAttribute("label", My.Resources.Localization.Gemstone)
        xInsertGemstoneButton.SetAttribute("screentip", My.Resources.Localization.Gemstone)
        xInsertGemstoneButton.SetAttribute("onAction", "controlGemstone")
        xInsertGemstoneButton.SetAttribute("getImage", "callbackGetImage")
        xInsertGemstoneButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCountdownMenu.AppendChild(xInsertGemstoneButton)

        ' Flexible is the last of the five countdown entries.
        Dim xInsertFlexibleButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertFlexibleButton.SetAttribute("id", "Flexible")
        xInsertFlexibleButton.SetAttribute("label", My.Resources.Localization.Flexible)
        xInsertFlexibleButton.SetAttribute("screentip", My.Resources.Localization.Flexible)
        xInsertFlexibleButton.SetAttribute("onAction", "controlFlexible")
        xInsertFlexibleButton.SetAttribute("getImage", "callbackGetImage")
        xInsertFlexibleButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCountdownMenu.AppendChild(xInsertFlexibleButton)

        ' The Grids submenu, fourth in the Objects menu, holds three buttons: Table, Response and
        ' Nonresponse.
        Dim xInsertGridsMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertGridsMenu.SetAttribute("id", "Grids")
        xInsertGridsMenu.SetAttribute("label", My.Resources.Localization.Grids)
        xInsertGridsMenu.SetAttribute("supertip", My.Resources.Localization.GridsTip)
        xInsertGridsMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertGridsMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertGridsMenu)

        Dim xInsertTableButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertTableButton.SetAttribute("id", "Table")
        xInsertTableButton.SetAttribute("label", My.Resources.Localization.Table)
        xInsertTableButton.SetAttribute("screentip", My.Resources.Localization.Table)
        xInsertTableButton.SetAttribute("onAction", "controlTable")
        xInsertTableButton.SetAttribute("getImage", "callbackGetImage")
        xInsertTableButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertGridsMenu.AppendChild(xInsertTableButton)

        ' The label comes from the resource named Response1, while the id is "Response"; a search
        ' by id will not find the label resource.
        Dim xInsertResponseButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertResponseButton.SetAttribute("id", "Response")
        xInsertResponseButton.SetAttribute("label", My.Resources.Localization.Response1)
        xInsertResponseButton.SetAttribute("screentip", My.Resources.Localization.Response1)
        xInsertResponseButton.SetAttribute("onAction", "controlResponse")
        xInsertResponseButton.SetAttribute("getImage", "callbackGetImage")
        xInsertResponseButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertGridsMenu.AppendChild(xInsertResponseButton)

        ' The id "Nonresponse" uses a lower-case r, while the label resource is named NonResponse;
        ' the callbacks receive the id spelling.
        Dim xInsertNonresponseButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertNonresponseButton.SetAttribute("id", "Nonresponse")
        xInsertNonresponseButton.SetAttribute("label", My.Resources.Localization.NonResponse)
        xInsertNonresponseButton.SetAttribute("screentip", My.Resources.Localization.NonResponse)
        xInsertNonresponseButton.SetAttribute("onAction", "controlNonresponse")
        xInsertNonresponseButton.SetAttribute("getImage", "callbackGetImage")
        xInsertNonresponseButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertGridsMenu.AppendChild(xInsertNonresponseButton)

        ' The Prompt submenu sets neither a screentip nor a supertip, unlike its sibling submenus,
        ' so hovering over it shows only the label.
        Dim xInsertPromptMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertPromptMenu.SetAttribute("id", "Prompt")
        xInsertPromptMenu.SetAttribute("label", My.Resources.Localization.Prompt)
        xInsertPromptMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertPromptMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertPromptMenu)

        ' The Prompt submenu holds four buttons: Bevel, Explosion, Speech and Marquis.
        Dim xInsertBevelButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertBevelButton.SetAttribute("id", "Bevel")
        xInsertBevelButton.SetAttribute("label", My.Resources.Localization.Bevel)
        xInsertBevelButton.SetAttribute("screentip", My.Resources.Localization.Bevel)
        xInsertBevelButton.SetAttribute("onAction", "controlBevel")
        xInsertBevelButton.SetAttribute("getImage", "callbackGetImage")
        xInsertBevelButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertPromptMenu.AppendChild(xInsertBevelButton)

        Dim xInsertExplosionButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertExplosionButton.SetAttribute("id", "Explosion")
        xInsertExplosionButton.SetAttribute("label", My.Resources.Localization.Explosion)
        xInsertExplosionButton.SetAttribute("screentip", My.Resources.Localization.Explosion)
        xInsertExplosionButton.SetAttribute("onAction", "controlExplosion")
        xInsertExplosionButton.SetAttribute("getImage", "callbackGetImage")
        xInsertExplosionButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertPromptMenu.AppendChild(xInsertExplosionButton)

        Dim xInsertSpeechButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertSpeechButton.SetAttribute("id", "Speech")
        xInsertSpeechButton.SetAttribute("label", My.Resources.Localization.Speech)
        xInsertSpeechButton.SetAttribute("screentip", My.Resources.Localization.Speech)
        xInsertSpeechButton.SetAttribute("onAction", "controlSpeech")
        xInsertSpeechButton.SetAttribute("getImage", "callbackGetImage")
        xInsertSpeechButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertPromptMenu.AppendChild(xInsertSpeechButton)

        ' Marquis is the final item in the Prompt submenu; the block after it goes elsewhere.
        Dim xInsertMarquisButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertMarquisButton.SetAttribute("id", "Marquis")
        xInsertMarquisButton.SetAttribute("label", My.Resources.Localization.Marquis)
        xInsertMarquisButton.SetAttribute("screentip", My.Resources.Localization.Marquis)
        xInsertMarquisButton.SetAttribute("onAction", "controlMarquis")
        xInsertMarquisButton.SetAttribute("getImage", "callbackGetImage")
        xInsertMarquisButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertPromptMenu.AppendChild(xInsertMarquisButton)

        ' ResponseCounter is built right after the Prompt buttons but appended to
        ' xInsertObjectsMenu. It therefore appears as a plain item in the Objects menu between the
        ' Prompt and Stats submenus, not inside Prompt.
        Dim xInsertResponseCounterButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertResponseCounterButton.SetAttribute("id", "ResponseCounter")
        xInsertResponseCounterButton.SetAttribute("label", My.Resources.Localization.ResponseCounter)
        xInsertResponseCounterButton.SetAttribute("screentip", My.Resources.Localization.ResponseCounter)
        xInsertResponseCounterButton.SetAttribute("onAction", "controlResponseCounter")
        xInsertResponseCounterButton.SetAttribute("getImage", "callbackGetImage")
        xInsertResponseCounterButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertResponseCounterButton)

        ' The Stats submenu is the last item of the Objects menu. It holds four buttons: Mean,
        ' Median, Variance and StandardDeviation.
        Dim xInsertStatsMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertStatsMenu.SetAttribute("id", "Stats")
        xInsertStatsMenu.SetAttribute("label", My.Resources.Localization.Stats)
        xInsertStatsMenu.SetAttribute("supertip", My.Resources.Localization.StatsTip)
        xInsertStatsMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertStatsMenu.SetAttribute("getVisible", "callbackGetVisible")
        xInsertObjectsMenu.AppendChild(xInsertStatsMenu)

        Dim xInsertMeanButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertMeanButton.SetAttribute("id", "Mean")
        xInsertMeanButton.SetAttribute("label", My.Resources.Localization.Mean)
        xInsertMeanButton.SetAttribute("screentip", My.Resources.Localization.Mean)
        xInsertMeanButton.SetAttribute("onAction", "controlMean")
        xInsertMeanButton.SetAttribute("getImage", "callbackGetImage")
        xInsertMeanButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertStatsMenu.AppendChild(xInsertMeanButton)

        Dim xInsertMedianButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertMedianButton.SetAttribute("id", "Median")
        xInsertMedianButton.SetAttribute("label", My.Resources.Localization.Median)
        xInsertMedianButton.SetAttribute("screentip", My.Resources.Localization.Median)
        xInsertMedianButton.SetAttribute("onAction", "controlMedian")
        xInsertMedianButton.SetAttribute("getImage", "callbackGetImage")
        xInsertMedianButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertStatsMenu.AppendChild(xInsertMedianButton)

        Dim xInsertVarianceButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertVarianceButton.SetAttribute("id", "Variance")
        xInsertVarianceButton.SetAttribute("label", My.Resources.Localization.Variance)
        xInsertVarianceButton.SetAttribute("screentip", My.Resources.Localization.Variance)
        xInsertVarianceButton.SetAttribute("onAction", "controlVariance")
        xInsertVarianceButton.SetAttribute("getImage", "callbackGetImage")
        xInsertVarianceButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertStatsMenu.AppendChild(xInsertVarianceButton)

        ' The id "StandardDeviation" matches its handler name controlStandardDeviation under the
        ' usual pattern.
        Dim xInsertStandardDeviationButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertStandardDeviationButton.SetAttribute("id", "StandardDeviation")
        xInsertStandardDeviationButton.SetAttribute("label", My.Resources.Localization.StandardDeviation)
        xInsertStandardDeviationButton.SetAttribute("screentip", My.Resources.Localization.StandardDeviation)
        xInsertStandardDeviationButton.SetAttribute("onAction", "controlStandardDeviation")
        xInsertStandardDeviationButton.SetAttribute("getImage", "callbackGetImage")
        xInsertStandardDeviationButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertStatsMenu.AppendChild(xInsertStandardDeviationButton)

        ' The Compete menu is a large menu placed directly in the Content group, third after New
        ' and Objects. It has no getEnabled, so it stays enabled even when getEnabledReadOnly
        ' disables Objects.
        Dim xInsertCompeteMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertCompeteMenu.SetAttribute("id", "Compete")
        xInsertCompeteMenu.SetAttribute("label", My.Resources.Localization.Compete)
        xInsertCompeteMenu.SetAttribute("screentip", My.Resources.Localization.InsertCompetition)
        xInsertCompeteMenu.SetAttribute("supertip", My.Resources.Localization.InsertCompetitionDescription)
        xInsertCompeteMenu.SetAttribute("size", "large")
        xInsertCompeteMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertCompeteMenu.SetAttribute("getVisible", "callbackGetVisible")
        xContentGroup.AppendChild(xInsertCompeteMenu)

        ' The competition entries mostly carry a supertip with a localized tip rather than a
        ' screentip, like the demographic entries of the New menu.
        Dim xInsertTeamAssignmentButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertTeamAssignmentButton.SetAttribute("id", "TeamAssignment")
        xInsertTeamAssignmentButton.SetAttribute("label", My.Resources.Localization.TeamAssignment)
        xInsertTeamAssignmentButton.SetAttribute("supertip", My.Resources.Localization.TeamAssignmentTip)
        xInsertTeamAssignmentButton.SetAttribute("onAction", "controlTeamAssignment")
        xInsertTeamAssignmentButton.SetAttribute("getImage", "callbackGetImage")
        xInsertTeamAssignmentButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertTeamAssignmentButton)

        ' The id "PartLeaderBoard" is shorter than the label resource name, and the handler name
        ' controlPartLeaderBoard follows the id.
        Dim xInsertParticipantLeaderBoardButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertParticipantLeaderBoardButton.SetAttribute("id", "PartLeaderBoard")
        xInsertParticipantLeaderBoardButton.SetAttribute("label", My.Resources.Localization.ParticipantLeaderboard)
        xInsertParticipantLeaderBoardButton.SetAttribute("supertip", My.Resources.Localization.ParticipantLeaderboardTip)
        xInsertParticipantLeaderBoardButton.SetAttribute("onAction", "controlPartLeaderBoard")
        xInsertParticipantLeaderBoardButton.SetAttribute("getImage", "callbackGetImage")
        xInsertParticipantLeaderBoardButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertParticipantLeaderBoardButton)

        Dim xInsertTeamLeaderBoardButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertTeamLeaderBoardButton.SetAttribute("id", "TeamLeaderBoard")
        xInsertTeamLeaderBoardButton.SetAttribute("label", My.Resources.Localization.TeamLeaderboard)
        xInsertTeamLeaderBoardButton.SetAttribute("supertip", My.Resources.Localization.TeamLeaderboardTip)
        xInsertTeamLeaderBoardButton.SetAttribute("onAction", "controlTeamLeaderBoard")
        xInsertTeamLeaderBoardButton.SetAttribute("getImage", "callbackGetImage")
        xInsertTeamLeaderBoardButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertTeamLeaderBoardButton)

        ' The id and handler spell "MVP" in capitals, while the variable name does not; the
        ' callbacks see "TeamMVPBoard".
        Dim xInsertTeamMvpBoardButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertTeamMvpBoardButton.SetAttribute("id", "TeamMVPBoard")
        xInsertTeamMvpBoardButton.SetAttribute("label", My.Resources.Localization.TeamMVPBoard)
        xInsertTeamMvpBoardButton.SetAttribute("supertip", My.Resources.Localization.TeamMVPBoardTip)
        xInsertTeamMvpBoardButton.SetAttribute("onAction", "controlTeamMVPBoard")
        xInsertTeamMvpBoardButton.SetAttribute("getImage", "callbackGetImage")
        xInsertTeamMvpBoardButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertTeamMvpBoardButton)

        ' The label is taken from the singular FastestResponder resource, while the tip comes from
        ' FastestRespondersTip.
        Dim xInsertFastestRespondersButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertFastestRespondersButton.SetAttribute("id", "FastestResponders")
        xInsertFastestRespondersButton.SetAttribute("label", My.Resources.Localization.FastestResponder)
        xInsertFastestRespondersButton.SetAttribute("supertip", My.Resources.Localization.FastestRespondersTip)
        xInsertFastestRespondersButton.SetAttribute("onAction", "controlFastestResponders")
        xInsertFastestRespondersButton.SetAttribute("getImage", "callbackGetImage")
        xInsertFastestRespondersButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertFastestRespondersButton)

        ' Unlike its Compete siblings, RacingBoard sets a screentip from its label resource
        ' instead of a supertip.
        Dim xInsertRacingBoardButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertRacingBoardButton.SetAttribute("id", "RacingBoard")
        xInsertRacingBoardButton.SetAttribute("label", My.Resources.Localization.RacingLeaderBoard)
        xInsertRacingBoardButton.SetAttribute("screentip", My.Resources.Localization.RacingLeaderBoard)
        xInsertRacingBoardButton.SetAttribute("onAction", "controlRacingBoard")
        xInsertRacingBoardButton.SetAttribute("getImage", "callbackGetImage")
        xInsertRacingBoardButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertRacingBoardButton)

        ' Wager is the sixth and last item in the Compete menu.
        Dim xInsertWagerButton As XmlElement = xRibbonDoc.CreateElement("button")
        xInsertWagerButton.SetAttribute("id", "Wager")
        xInsertWagerButton.SetAttribute("label", My.Resources.Localization.Wager)
        xInsertWagerButton.SetAttribute("supertip", My.Resources.Localization.WagerTip)
        xInsertWagerButton.SetAttribute("onAction", "controlWager")
        xInsertWagerButton.SetAttribute("getImage", "callbackGetImage")
        xInsertWagerButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertCompeteMenu.AppendChild(xInsertWagerButton)

        ' The Tools menu is a large menu, fourth in the Content group. Its item list varies with
        ' the UI culture because of the Conditional Branching check below.
        Dim xInsertToolsMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xInsertToolsMenu.SetAttribute("id", "Tools")
        xInsertToolsMenu.SetAttribute("label", My.Resources.Localization.Tools)
        xInsertToolsMenu.SetAttribute("screentip", My.Resources.Localization.ContentTools)
        xInsertToolsMenu.SetAttribute("supertip", My.Resources.Localization.ToolsDescription)
        xInsertToolsMenu.SetAttribute("size", "large")
        xInsertToolsMenu.SetAttribute("getImage", "callbackGetImage")
        xInsertToolsMenu.SetAttribute("getVisible", "callbackGetVisible")
        xContentGroup.AppendChild(xInsertToolsMenu)

        ' ComparativeLinks is always the first item of the Tools menu.
        Dim xCompLinksButton As XmlElement = xRibbonDoc.CreateElement("button")
        xCompLinksButton.SetAttribute("id", "ComparativeLinks")
        xCompLinksButton.SetAttribute("label", My.Resources.Localization.ComparativeLinks)
        xCompLinksButton.SetAttribute("screentip", My.Resources.Localization.ComparativeLinks)
        xCompLinksButton.SetAttribute("onAction", "controlComparativeLinks")
        xCompLinksButton.SetAttribute("getImage", "callbackGetImage")
        xCompLinksButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertToolsMenu.AppendChild(xCompLinksButton)

        'Conditional Branching button
        If Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
            ' This button exists only when the UI language is "en", using the same test as the Ice
            ' Breaker submenu. In other cultures, ConvertToPicture directly follows
            ' ComparativeLinks.
            Dim xCondBranchingButton As XmlElement = xRibbonDoc.CreateElement("button")
            ' Callbacks receive this id exactly as spelled, "CondtionalBranching", while the
            ' handler name is controlConditionalBranching. Any id comparison in a handler must use
            ' the spelling shown here.
            xCondBranchingButton.SetAttribute("id", "CondtionalBranching")
            xCondBranchingButton.SetAttribute("label", My.Resources.Localization.ConditionalBranching)
            xCondBranchingButton.SetAttribute("screentip", My.Resources.Localization.ConditionalBranching)
            xCondBranchingButton.SetAttribute("onAction", "controlConditionalBranching")
            xCondBranchingButton.SetAttribute("getImage", "callbackGetImage")
            xCondBranchingButton.SetAttribute("getVisible", "callbackGetVisible")
            xInsertToolsMenu.AppendChild(xCondBranchingButton)
        End If

        ' ConvertToPicture is the only Tools item with its own getEnabled. It shares
        ' getEnabledReadOnly with the Objects menu.
        Dim xConvertToPictureButton As XmlElement = xRibbonDoc.CreateElement("button")
        xConvertToPictureButton.SetAttribute("id", "ConvertToPicture")
        xConvertToPictureButton.SetAttribute("label", My.Resources.Localization.ConvertToPicture)
        xConvertToPictureButton.SetAttribute("screentip", My.Resources.Localization.ConvertToPicture)
        xConvertToPictureButton.SetAttribute("onAction", "controlConvertToPicture")
        xConvertToPictureButton.SetAttribute("getImage", "callbackGetImage")
        xConvertToPictureButton.SetAttribute("getVisible", "callbackGetVisible")
        xConvertToPictureButton.SetAttribute("getEnabled", "getEnabledReadOnly")
        xInsertToolsMenu.AppendChild(xConvertToPictureButton)

        ' The onAction name controlInsertResultSlide does not follow the "control" plus id pattern
        ' (the id is "ResultSlide").
        Dim xResultSlideButton As XmlElement = xRibbonDoc.CreateElement("button")
        xResultSlideButton.SetAttribute("id", "ResultSlide")
        xResultSlideButton.SetAttribute("label", My.Resources.Localization.ResultSlide)
        xResultSlideButton.SetAttribute("screentip", My.Resources.Localization.ResultSlide)
        xResultSlideButton.SetAttribute("onAction", "controlInsertResultSlide")
        xResultSlideButton.SetAttribute("getImage", "callbackGetImage")
        xResultSlideButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertToolsMenu.AppendChild(xResultSlideButton)

        Dim xDemoCompareButton As XmlElement = xRibbonDoc.CreateElement("button")
        xDemoCompareButton.SetAttribute("id", "DemoCompare")
        xDemoCompareButton.SetAttribute("label", My.Resources.Localization.DemographicComparison)
        xDemoCompareButton.SetAttribute("screentip", My.Resources.Localization.DemographicComparison)
        xDemoCompareButton.SetAttribute("onAction", "controlDemoCompare")
        xDemoCompareButton.SetAttribute("getImage", "callbackGetImage")
        xDemoCompareButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertToolsMenu.AppendChild(xDemoCompareButton)

        ' RankingWizard sits between DemoCompare and Standards in the Tools menu.
        Dim xRankingWizardButton As XmlElement = xRibbonDoc.CreateElement("button")
        xRankingWizardButton.SetAttribute("id", "RankingWizard")
        xRankingWizardButton.SetAttribute("label", My.Resources.Localization.RankingWizard)
        xRankingWizardButton.SetAttribute("screentip", My.Resources.Localization.RankingWizard)
        xRankingWizardButton.SetAttribute("onAction", "controlRankingWizard")
        xRankingWizardButton.SetAttribute("getImage", "callbackGetImage")
        xRankingWizardButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertToolsMenu.AppendChild(xRankingWizardButton)

        ' The label and screentip both come from the resource named Standards_Standards.
        Dim xStandardsButton As XmlElement = xRibbonDoc.CreateElement("button")
        xStandardsButton.SetAttribute("id", "Standards")
        xStandardsButton.SetAttribute("label", My.Resources.Localization.Standards_Standards)
        xStandardsButton.SetAttribute("screentip", My.Resources.Localization.Standards_Standards)
        xStandardsButton.SetAttribute("onAction", "controlStandards")
        xStandardsButton.SetAttribute("getImage", "callbackGetImage")
        xStandardsButton.SetAttribute("getVisible", "callbackGetVisible")
        xInsertToolsMenu.AppendChild(xStandardsButton)

        ' Import is a plain button placed straight into the Content group after the Tools menu,
        ' not a menu item. Its supertip is built by DisplayString with the product name.
        Dim xImportButton As XmlElement = xRibbonDoc.CreateElement("button")
        xImportButton.SetAttribute("id", "Import")
        xImportButton.SetAttribute("label", My.Resources.Localization.Import)
        xImportButton.SetAttribute("screentip", My.Resources.Localization.ImportQuestionList)
        xImportButton.SetAttribute("supertip", DisplayString(My.Resources.Localization.ImportQuestionListDescription, My.Application.Info.ProductName))
        xImportButton.SetAttribute("onAction", "controlImport")
        xImportButton.SetAttribute("getImage", "callbackGetImage")
        xImportButton.SetAttribute("getVisible", "callbackGetVisible")
        xContentGroup.AppendChild(xImportButton)

        ' The task pane control is a toggleButton. Office calls callbackGetPressed to draw its
        ' pressed state, and it passes the new pressed state to controlTaskpane when the user
        ' clicks.
        Dim xTaskPaneToggleButton As XmlElement = xRibbonDoc.CreateElement("toggleButton")
        xTaskPaneToggleButton.SetAttribute("id", "TaskPane")
        xTaskPaneToggleButton.SetAttribute("label", My.Resources.Localization.DraleZaPane)
        xTaskPaneToggleButton.SetAttribute("screentip", My.Resources.Localization.DraleZaPaneTip)
        xTaskPaneToggleButton.SetAttribute("supertip", DisplayString(My.Resources.Localization.DraleZaPaneDescription, My.Application.Info.ProductName))
        xTaskPaneToggleButton.SetAttribute("onAction", "controlTaskpane")
        xTaskPaneToggleButton.SetAttribute("getImage", "callbackGetImage")
        ' This is the only control in the document with getPressed and no getVisible, so it is
        ' always shown. The pressed state must be refreshed through the ribbon object whenever the
        ' pane is shown or hidden some other way.
        xTaskPaneToggleButton.SetAttribute("getPressed", "callbackGetPressed")
        xContentGroup.AppendChild(xTaskPaneToggleButton)


        'Participants
        Dim xParticipantGroup As XmlElement = xRibbonDoc.CreateElement("group")
        ' The Participants group follows the same visibility and image callbacks as the other
        ' groups; its content is arranged in three boxes.
        xParticipantGroup.SetAttribute("id", "Participants.Group")
        xParticipantGroup.SetAttribute("label", My.Resources.Localization.Participants)
        xParticipantGroup.SetAttribute("getVisible", "callbackGetVisible")
        xParticipantGroup.SetAttribute("getImage", "callbackGetImage")
        xTabElement.AppendChild(xParticipantGroup)

        ' Three horizontal boxes stack vertically inside this group, giving three rows: the
        ' participant list drop-down; Load List and RTR; and Manage with ParticipantMonitor.
        Dim xParticipantBox1 As XmlElement = xRibbonDoc.CreateElement("box")
        xParticipantBox1.SetAttribute("id", "Box1")
        xParticipantBox1.SetAttribute("boxStyle", "horizontal")
        xParticipantGroup.AppendChild(xParticipantBox1)

        ' A drop-down with dynamic items. Office first calls GetParticipantItemCount, then
        ' GetParticipantItemID and GetParticipantItemLabel for each index from 0 to count minus 1,
        ' and GetParticipantSelectedItemIndex for the current choice. A count of 0 yields an empty
        ' list.
        Dim xParticipantList As XmlElement = xRibbonDoc.CreateElement("dropDown")
        xParticipantList.SetAttribute("id", "ParticipantList")
        xParticipantList.SetAttribute("screentip", My.Resources.Localization.SelectParticipantList)
        xParticipantList.SetAttribute("screentip", My.Resources.Localization.SelectParticipantList)
        xParticipantList.SetAttribute("supertip", My.Resources.Localization.SelectParticipantListDescription)
        xParticipantList.SetAttribute("getItemID", "GetParticipantItemID")
        xParticipantList.SetAttribute("getItemCount", "GetParticipantItemCount")
        xParticipantList.SetAttribute("getItemLabel", "GetParticipantItemLabel")
        xParticipantList.SetAttribute("getSelectedItemIndex", "GetParticipantSelectedItemIndex")
        xParticipantList.SetAttribute("getEnabled", "getEnabledParticipantList")
        ' OnParticipantChange receives the selected item's id and index. Items added or removed
        ' later only show after the control is invalidated and Office asks for the count again.
        xParticipantList.SetAttribute("onAction", "OnParticipantChange")
        ' sizeString fixes the drop-down's width to the rendered width of these 17 "W" characters,
        ' so longer list names are cut off in the closed box instead of widening it.
        xParticipantList.SetAttribute("sizeString", "WWWWWWWWWWWWWWWWW")
        xParticipantBox1.AppendChild(xParticipantList)

        Dim xParticipantBox2 As XmlElement = xRibbonDoc.CreateElement("box")
        xParticipantBox2.SetAttribute("id", "Box2")
        xParticipantBox2.SetAttribute("boxStyle", "horizontal")
        xParticipantGroup.AppendChild(xParticipantBox2)

        Dim xLoadList As XmlElement = xRibbonDoc.CreateElement("button")
        xLoadList.SetAttribute("id", "LoadList")
        ' The label is the localized text followed by one space. For a resource value "X", the
        ' displayed label is "X ".
        xLoadList.SetAttribute("label", My.Resources.Localization.LoadList & " ")
        xLoadList.SetAttribute("screentip", My.Resources.Localization.LoadParticipantList)
        xLoadList.SetAttribute("supertip", DisplayString(My.Resources.Localization.LoadParticipantListDescription, My.Application.Info.ProductName))
        xLoadList.SetAttribute("onAction", "controlLoadList")
        xLoadList.SetAttribute("getImage", "callbackGetImage")
        xLoadList.SetAttribute("getVisible", "callbackGetVisible")
        ' LoadList has its own getEnabledLoadList callback rather than the shared
        ' callbackGetEnabled.
        xLoadList.SetAttribute("getEnabled", "getEnabledLoadList")
        xParticipantBox2.AppendChild(xLoadList)

        ' Real-time registration sits beside LoadList in the second row; it is enabled through its
        ' own getEnabledRTR callback.
        Dim xRTR As XmlElement = xRibbonDoc.CreateElement("button")
        xRTR.SetAttribute("id", "RTR")
        xRTR.SetAttribute("label", My.Resources.Localization.RealTimeRegistration)
        xRTR.SetAttribute("screentip", My.Resources.Localization.RealTimeRegistrationTool)
        xRTR.SetAttribute("supertip", My.Resources.Localization.RealTimeRegistrationDescription)
        xRTR.SetAttribute("onAction", "controlRTR")
        xRTR.SetAttribute("getImage", "callbackGetImage")
        xRTR.SetAttribute("getEnabled", "getEnabledRTR")
        xRTR.SetAttribute("getVisible", "callbackGetVisible")
        xParticipantBox2.AppendChild(xRTR)

        Dim xParticipantBox3 As XmlElement = xRibbonDoc.CreateElement("box")
        xParticipantBox3.SetAttribute("id", "Box3")
        xParticipantBox3.SetAttribute("boxStyle", "horizontal")
        xParticipantGroup.AppendChild(xParticipantBox3)

        ' The Manage menu is enabled through getEnabledManage. When that returns false, both of
        ' its items are unreachable, whatever callbackGetEnabled says for them.
        Dim xManageListMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xManageListMenu.SetAttribute("id", "Manage")
        xManageListMenu.SetAttribute("label", My.Resources.Localization.Manage)
        xManageListMenu.SetAttribute("screentip", My.Resources.Localization.ManageParticipantLists)
        ' The supertip is built by DisplayString from a localized template and the product name,
        ' the same as LoadList's.
        xManageListMenu.SetAttribute("supertip", DisplayString(My.Resources.Localization.ManageParticipantListsDescription, My.Application.Info.ProductName))
        xManageListMenu.SetAttribute("getImage", "callbackGetImage")
        xManageListMenu.SetAttribute("getVisible", "callbackGetVisible")
        xManageListMenu.SetAttribute("getEnabled", "getEnabledManage")
        xParticipantBox3.AppendChild(xManageListMenu)

        Dim xCreateNewListButton As XmlElement = xRibbonDoc.CreateElement("button")
        xCreateNewListButton.SetAttribute("id", "CreateNewList")
        xCreateNewListButton.SetAttribute("label", My.Resources.Localization.CreateNewList)
        xCreateNewListButton.SetAttribute("screentip", My.Resources.Localization.CreateNewList)
        xCreateNewListButton.SetAttribute("onAction", "controlCreateNewList")
        xCreateNewListButton.SetAttribute("getImage", "callbackGetImage")
        xCreateNewListButton.SetAttribute("getVisible", "callbackGetVisible")
        ' callbackGetEnabled is the enablement callback shared by many controls in later groups.
        ' Like callbackGetVisible, it must tell controls apart by id.
        xCreateNewListButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xManageListMenu.AppendChild(xCreateNewListButton)

        Dim xEditCurrentListButton As XmlElement = xRibbonDoc.CreateElement("button")
        xEditCurrentListButton.SetAttribute("id", "EditCurrentList")
        xEditCurrentListButton.SetAttribute("label", My.Resources.Localization.EditCurrentList)
        xEditCurrentListButton.SetAttribute("screentip", My.Resources.Localization.EditCurrentList)
        xEditCurrentListButton.SetAttribute("onAction", "controlEditCurrentList")
        xEditCurrentListButton.SetAttribute("getImage", "callbackGetImage")
        xEditCurrentListButton.SetAttribute("getVisible", "callbackGetVisible")
        xEditCurrentListButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xManageListMenu.AppendChild(xEditCurrentListButton)

        ' ParticipantMonitor goes into Box3 next to the Manage menu, not inside it. It sets a
        ' supertip in addition to its screentip.
        Dim xParticipantMonitorButton As XmlElement = xRibbonDoc.CreateElement("button")
        xParticipantMonitorButton.SetAttribute("id", "ParticipantMonitor")
        xParticipantMonitorButton.SetAttribute("label", My.Resources.Localization.ParticipantMonitor)
        xParticipantMonitorButton.SetAttribute("screentip", My.Resources.Localization.ParticipantMonitor)
        xParticipantMonitorButton.SetAttribute("supertip", My.Resources.Localization.ParticipantMonitorDescription)
        xParticipantMonitorButton.SetAttribute("onAction", "controlParticipantMonitor")
        xParticipantMonitorButton.SetAttribute("getImage", "callbackGetImage")
        xParticipantMonitorButton.SetAttribute("getVisible", "callbackGetVisible")
        xParticipantMonitorButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xParticipantBox3.AppendChild(xParticipantMonitorButton)
        'Polling
        Dim xPollingGroup As XmlElement = xRibbonDoc.CreateElement("group")
        ' The Polling group comes third on the tab and holds a source drop-down followed by two
        ' buttons.
        xPollingGroup.SetAttribute("id", "Polling.Group")
        xPollingGroup.SetAttribute("label", My.Resources.Localization.Polling)
        xPollingGroup.SetAttribute("getVisible", "callbackGetVisible")
        xPollingGroup.SetAttribute("getImage", "callbackGetImage")
        xTabElement.AppendChild(xPollingGroup)


        ' The polling source drop-down uses the same item-callback protocol as the participant
        ' list, with its own set of callback names. Its sizeString of eight "W" characters makes
        ' it narrower than the participant list.
        Dim xPollingS As XmlElement = xRibbonDoc.CreateElement("dropDown")
        xPollingS.SetAttribute("id", "PollingSource")
        xPollingS.SetAttribute("screentip", My.Resources.Localization.SelectPollingType)
        xPollingS.SetAttribute("supertip", My.Resources.Localization.PollingSourceDescription)
        xPollingS.SetAttribute("getItemID", "GetPollingSourceItemID")
        xPollingS.SetAttribute("getItemCount", "GetPollingSourceItemCount")
        xPollingS.SetAttribute("getItemLabel", "GetPollingSourceItemLabel")
        xPollingS.SetAttribute("getSelectedItemIndex", "GetPollingSourceSelectedItemIndex")
        xPollingS.SetAttribute("getEnabled", "getEnabledPollingSource")
        xPollingS.SetAttribute("onAction", "OnPollingSourceChange")
        xPollingS.SetAttribute("sizeString", "WWWWWWWW")
        xPollingGroup.AppendChild(xPollingS)

        ' The Receiver button is appended straight into the polling group after the drop-down,
        ' with no box around it.
        Dim xReceiverButton As XmlElement = xRibbonDoc.CreateElement("button")
        xReceiverButton.SetAttribute("id", "Receiver")
        xReceiverButton.SetAttribute("label", My.Resources.Localization.Receiver)
        xReceiverButton.SetAttribute("screentip", My.Resources.Localization.ReceiverConnection)
        xReceiverButton.SetAttribute("supertip", My.Resources.Localization.ReceiverDescription)
        xReceiverButton.SetAttribute("onAction", "controlReceiver")
        xReceiverButton.SetAttribute("getImage", "callbackGetImage")
        xReceiverButton.SetAttribute("getVisible", "callbackGetVisible")
        xReceiverButton.SetAttribute("getEnabled", "getEnabledReceiver")
        xReceiverButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xPollingGroup.AppendChild(xReceiverButton)


        ' The second polling button; its handler is controlResponseWare, and it uses the shared
        ' callbackGetEnabled.
        Dim xRWButton As XmlElement = xRibbonDoc.CreateElement("button")
        xRWButton.SetAttribute("id", "ResponseWare")
        xRWButton.SetAttribute("label", My.Resources.Localization.ResponseWare)
        xRWButton.SetAttribute("screentip", My.Resources.Localization.ResponseWare)
        xRWButton.SetAttribute("supertip", My.Resources.Localization.ResponseWareToolTip)
        xRWButton.SetAttribute("onAction", "controlResponseWare")
        xRWButton.SetAttribute("getImage", "callbackGetImage")
        xRWButton.SetAttribute("getVisible", "callbackGetVisible")
        xRWButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xPollingGroup.AppendChild(xRWButton)

        'Session
        Dim xSessionGroup As XmlElement = xRibbonDoc.CreateElement("group")
        ' The Sessions group comes fourth. It holds Messaging, the Save and Reset menus, Continue
        ' and Reports.
        xSessionGroup.SetAttribute("id", "Sessions.Group")
        xSessionGroup.SetAttribute("label", My.Resources.Localization.Sessions)
        xSessionGroup.SetAttribute("getVisible", "callbackGetVisible")
        xSessionGroup.SetAttribute("getImage", "callbackGetImage")
        xTabElement.AppendChild(xSessionGroup)

        ' The Messaging button is large and comes first in the session group; its handler name
        ' controlMessaging drops the "Button" part of the id.
        Dim xMessagingButton As XmlElement = xRibbonDoc.CreateElement("button")
        xMessagingButton.SetAttribute("id", "MessagingButton")
        xMessagingButton.SetAttribute("label", My.Resources.Localization.MessagingButton)
        xMessagingButton.SetAttribute("screentip", My.Resources.Localization.MessagingTip)
        xMessagingButton.SetAttribute("size", "large")
        xMessagingButton.SetAttribute("onAction", "controlMessaging")
        xMessagingButton.SetAttribute("getImage", "callbackGetImage")
        xMessagingButton.SetAttribute("getVisible", "callbackGetVisible")
        xMessagingButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xSessionGroup.AppendChild(xMessagingButton)

        ' The Save menu is large and holds three items; the menu itself has no getEnabled, so only
        ' its items can be disabled.
        Dim xSaveMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xSaveMenu.SetAttribute("id", "Save")
        xSaveMenu.SetAttribute("label", My.Resources.Localization.Save)
        xSaveMenu.SetAttribute("screentip", My.Resources.Localization.Save)
        xSaveMenu.SetAttribute("supertip", My.Resources.Localization.SaveDescription)
        xSaveMenu.SetAttribute("size", "large")
        xSaveMenu.SetAttribute("getImage", "callbackGetImage")
        xSaveMenu.SetAttribute("getVisible", "callbackGetVisible")
        xSessionGroup.AppendChild(xSaveMenu)

        ' The onAction names for the Save items (controlSave, controlSaveAs, controlSaveAndUpload)
        ' drop the "Button" suffix that the ids carry.
        Dim xSaveSessionButton As XmlElement = xRibbonDoc.CreateElement("button")
        xSaveSessionButton.SetAttribute("id", "SaveButton")
        xSaveSessionButton.SetAttribute("label", My.Resources.Localization.SaveSession)
        xSaveSessionButton.SetAttribute("screentip", My.Resources.Localization.SaveSession)
        xSaveSessionButton.SetAttribute("onAction", "controlSave")
        xSaveSessionButton.SetAttribute("getImage", "callbackGetImage")
        xSaveSessionButton.SetAttribute("getVisible", "callbackGetVisible")
        xSaveSessionButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xSaveMenu.AppendChild(xSaveSessionButton)

        Dim xSaveAsSessionButton As XmlElement = xRibbonDoc.CreateElement("button")
        xSaveAsSessionButton.SetAttribute("id", "SaveAsButton")
        xSaveAsSessionButton.SetAttribute("label", My.Resources.Localization.SaveAsNewSession)
        xSaveAsSessionButton.SetAttribute("screentip", My.Resources.Localization.SaveAsNewSession)
        xSaveAsSessionButton.SetAttribute("onAction", "controlSaveAs")
        xSaveAsSessionButton.SetAttribute("getImage", "callbackGetImage")
        xSaveAsSessionButton.SetAttribute("getVisible", "callbackGetVisible")
        xSaveAsSessionButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xSaveMenu.AppendChild(xSaveAsSessionButton)

        Dim xSaveAndUploadSessionButton As XmlElement = xRibbonDoc.CreateElement("button")
        xSaveAndUploadSessionButton.SetAttribute("id", "SaveAndUploadButton")
        xSaveAndUploadSessionButton.SetAttribute("label", My.Resources.Localization.SaveAndUploadSession)
        xSaveAndUploadSessionButton.SetAttribute("screentip", My.Resources.Localization.SaveAndUploadSession)
        ' getSupertip makes the tooltip dynamic: Office asks callbackGetTooltip for the text
        ' instead of reading a fixed attribute, so it can change at run time after invalidation.
        ' It is the only control here with getSupertip.
        xSaveAndUploadSessionButton.SetAttribute("getSupertip", "callbackGetTooltip")
        xSaveAndUploadSessionButton.SetAttribute("onAction", "controlSaveAndUpload")
        xSaveAndUploadSessionButton.SetAttribute("getImage", "callbackGetImage")
        xSaveAndUploadSessionButton.SetAttribute("getVisible", "callbackGetVisible")
        xSaveAndUploadSessionButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xSaveMenu.AppendChild(xSaveAndUploadSessionButton)

        ' The Reset menu is enabled by getEnabledReset. Its two items have no getEnabled of their
        ' own, so they are available exactly when the menu is.
        Dim xResetMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xResetMenu.SetAttribute("id", "Reset")
        xResetMenu.SetAttribute("label", My.Resources.Localization.ResetText)
        xResetMenu.SetAttribute("screentip", My.Resources.Localization.ResetSession)
        xResetMenu.SetAttribute("supertip", My.Resources.Localization.ResetSessionDescription)
        xResetMenu.SetAttribute("size", "large")
        xResetMenu.SetAttribute("getImage", "callbackGetImage")
        xResetMenu.SetAttribute("getEnabled", "getEnabledReset")
        xResetMenu.SetAttribute("getVisible", "callbackGetVisible")
        xSessionGroup.AppendChild(xResetMenu)

        ' The ResetSession item is labelled with the bare Session resource, since it sits under
        ' the Reset menu's label.
        Dim xResetSessionButton As XmlElement = xRibbonDoc.CreateElement("button")
        xResetSessionButton.SetAttribute("id", "ResetSession")
        xResetSessionButton.SetAttribute("label", My.Resources.Localization.Session)
        xResetSessionButton.SetAttribute("screentip", My.Resources.Localization.Session)
        xResetSessionButton.SetAttribute("onAction", "controlResetSession")
        xResetSessionButton.SetAttribute("getImage", "callbackGetImage")
        xResetSessionButton.SetAttribute("getVisible", "callbackGetVisible")
        xResetMenu.AppendChild(xResetSessionButton)

        ' ResetSlides takes its screentip from the ResetSelectSlidesDescription resource, a longer
        ' text than its label.
        Dim xResetSlidesButton As XmlElement = xRibbonDoc.CreateElement("button")
        xResetSlidesButton.SetAttribute("id", "ResetSlides")
        xResetSlidesButton.SetAttribute("label", My.Resources.Localization.SelectSlides)
        xResetSlidesButton.SetAttribute("screentip", My.Resources.Localization.ResetSelectSlidesDescription)
        xResetSlidesButton.SetAttribute("onAction", "controlResetSlides")
        xResetSlidesButton.SetAttribute("getImage", "callbackGetImage")
        xResetSlidesButton.SetAttribute("getVisible", "callbackGetVisible")
        xResetMenu.AppendChild(xResetSlidesButton)

        ' Continue has its own getEnabledContinue callback instead of the shared
        ' callbackGetEnabled.
        Dim xContinueButton As XmlElement = xRibbonDoc.CreateElement("button")
        xContinueButton.SetAttribute("id", "Continue")
        xContinueButton.SetAttribute("label", My.Resources.Localization.ContinueText)
        xContinueButton.SetAttribute("screentip", My.Resources.Localization.ContinueSession)
        xContinueButton.SetAttribute("supertip", My.Resources.Localization.ContinueSessionDescription)
        xContinueButton.SetAttribute("onAction", "controlContinue")
        xContinueButton.SetAttribute("getImage", "callbackGetImage")
        xContinueButton.SetAttribute("getVisible", "callbackGetVisible")
        xContinueButton.SetAttribute("getEnabled", "getEnabledContinue")
        xSessionGroup.AppendChild(xContinueButton)

        Dim xReportsButton As XmlElement = xRibbonDoc.CreateElement("button")
        xReportsButton.SetAttribute("id", "Reports")
        xReportsButton.SetAttribute("label", My.Resources.Localization.Reports)
        xReportsButton.SetAttribute("screentip", My.Resources.Localization.SessionReports)
        xReportsButton.SetAttribute("supertip", My.Resources.Localization.ReportsDescription)
        xReportsButton.SetAttribute("onAction", "controlReports")
        xReportsButton.SetAttribute("getImage", "callbackGetImage")
        ' "normal" is the default size, so this attribute gives the same layout as leaving it out;
        ' Reports sits in the small-control column after Continue.
        xReportsButton.SetAttribute("size", "normal")
        xReportsButton.SetAttribute("getVisible", "callbackGetVisible")
        xReportsButton.SetAttribute("getEnabled", "callbackGetEnabled")
        xSessionGroup.AppendChild(xReportsButton)


        'Preferences
        Dim xPreferencesGroup As XmlElement = xRibbonDoc.CreateElement("group")
        ' The group id says Preferences, but its label comes from the Software resource.
        xPreferencesGroup.SetAttribute("id", "Preferences.Group")
        xPreferencesGroup.SetAttribute("label", My.Resources.Localization.Software)
        xPreferencesGroup.SetAttribute("getVisible", "callbackGetVisible")
        xPreferencesGroup.SetAttribute("getImage", "callbackGetImage")

        xTabElement.AppendChild(xPreferencesGroup)

        Dim xSettingsButton As XmlElement = xRibbonDoc.CreateElement("button")
        xSettingsButton.SetAttribute("id", "Settings")
        xSettingsButton.SetAttribute("label", My.Resources.Localization.Preferences)
        xSettingsButton.SetAttribute("screentip", DisplayString(My.Resources.Localization.DraleZaPreferences, My.Application.Info.ProductName))
        ' The screentip passes DisplayString only the product name. The supertip passes two
        ' arguments, the literal "PowerPoint" first and the product name second.
        xSettingsButton.SetAttribute("supertip", DisplayString(My.Resources.Localization.DraleZaPreferencesDescription, "PowerPoint", My.Application.Info.ProductName))
        xSettingsButton.SetAttribute("onAction", "controlSettings")
        xSettingsButton.SetAttribute("getImage", "callbackGetImage")
        xSettingsButton.SetAttribute("size", "large")
        xSettingsButton.SetAttribute("getVisible", "callbackGetVisible")
        ' Settings is enabled through getEnabledSettings, a callback not used by any other
        ' control.
        xSettingsButton.SetAttribute("getEnabled", "getEnabledSettings")
        xPreferencesGroup.AppendChild(xSettingsButton)

        ' The large Help menu holds five items. None of them sets getImage, so they appear as
        ' text-only entries.
        Dim xHelpMenu As XmlElement = xRibbonDoc.CreateElement("menu")
        xHelpMenu.SetAttribute("id", "Help")
        xHelpMenu.SetAttribute("label", My.Resources.Localization.Help)
        xHelpMenu.SetAttribute("screentip", DisplayString(My.Resources.Localization.DraleZaHelp, My.Application.Info.ProductName))
        xHelpMenu.SetAttribute("supertip", DisplayString(My.Resources.Localization.DraleZaHelpDescription, My.Application.Info.ProductName))
        xHelpMenu.SetAttribute("size", "large")
        xHelpMenu.SetAttribute("getImage", "callbackGetImage")
        xHelpMenu.SetAttribute("getVisible", "callbackGetVisible")
        xPreferencesGroup.AppendChild(xHelpMenu)

        Dim xUserGuideButton As XmlElement = xRibbonDoc.CreateElement("button")
        xUserGuideButton.SetAttribute("id", "UserGuide")
        xUserGuideButton.SetAttribute("label", My.Resources.Localization.UserGuide)
        xUserGuideButton.SetAttribute("screentip", My.Resources.Localization.UserGuide)
        xUserGuideButton.SetAttribute("supertip", My.Resources.Localization.UserGuide)
        xUserGuideButton.SetAttribute("onAction", "controlUserGuide")
        xUserGuideButton.SetAttribute("getVisible", "callbackGetVisible")
        xHelpMenu.AppendChild(xUserGuideButton)

        ' The id "PowerPointContextHelp" and handler controlPowerPointContextHelp are the strings
        ' the callbacks see; the label comes from the PowerPointPolling resource.
        Dim xPPointContextHelpButton As XmlElement = xRibbonDoc.CreateElement("button")
        xPPointContextHelpButton.SetAttribute("id", "PowerPointContextHelp")
        xPPointContextHelpButton.SetAttribute("label", My.Resources.Localization.PowerPointPolling)
        xPPointContextHelpButton.SetAttribute("screentip", My.Resources.Localization.PowerPointPolling)
        xPPointContextHelpButton.SetAttribute("supertip", My.Resources.Localization.PowerPointPolling)
        xPPointContextHelpButton.SetAttribute("onAction", "controlPowerPointContextHelp")
        xPPointContextHelpButton.SetAttribute("getVisible", "callbackGetVisible")
        xHelpMenu.AppendChild(xPPointContextHelpButton)

        Dim xOnlineTutorialsButton As XmlElement = xRibbonDoc.CreateElement("button")
        xOnlineTutorialsButton.SetAttribute("id", "OnlineTutorials")
        xOnlineTutorialsButton.SetAttribute("label", My.Resources.Localization.OnlineTutorials)
        xOnlineTutorialsButton.SetAttribute("screentip", My.Resources.Localization.OnlineTutorials)
        xOnlineTutorialsButton.SetAttribute("supertip", My.Resources.Localization.OnlineTutorials)
        xOnlineTutorialsButton.SetAttribute("onAction", "controlOnlineTutorials")
        xOnlineTutorialsButton.SetAttribute("getVisible", "callbackGetVisible")
        xHelpMenu.AppendChild(xOnlineTutorialsButton)

        Dim xAboutButton As XmlElement = xRibbonDoc.CreateElement("button")
        xAboutButton.SetAttribute("id", "About")
        ' The label, screentip and supertip all carry the same DisplayString result built from the
        ' AboutX template and the product name.
        xAboutButton.SetAttribute("label", DisplayString(My.Resources.Localization.AboutX, My.Application.Info.ProductName))
        xAboutButton.SetAttribute("screentip", DisplayString(My.Resources.Localization.AboutX, My.Application.Info.ProductName))
        xAboutButton.SetAttribute("supertip", DisplayString(My.Resources.Localization.AboutX, My.Application.Info.ProductName))
        xAboutButton.SetAttribute("onAction", "controlAbout")
        xAboutButton.SetAttribute("getVisible", "callbackGetVisible")
        xHelpMenu.AppendChild(xAboutButton)

        'Feedback
        Dim xFeedbackButton As XmlElement = xRibbonDoc.CreateElement("button")
        ' Although it has its own section, Feedback is appended to the Help menu as its fifth and
        ' last item, not to a separate group.
        xFeedbackButton.SetAttribute("id", "Feedback")
        xFeedbackButton.SetAttribute("label", My.Resources.Localization.Feedback)
        xFeedbackButton.SetAttribute("screentip", My.Resources.Localization.Feedback)
        xFeedbackButton.SetAttribute("supertip", My.Resources.Localization.Feedback)
        xFeedbackButton.SetAttribute("onAction", "controlFeedback")
        xFeedbackButton.SetAttribute("getVisible", "callbackGetVisible")
        xHelpMenu.AppendChild(xFeedbackButton)

        'Log Button
        If g_oSettings.IsDebugMode Then
            ' The Testing group is added only when g_oSettings.IsDebugMode is true during this
            ' call; changing the setting has no effect on a string already returned. The group has
            ' no getVisible, so it always shows when present, and its texts are fixed English.
            Dim xTestingGroup As XmlElement = xRibbonDoc.CreateElement("group")
            xTestingGroup.SetAttribute("id", "Testing.Group")
            xTestingGroup.SetAttribute("label", "Testing")
            xTabElement.AppendChild(xTestingGroup)

            Dim xVersionLabel As XmlElement = xRibbonDoc.CreateElement("labelControl")
            xVersionLabel.SetAttribute("id", "VersionLabel")
            ' The label shows the executing assembly's version, with all four components joined by
            ' dots.
            xVersionLabel.SetAttribute("label", Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
            xTestingGroup.AppendChild(xVersionLabel)

            ' The Log button sets getVisible even though its group has none, so the shared
            ' visibility callback can still hide just this button.
            Dim xLogButton As XmlElement = xRibbonDoc.CreateElement("button")
            xLogButton.SetAttribute("id", "Log")
            xLogButton.SetAttribute("label", "Log")
            xLogButton.SetAttribute("screentip", "Log")
            xLogButton.SetAttribute("supertip", "Log")
            xLogButton.SetAttribute("onAction", "controlLog")
            xLogButton.SetAttribute("getVisible", "callbackGetVisible")
            xTestingGroup.AppendChild(xLogButton)
        End If

        ' The root is attached only now, after the whole tree is built. This must come before
        ' WriteTo, because until then the document has no children.
        xRibbonDoc.AppendChild(xCustomUIElement)

        ' StringWriter collects the text in memory. No declaration node was created, so the output
        ' starts directly with the customUI element.
        Dim sw As New StringWriter()
        ' An XmlTextWriter created with default settings writes without indentation, so the whole
        ' markup comes out as one continuous string.
        Dim xw As New XmlTextWriter(sw)

        ' WriteTo sends the document's child nodes, here only the customUI tree, through the
        ' writer into the StringWriter, whose text is returned next.
        xRibbonDoc.WriteTo(xw)
        Return sw.ToString()

    End Function
End Module
