' Stand-in for the enums of the Office interop assemblies (PowerPoint, Office core, MS Graph): the values the add-in uses.
Namespace Microsoft.Office.Interop.PowerPoint
    Public Enum PpSelectionType : ppSelectionNone = 0 : ppSelectionSlides = 1 : ppSelectionShapes = 2 : ppSelectionText = 3 : End Enum
    Public Enum PpSlideShowState : ppSlideShowRunning = 1 : ppSlideShowPaused = 2 : ppSlideShowBlackScreen = 3 : ppSlideShowWhiteScreen = 4 : ppSlideShowDone = 5 : End Enum
    Public Enum PpSlideLayout : ppLayoutText = 2 : ppLayoutObject = 16 : End Enum
    Public Enum PpAutoSize : ppAutoSizeNone = 0 : ppAutoSizeShapeToFitText = 1 : End Enum
    Public Enum PpBorderType : ppBorderTop = 1 : ppBorderLeft = 2 : ppBorderBottom = 3 : ppBorderRight = 4 : End Enum
    Public Enum PpBulletType : ppBulletNone = 0 : ppBulletUnnumbered = 1 : ppBulletNumbered = 2 : End Enum
    Public Enum PpColorSchemeIndex : ppBackground = 1 : ppForeground = 2 : ppTitle = 4 : ppAccent1 = 6 : ppAccent3 = 8 : End Enum
    Public Enum PpDirection : ppDirectionLeftToRight = 1 : End Enum
    ''' <summary>
    ''' ppScaleXY is 2 in this stub, unlike PowerPoint, where ppScaleXY is 4 and 2 is
    ''' ppClipRelativeToSlide.
    ''' </summary>
    Public Enum PpExportMode : ppScaleXY = 2 : End Enum
    ''' <summary>
    ''' Two values differ from PowerPoint, where ppBulletAlphaLCParenRight is 9 and
    ''' ppBulletAlphaUCParenRight is 11, while 8 and 10 are the ParenBoth styles.
    ''' </summary>
    Public Enum PpNumberedBulletStyle : ppBulletAlphaLCPeriod = 0 : ppBulletAlphaUCPeriod = 1 : ppBulletArabicPeriod = 3 : ppBulletRomanLCPeriod = 6 : ppBulletRomanUCPeriod = 7 : ppBulletAlphaLCParenRight = 8 : ppBulletAlphaUCParenRight = 10 : End Enum
    Public Enum PpParagraphAlignment : ppAlignLeft = 1 : ppAlignCenter = 2 : End Enum
    Public Enum PpPlaceholderType : ppPlaceholderTitle = 1 : ppPlaceholderBody = 2 : ppPlaceholderCenterTitle = 3 : ppPlaceholderSubtitle = 4 : ppPlaceholderVerticalTitle = 5 : ppPlaceholderVerticalBody = 6 : ppPlaceholderObject = 7 : ppPlaceholderBitmap = 9 : End Enum
    Public Enum PpSaveAsFileType : ppSaveAsDefault = 11 : End Enum
    Public Enum PpShapeFormat : ppShapeFormatPNG = 2 : End Enum
    Public Enum PpWindowState : ppWindowNormal = 1 : ppWindowMinimized = 2 : ppWindowMaximized = 3 : End Enum
    Public Enum MsoAnimEffect : msoAnimEffectAppear = 1 : msoAnimEffectFly = 2 : msoAnimEffectFade = 10 : msoAnimEffectPathUp = 127 : msoAnimEffectTransparency = 62 : msoAnimEffectFlashBulb = 56 : End Enum
    Public Enum MsoAnimProperty : msoAnimOpacity = 10 : End Enum
    Public Enum MsoAnimTriggerType : msoAnimTriggerOnPageClick = 1 : msoAnimTriggerWithPrevious = 2 : msoAnimTriggerAfterPrevious = 3 : End Enum
    Public Enum MsoAnimType : msoAnimTypeMotion = 1 : msoAnimTypeSet = 5 : End Enum
    Public Enum MsoAnimateByLevel : msoAnimateLevelNone = 0 : End Enum
