' Stand-in for the FlexCell grid control's enums (FlexCell.AlignmentEnum …): the member names the program writes.
Namespace Global.FlexCell
    Public Enum AlignmentEnum
        General = 0
        LeftTop = 1
        LeftCenter = 2
        LeftBottom = 3
        CenterTop = 4
        CenterCenter = 5
        CenterBottom = 6
        RightTop = 7
        RightCenter = 8
        RightBottom = 9
        AlignGeneral = 0
        AlignLeftTop = 1
        AlignLeftCenter = 2
        AlignLeftBottom = 3
        AlignCenterTop = 4
        AlignCenterCenter = 5
        AlignCenterBottom = 6
        AlignRightTop = 7
        AlignRightCenter = 8
        AlignRightBottom = 9
        BottomCenter = 6
        BottomRight = 9
        flexAlignLeftCenter = 2
        flexAlignCenterCenter = 5
        flexAlignRightCenter = 8
    End Enum

    Public Enum CellTypeEnum
        TextBox = 0
        ComboBox = 1
        CheckBox = 2
        Button = 3
        Numeric = 4
        ComboList = 5
        CheckboxCell = 2
        CheckBoxType = 2
    End Enum

    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
        OwnerDrawn = 1
    End Enum

    Public Enum EdgeEnum
        EdgeLeft = 1
        EdgeRight = 2
        EdgeTop = 4
        EdgeBottom = 8
        EdgeOutline = 15
        EdgeVertical = 64
        EdgeHorizontal = 128
        EdgeAll = 207
    End Enum

    Public Enum LineStyleEnum
        LineNone = 0
        LineThin = 1
        LineMedium = 2
    End Enum

    Public Enum FixedRowColStyleEnum
        Flat = 0
        ThreeD = 1
        XP = 2
        System = 3
        XPStyle = 4
        UseXPStyle = 5
        UseXP = 6
        XpThemes = 7
        Vista = 8
        Office2007 = 9
        Style2003 = 10
        Plain3D = 11
        Show3D = 12
        NotRaised = 13
        Highlight = 14
        MixedStyle = 15
        SheetStyle = 16
        BandedRows = 17
        Custom = 18
        ThreeDCustom2 = 19
        EmbeddedSkins = 20
        UseExtraSpace = 21
        dl4 = 22
    End Enum

    Public Enum MoveToEnum
        NextRow = 0
        NextCol = 1
    End Enum

    Public Enum ResizeEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum ScrollBarsEnum
        None = 0
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum

    Public Enum SelectionModeEnum
        FreeSelection = 0
        MultiCell = 0
        Cell = 1
        FullColumn = 2
        ByRow = 3
        MultiRowSelection = 4
    End Enum

    Public Enum SortEnum
        Ascending = 0
        Descending = 1
    End Enum
End Namespace
