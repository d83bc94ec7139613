' Stand-in for the enumerations of the Infragistics grid and chart controls, which no registry
' serves. Only the values that the report controls and their designers name are here; Grid.vb
' and Chart.vb give them their meaning.

Namespace Infragistics.Win

    ''' <summary>
    ''' Declares only the members that the grid and chart code names; an unset field of each type
    ''' holds its first listed member.
    ''' </summary>
    Public Enum HAlign
        Left
        Center
        Right
    End Enum

    ''' <summary>
    ''' The library's type also has Default and True.
    ''' </summary>
    Public Enum DefaultableBoolean
        [False]
    End Enum

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit
        NoEdit
        Disabled
    End Enum

    Public Enum ColumnStyle
        [Default]
        DropDownList
    End Enum

    Public Enum ButtonDisplayStyle
        OnCellActivate
    End Enum

    Public Enum UltraGridAction
        EnterEditMode
        ExitEditMode
        Copy
        CopyWithHeaders
    End Enum

    Public Enum CellClickAction
        CellSelect
    End Enum

    Public Enum AllowMultiCellOperation
        Copy
    End Enum

    Public Enum PerformAutoSizeType
        VisibleRows
    End Enum

End Namespace

Namespace Infragistics.UltraChart.Shared.Styles

    Public Enum ChartType
        LineChart
        ScatterChart
        Composite
        CompositeChart
    End Enum

    Public Enum AxisNumber
        X_Axis
        Y_Axis
        X2_Axis
        Y2_Axis
    End Enum

    Public Enum AxisDataType
        Numeric
    End Enum

    Public Enum AxisRangeType
        Custom
    End Enum

    Public Enum AxisTickStyle
        Smart
        DataInterval
    End Enum

    Public Enum AxisLabelLayoutBehaviors
        Auto
    End Enum

    Public Enum TextOrientation
        Horizontal
        VerticalLeftFacing
        VerticalRightFacing
    End Enum

    Public Enum LineDrawStyle
        Dot
    End Enum

    Public Enum ColorModels
        LinearGradient
        CustomLinear
    End Enum

    Public Enum SymbolIcon
        None
        Dot
    End Enum

    Public Enum MeasureType
        Percentage
    End Enum

    Public Enum PaintElementType
        None
        Gradient
    End Enum

    Public Enum GradientStyle
        Horizontal
        Vertical
    End Enum

End Namespace

Namespace Infragistics.UltraChart.Core.Layers

    Public Enum SetLabelAxisType
        Automatic
        GridIndex
    End Enum

End Namespace
