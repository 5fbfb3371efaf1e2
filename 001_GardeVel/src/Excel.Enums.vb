Partial Public Class Excel

    ' Values handed on to Excel or Word are their documented constants; the others follow the
    ' library's own range checks and Select Cases.

    Public Enum ColType
        ''' <summary>
        ''' Members are 1-based column numbers that ExcelToDictionary, ExcelToADORecordset and the
        ''' combo, text and one-dimensional array readers pass straight to objWorksheet.Cells(row,
        ''' col). Several naming schemes share each number. xlColNone is 0, which fails their intCol
        ''' &lt; 1 test, so those readers return -3 before any cell is read.
        ''' </summary>
        xlColNone = 0
        xlo_A = 1
        ''' <summary>
        ''' Names holding the same number are aliases, so ColType.A = ColType.xlColA is True.
        ''' Enum.ToString on 1 may give any of the seven names that hold it, so only the number can
        ''' be relied on, never the name text.
        ''' </summary>
        A = 1
        xlColA = 1
        central_col = 1
        Number = 1
        ExcelTypeChar = 1
        ctAlpha = 1
        B = 2
        values_col = 2
        cName = 2
        ctNumeric = 2
        values2_col = 3
        ''' <summary>
        ''' String is a keyword, so this member needs brackets where it is declared. Callers can
        ''' still write ColType.String, because a name after a period needs none.
        ''' </summary>
        [String] = 3
        ExcelTypeDate = 3
        values3_col = 4
        xlColE = 5
        values4_col = 5
        values5_col = 6
        values6_col = 7
        xlColH = 8
        values7_col = 8
        values8_col = 9
        values9_col = 10
        ''' <summary>
        ''' ctLabel shares 10 with values9_col, and ctDate below shares 12 with values11_col. Used
        ''' as columns they therefore mean column J and column L.
        ''' </summary>
        ctLabel = 10
        xlColK = 11
        values10_col = 11
        values11_col = 12
        ctDate = 12
        xlColM = 13
        xlColN = 14
        xlColR = 18
        ''' <summary>
        ''' Letter names map by alphabet position: H is 8, K is 11, N is 14, R is 18, and T is the
        ''' 20th letter, hence 20.
        ''' </summary>
        T = 20
    End Enum

    ''' <summary>
    ''' ExcelToComboBox, ExcelToTextBox and ExcelToOneDArray replace any value outside 0 to 3 with
    ''' xloDown. They then step once per item: down adds 1 to the row, up subtracts 1 from it, right
    ''' adds 1 to the column and left subtracts 1. A read error during the walk gives -4, or -5 in
    ''' ExcelToOneDArray.
    ''' </summary>
    Public Enum DirectionType
        xloDown = 0
        ''' <summary>
        ''' DownAcross and dNone are both 0, so passing either one walks down exactly like xloDown.
        ''' </summary>
        DownAcross = 0
        dNone = 0
        xloRight = 1
        xloUp = 2
        xloLeft = 3
    End Enum

    Public Enum DisplayType
        xloNormal = 0
        HorizontalStack = 0
        CurrentSelectionOnly = 0
        dNone = 0
        xlDisplayNormal = 0
        xloTranspose = 1
    End Enum

    Public Enum BorderEdges
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Enum EdgeStyle
        xlNoLine = -4142
    End Enum

    Public Enum EdgeType
        xloRaised = 0
    End Enum

    ''' <summary>
    ''' CellDataAll below is defined as xloValues, so it carries -4163 like xlValues rather than a
    ''' value of its own.
    ''' </summary>
    Public Enum CellDataType
        xloValues = -4163
        xlValues = -4163
        xloFormulas = -4123
        xloComments = -4144
    End Enum

    Public Enum CellPartType
        xloPart = 2
        xlPart = 2
    End Enum

    Public Enum PatternType
        xloPatternNone = -4142
        xlPatternNone = -4142
        xlNone = -4142
        xloPatternGray50 = -4125
        xlPatternGray25 = -4124
        xlPatternGray16 = 17
        xlGray16 = 17
        Red = 1
    End Enum

    Public Enum WeightType
        xloHairline = 1
        xloMedium = -4138
        xlMedium = -4138
    End Enum

    Public Enum LineStyleType
        xloContinuous = 1
        xlContinuous = 1
        ContinuousBorder = 1
    End Enum

    Public Enum BorderType
        xloDiagonalDown = 5
        LeftRightBorder = 7
        btOutsideTopLetfBottomRightBorders = 9
    End Enum

    Public Enum PasteType
        xloPasteAll = -4104
        xlPasteAll = -4104
    End Enum

    Public Enum PasteSpecialOperation
        xloPasteSpecialOperationNone = -4142
        xlPasteSpecialOperationNone = -4142
    End Enum

    Public Enum CellInsertionType
        xloOverwriteCells = 0
        InsertDeleteCells = 1
    End Enum

    Public Enum WebFormatType
        xloWebFormatAll = 1
        ENTIRE_DOCUMENT = 1
    End Enum

    Public Enum TextQualifierType
        xloNone = -4142
        xlTextQualifierNone = -4142
    End Enum

    Public Enum FillType
        xloDefault = 0
        Series = 2
    End Enum

    Public Enum ChartType
        xloLine = 4
        xl3DColumn = -4100
        ClusteredColumn = 51
    End Enum

    Public Enum SeriesType
        xloColumns = 2
        xlColumns = 2
        SeriesInColumns = 2
    End Enum

    Public Enum LocationType
        xloLocationAsNewSheet = 1
        xloLocationAsObject = 2
        chLocationOwningWorksheet = 2
    End Enum

    Public Enum XLPageBreakType
        xloXLPageBreakAutomatic = -4105
        xloXLPageBreakManual = -4135
    End Enum

    Public Enum PageBreakType
        xlPageBreakManual = -4135
    End Enum

    Public Enum UnderlineType
        xlUnderlineStyleSingle = 2
        xlUnderlineStyleDouble = -4119
    End Enum

    Public Enum HorizontalTextType
        xlCenter = -4108
        xlHAlignCenter = -4108
    End Enum

    Public Enum VerticalTextType
        xlVAlignCenter = -4108
    End Enum

    Public Enum MacroType
        xloAutoOpen = 1
        xlAutoOpen = 1
        xloAutoClose = 2
    End Enum

    Public Enum FileFormatType
        xlHtml = 44
    End Enum

    Public Enum PlacementType
        xloMoveAndSize = 1
    End Enum

    Public Enum CommentViewType
        xloNoIndicator = 0
    End Enum

    Public Enum TableType
        ware1_tbl = 1
        xloTableFormatColorful1 = 8
        ware9_tbl = 9
        ware33_tbl = 33
        ware37_tbl = 37
    End Enum

    Public Enum ParagraphAlignType
        xloAlignParagraphLeft = 0
        left_pa = 0
        center_pa = 1
        justify_pa = 3
    End Enum

    Public Enum OrientationType
        xloOrientationPortrait = 0
        xlPortrait = 0
        xloOrientationLandscape = 1
        xlLandscape = 1
    End Enum

    Public Enum SortOrderType
        xloAscending = 0
        xlAscending = 0
        ASCENDING = 0
        DESCENDING = 1
    End Enum

    Public Enum AddTextType
        xloBeforeFirstCharacter = 0
        xloAfterLastCharacter = 1
        xloAfterNthCharacter = 2
    End Enum

    Public Enum CommentChangeType
        xloCommentAdd = 0
        xloCommentRemove = 1
    End Enum

    Public Enum JustifyType
        xloLeftJustify = 0
    End Enum

    Public Enum ComputeType
        xlNone = -1
        xloAdd = 0
        xloSubtract = 1
        xloMultiply = 2
        xlMultiply = 2
        xloDivide = 3
        xloExponent = 4
        xloRound = 5
        xloRunFunction = 6
        xloCustom = 7
    End Enum

    ''' <summary>
    ''' Only xloNONE, xloABS and xlNoFunction set a value. Each later name is one more than the name
    ''' above it, so xloACOS is 1 and xloASINH is 4 (ABS 0, ACOS 1, ACOSH 2, ASIN 3, ASINH 4).
    ''' Inserting a name moves every later value up by one, so a stored number would then pick a
    ''' different function.
    ''' </summary>
    Public Enum FunctionType
        xloNONE = -1
        xloABS = 0
        xlNoFunction = 0
        xloACOS
        xloACOSH
        xloASIN
        xloASINH
        xloATAN
        xloATANH
        xloCOS
        xloCOSH
        xloDAY
        xloDEGREES
        xloEVEN
        xloEXP
        xloFACT
        xloFISHER
        xloFISHERINV
        xloGAMMALN
        xloHOUR
        xloINT
        xloLN
        xloLOG10
        xloMINUTE
        xloMONTH
        xloNORMSDIST
        xloNORMSINV
        xloODD
        xloRADIANS
        xloSECOND
        xloSIGN
        xloSIN
        xloSINH
        xloSQRT
        xloTAN
        xloTANH
        xloYEAR
        ''' <summary>
        ''' Counting on from xloABS = 0, xloTRUE ends the run at 35.
        ''' </summary>
        xloTRUE
    End Enum

    Public Enum CharType
        xloNonPrinting = 0
        xloAlpha = 1
        xloNonNumeric = 2
        xloAlphaAndNonNumeric = 3
        xloNumeric = 4
    End Enum

    Public Enum RemoveTextType
        xloRemoveFromLeft = 0
        xloRemoveFromRight = 1
    End Enum

    Public Enum SpaceType
        xloExcess = 0
        xloLeading = 1
        xloTrailing = 2
        xloAll = 3
    End Enum

    Public Enum ValueSignType
        xloFixTrailingNegativeSigns = 0
        xloNegativeToPositive = 1
        xloPositiveToNegative = 2
    End Enum

    Public Enum TextCaseType
        xloProper = 0
        xloUpper = 1
        xloLower = 2
        xloSentence = 3
        xloToggle = 4
    End Enum

    Public Enum RowShadeType
        xloStandard = 0
        xloConditional = 1
    End Enum

    Public Enum ScopeType
        xloRange = 0
        xloWorkbook = 1
        xloWorksheet = 2
    End Enum

    Public Enum CenterType
        xloCenterVertically = 0
        xloCenterHorizontally = 1
        xlCenterHorizontally = 1
    End Enum

    Public Enum HeaderType
        xloHeaderLeft = 0
        xloHeaderCenter = 1
        xloHeaderRight = 2
        xlHeaderRight = 2
    End Enum

    Public Enum FooterType
        xloFooterLeft = 0
        xloFooterCenter = 1
        xloFooterRight = 2
        xlFooterRight = 2
    End Enum

    Public Enum MarginType
        xloMarginBottom = 0
        xlBottomMargin = 0
        xloMarginFooter = 1
        xloMarginHeader = 2
        xloMarginLeft = 3
        xloMarginRight = 4
        xloMarginTop = 5
    End Enum

    Public Enum TitleType
        xloTitleColumn = 0
        xloTitleRow = 1
        xlTitleRows = 1
    End Enum

    Public Enum FontType
        xloRegular = 0
        xloBold = 1
        FontBold = 1
        Bold = 1
        xloItalic = 2
        xloBoldItalic = 3
        xlBoldItalic = 3
    End Enum

    Public Enum FontSpecialType
        xloStrikethrough = 0
        xlStrikethrough = 0
        xloSubscript = 1
        xloSuperscript = 2
    End Enum

    Public Enum CalcType
        xloAutomatic = 0
        xlAutomatic = 0
        xlCalculationAutomatic = 0
        xlCalculationManual = 1
    End Enum

    Public Enum InsertType
        xloBefore = 0
        itBefore = 0
        xloAfter = 1
        xlInsertAfter = 1
        xloEnd = 2
    End Enum

    Public Enum DelimiterType
        xloTabDelimiter = 0
        xloSemicolonDelimiter = 1
        xloCommaDelimiter = 2
        Comma = 2
        xloSpaceDelimiter = 3
    End Enum

    ' Names the demo uses bare (Imports GardeVel.Excel).
    Public Const COL_A As ColType = ColType.A, COL_D As ColType = 4, COL_F As ColType = ColType.values5_col
    ''' <summary>
    ''' COL_H takes 8 and COL_N takes 14 from their ColType names. On the line above, COL_D is the
    ''' bare literal 4, the same number as ColType.values3_col, and COL_F is values5_col, which is
    ''' 6.
    ''' </summary>
    Public Const COL_H As ColType = ColType.xlColH, COL_N As ColType = ColType.xlColN
    Public Const PAT_YELLOW As PatternType = 1, PAT_ORANGE As PatternType = 1
    Public Const PAT_DEFAULT As PatternType = PatternType.xloPatternNone
    ''' <summary>
    ''' SHADE_SUNKEN is 1, a number EdgeType does not name, since EdgeType names only xloRaised (0).
    ''' </summary>
    Public Const SHADE_RAISED As EdgeType = EdgeType.xloRaised, SHADE_SUNKEN As EdgeType = 1
    ''' <summary>
    ''' WEIGHT_THICK is 4, which lies outside WeightType's named values of 1 and -4138.
    ''' </summary>
    Public Const WEIGHT_THICK As WeightType = 4
    Public Const DIR_RIGHT As DirectionType = DirectionType.xloRight
    Public Const SHADE_ALTERNATE_FILL As RowShadeType = RowShadeType.xloConditional
    ''' <summary>
    ''' 2 is one past xloConditional (1), the last named RowShadeType member.
    ''' </summary>
    Public Const SHADE_ALTERNATE_FILL_REMOVE As RowShadeType = 2
    Public Const SIGN_NORMALIZE As ValueSignType = ValueSignType.xloFixTrailingNegativeSigns
    Public Const SIGN_POSITIVE As ValueSignType = ValueSignType.xloNegativeToPositive
    Public Const SIGN_NEGATIVE As ValueSignType = ValueSignType.xloPositiveToNegative
    ''' <summary>
    ''' SIGN_REVERSE carries 3, one past xloPositiveToNegative (2), the last named ValueSignType
    ''' member.
    ''' </summary>
    Public Const SIGN_REVERSE As ValueSignType = 3
    Public Const CASE_PROPER As TextCaseType = TextCaseType.xloProper, CASE_UPPER As TextCaseType = TextCaseType.xloUpper
    Public Const CASE_LOWER As TextCaseType = TextCaseType.xloLower, CASE_SENTENCE As TextCaseType = TextCaseType.xloSentence
    Public Const CASE_TOGGLE As TextCaseType = TextCaseType.xloToggle
    Public Const ADDTEXT_LEFT As AddTextType = AddTextType.xloBeforeFirstCharacter
    Public Const ADDTEXT_RIGHT As AddTextType = AddTextType.xloAfterLastCharacter
    Public Const ADDTEXT_POSITION As AddTextType = AddTextType.xloAfterNthCharacter
    Public Const REMOVETEXT_LEFT As RemoveTextType = RemoveTextType.xloRemoveFromLeft
    Public Const REMOVETEXT_RIGHT As RemoveTextType = RemoveTextType.xloRemoveFromRight
    ''' <summary>
    ''' REMOVETEXT_POSITION is 2, after xloRemoveFromLeft (0) and xloRemoveFromRight (1), and has no
    ''' RemoveTextType name of its own.
    ''' </summary>
    Public Const REMOVETEXT_POSITION As RemoveTextType = 2
    Public Const ALL_SPACES As SpaceType = SpaceType.xloAll
    Public Const CHAR_ALPHA As CharType = CharType.xloAlpha, CHAR_NONNUMERIC As CharType = CharType.xloNonNumeric
    Public Const CHAR_NUMERIC As CharType = CharType.xloNumeric
    ''' <summary>
    ''' FUNC_ASINH is FunctionType.xloASINH, which the implicit numbering makes 4.
    ''' </summary>
    Public Const FUNC_ASINH As FunctionType = FunctionType.xloASINH
    Public Const CellDataAll As CellDataType = CellDataType.xloValues
    Public Const CellDataComments As CellDataType = CellDataType.xloComments
    Public Const CellPartSubString As CellPartType = CellPartType.xloPart
    ''' <summary>
    ''' COMMENT_INDICATOR is -1, below xloNoIndicator (0), the only named CommentViewType member.
    ''' </summary>
    Public Const COMMENT_INDICATOR As CommentViewType = -1
    ''' <summary>
    ''' COMMENT_USERNAME is 0 and COMMENT_AUTHOR is 1, taken from xloCommentAdd and
    ''' xloCommentRemove.
    ''' </summary>
    Public Const COMMENT_USERNAME As CommentChangeType = CommentChangeType.xloCommentAdd
    Public Const COMMENT_AUTHOR As CommentChangeType = CommentChangeType.xloCommentRemove
    ''' <summary>
    ''' WEB_STANDARD is 1, shared by xloWebFormatAll and ENTIRE_DOCUMENT. WEB_QUOTES is 2, which
    ''' WebFormatType does not name.
    ''' </summary>
    Public Const WEB_STANDARD As WebFormatType = WebFormatType.xloWebFormatAll, WEB_QUOTES As WebFormatType = 2

    ''' <summary>
    ''' ExcelToDictionary, ExcelToADORecordset and ExcelToComboBox return their codes as literals,
    ''' such as 1 on success and -1 when IsExcelUp is False, not through these constants. Changing a
    ''' value here therefore does not change what they return.
    ''' </summary>
    Private Const EXCEL_SUCCESS As Short = 1
    Private Const EXCEL_NOTINSTALLED As Short = -1
    Private Const EXCEL_CONN_FAILURE As Short = -2
    Private Const EXCEL_INVALID_INPUT As Short = -3
    Private Const EXCEL_CELL_NOT_EMPTY As Short = -4
    Private Const EXCEL_RUNTIME_ERROR As Short = -5

    ' BIFF records written by CreateWorkbookFile, fields packed in this order.
    Private Structure BEG_FILE_RECORD
        ''' <summary>
        ''' The record begins with the two Shorts opcode and length. The two Shorts after them are
        ''' the record's data, so 4 bytes follow the header in an 8-byte record.
        ''' </summary>
        Public opcode As Short
        Public length As Short
        Public version As Short
        Public ftype As Short
    End Structure

    Private Structure PRINT_GRIDLINES_RECORD
        ''' <summary>
        ''' After the opcode and length this record carries a single Short, for 6 bytes in all.
        ''' </summary>
        Public opcode As Short
        Public length As Short
        Public PrintFlag As Short
    End Structure

    ''' <summary>
    ''' A Structure defaults to sequential layout, and every field here falls on its natural
    ''' boundary: col1 at byte 4, col2 at byte 5 and ColumnWidth at byte 6. That gives 8 bytes with
    ''' no padding. col1 and col2 are Bytes, so they can hold column numbers from 0 to 255 only.
    ''' </summary>
    Private Structure COLWIDTH_RECORD
        Public opcode As Short
        Public length As Short
        Public col1 As Byte
        Public col2 As Byte
        Public ColumnWidth As Short
    End Structure

    ''' <summary>
    ''' This record is only the opcode and length, 4 bytes, with no data after them.
    ''' </summary>
    Private Structure END_FILE_RECORD
        Public opcode As Short
        Public length As Short
    End Structure

    ' Called first by New(); nothing else tells what it does, so it does nothing.
    Private Sub MoMoney()
    End Sub

End Class