End Namespace
Namespace Microsoft.Office.Core
    Public Enum MsoTriState : msoTrue = -1 : msoFalse = 0 : msoTriStateMixed = -2 : End Enum
    Public Enum MsoAppLanguageID : msoLanguageIDUI = 2 : End Enum
    Public Enum MsoAutoShapeType : msoShapeRectangle = 1 : msoShapeRoundedRectangle = 5 : msoShapeOctagon = 6 : msoShapeOval = 9 : msoShapeCube = 14 : msoShapeBevel = 15 : msoShapeSmileyFace = 17 : msoShapeRightArrow = 33 : msoShapeCurvedRightArrow = 37 : msoShapeExplosion1 = 89 : msoShape5pointStar = 92 : msoShapeVerticalScroll = 101 : msoShapeOvalCallout = 107 : End Enum
    Public Enum MsoAutoSize : msoAutoSizeNone = 0 : msoAutoSizeShapeToFitText = 1 : msoAutoSizeTextToFitShape = 2 : End Enum
    Public Enum MsoControlType : msoControlButton = 1 : End Enum
    Public Enum MsoEditingType : msoEditingAuto = 0 : msoEditingCorner = 1 : End Enum
    Public Enum MsoFillType : msoFillSolid = 1 : msoFillPatterned = 2 : End Enum
    Public Enum MsoGradientStyle : msoGradientVertical = 2 : msoGradientDiagonalUp = 3 : msoGradientFromCenter = 7 : End Enum
    Public Enum MsoHorizontalAnchor : msoAnchorNone = 1 : msoAnchorCenter = 2 : End Enum
    Public Enum MsoVerticalAnchor : msoAnchorTop = 1 : msoAnchorMiddle = 3 : End Enum
    Public Enum MsoLineDashStyle : msoLineSolid = 1 : msoLineRoundDot = 3 : End Enum
    Public Enum MsoPresetTexture : msoTextureParchment = 15 : End Enum
    Public Enum MsoSegmentType : msoSegmentLine = 0 : End Enum
    Public Enum MsoShadowType : msoShadow14 = 14 : End Enum
    Public Enum MsoShapeType : msoAutoShape = 1 : msoChart = 3 : msoFreeform = 5 : msoGroup = 6 : msoEmbeddedOLEObject = 7 : msoLine = 9 : msoPicture = 13 : msoPlaceholder = 14 : msoTextEffect = 15 : msoTextBox = 17 : msoTable = 19 : End Enum
    Public Enum MsoTextOrientation : msoTextOrientationHorizontal = 1 : End Enum
    Public Enum MsoThemeColorSchemeIndex : msoThemeAccent1 = 5 : msoThemeAccent2 = 6 : msoThemeAccent3 = 7 : msoThemeAccent4 = 8 : msoThemeAccent5 = 9 : msoThemeAccent6 = 10 : End Enum
    Public Enum MsoZOrderCmd : msoBringToFront = 0 : msoSendToBack = 1 : msoBringForward = 2 : msoSendBackward = 3 : End Enum
End Namespace
Namespace Microsoft.Office.Interop.Graph
    Public Enum XlAxisGroup : xlPrimary = 1 : End Enum
    Public Enum XlAxisType : xlCategory = 1 : xlValue = 2 : End Enum
    Public Enum XlChartType : xlLine = 4 : xl3DColumn = -4100 : xlBubble3DEffect = 87 : End Enum
    Public Enum XlColorIndex : xlColorIndexNone = -4142 : End Enum
    Public Enum XlDataLabelPosition : xlLabelPositionCenter = -4108 : End Enum
    Public Enum XlDisplayBlanksAs : xlInterpolated = 3 : End Enum
    Public Enum XlLegendPosition : xlLegendPositionBottom = -4107 : End Enum
    Public Enum XlTickLabelPosition : xlTickLabelPositionLow = -4134 : xlTickLabelPositionNone = -4142 : End Enum
    Public Enum XlTickMark : xlTickMarkCross = 4 : xlTickMarkNone = -4142 : End Enum
End Namespace
