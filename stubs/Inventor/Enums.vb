' Stand-in for the Inventor API (Inventor is not available here): the enums the add-in uses.
' Values are this stand-in's own.
Namespace Inventor
    Public Enum ObjectTypeEnum
        kUnknownObject = 0
    End Enum
    Public Enum CommandTypesEnum
        kQueryOnlyCmdType = 1
    End Enum
    Public Enum ButtonDisplayEnum
        kDisplayTextInLearningMode = 1
        kAlwaysDisplayText = 2
        kNoTextWithIcon = 3
    End Enum
    Public Enum CommandControlTypeEnum
        kButtonControl = 1
        kPopupControl = 2
    End Enum
    ''' <summary>
    ''' Inventor also has an assembly document type and several others, which this stub lacks. Its
    ''' own numbers also differ from these (kPartDocumentObject is 12290 there), so integer
    ''' comparisons made against these values do not carry over.
    ''' </summary>
    Public Enum DocumentTypeEnum
        kUnknownDocumentObject = 0
        kPartDocumentObject = 1
        kDrawingDocumentObject = 2
    End Enum
    Public Enum SystemOfMeasureEnum
        kDefaultSystemOfMeasure = 0
        kMetricSystemOfMeasure = 1
    End Enum
    Public Enum DraftingStandardEnum
        kDefault_DraftingStandard = 0
    End Enum
    Public Enum PartFeatureExtentDirectionEnum
        kPositiveExtentDirection = 1
        kNegativeExtentDirection = 2
        kSymmetricExtentDirection = 3
    End Enum
    Public Enum PartFeatureOperationEnum
        kJoinOperation = 1
        kCutOperation = 2
        kSurfaceOperation = 3
    End Enum
    Public Enum PatternComputeTypeEnum
        kAdjustToModelCompute = 1
        kIdenticalCompute = 47361
    End Enum
    Public Enum SplineFitMethodEnum
        kSweetSplineFit = 1
        kACADSplineFit = 2
    End Enum
    Public Enum SweepProfileScalingEnum
        kNoProfileScaling = 1
    End Enum
    Public Enum SweepProfileOrientationEnum
        kNormalToPath = 1
    End Enum
    Public Enum ValueTypeEnum
        kStringType = 1
    End Enum
    Public Enum ViewOrientationTypeEnum
        kDefaultViewOrientation = 0
        kIsoTopLeftViewOrientation = 1
    End Enum
    Public Enum SurfaceTypeEnum
        kPlaneSurface = 1
        kCylinderSurface = 2
        kUnknownSurface = 0
    End Enum
    Public Enum CurveTypeEnum
        kUnknownCurve = 0
        kLineSegmentCurve = 1
        kCircleCurve = 2
        kCircularArcCurve = 3
        kBSplineCurve = 4
    End Enum
    Public Enum DimensionOrientationEnum
        kAlignedDim = 0
        kHorizontalDim = 1
        kVerticalDim = 2
    End Enum
    Public Enum HeadingPlacementEnum
        kHeadingAtTop = 1
        kNoHeading = 2
    End Enum
    Public Enum HorizontalTextAlignmentEnum
        kAlignTextLeft = 1
        kAlignTextCenter = 2
        kAlignTextRight = 3
    End Enum
    Public Enum MouseButtonEnum
        kLeftMouseButton = 1
        kRightMouseButton = 2
        kMiddleMouseButton = 4
    End Enum
    Public Enum ShiftStateEnum
        kNoShiftState = 0
        kShiftDown = 1
        kCtrlDown = 2
        kAltDown = 4
    End Enum
End Namespace
