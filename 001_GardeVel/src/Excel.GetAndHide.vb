' Reads and hides parts of the Excel session held by the Excel class, builds A1-style addresses,
' and highlights duplicate rows. Most public methods first call IsExcelUp and then activate
' objWorkbook before touching objWorksheet, so those shared fields must be set before any call.
' Errors are trapped with On Error Resume Next and reported as negative status codes, with 1 for
' success; GetRange reports failure as a string starting with "#ERR" instead. GetRange and its
' private helper GetRange2 turn row and column numbers into addresses, which
' HighlightDuplicateRows passes to SetPattern, SetFontColor and SetColor. Option Compare Text
' makes the = string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel
	
	'local variable(s) to hold property value(s)
	
	
	'*********************************************************************************
	'* ROUTINE : UnfreezePanes
	'* PURPOSE : This function unfreezes the panes of the active workbook window.
	'* INPUT   : N/A
	'*
	Public Function UnfreezePanes() As Short
        ' Status codes are -1 when IsExcelUp reports no Excel, -2 when the workbook cannot be
        ' activated, -3 when the freeze cannot be cleared, and 1 on success; the same -1 and -2
        ' meanings recur throughout the file.
        On Error Resume Next

        If IsExcelUp() = False Then
            UnfreezePanes = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            UnfreezePanes = -2
            Exit Function
        End If

        ' Only the workbook's first window is changed; any further windows open on the same
        ' workbook keep their frozen panes.
        objWorkbook.Windows(1).FreezePanes = False
        If Err.Number <> 0 Then
            UnfreezePanes = -3
            Exit Function
        End If

        UnfreezePanes = 1
    End Function

	''' <summary>
	''' Returns the width of one column of objWorksheet, or a negative code: -1 for no Excel, -2
	''' when activation fails, -3 for a column outside 0 to MAX_COLS, and -4 when the read fails. A
	''' width is never negative, so callers can tell a code from a width by its sign.
	''' </summary>
	Public Function GetColumnWidth(ByVal intCol As Excel.ColType) As Integer
        On Error Resume Next

        If IsExcelUp() = False Then
            GetColumnWidth = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetColumnWidth = -2
            Exit Function
        End If

        If intCol < 0 Or intCol > MAX_COLS Then
            GetColumnWidth = -3
            Exit Function
        End If

        ' ColumnWidth is a Double, and the Integer result rounds it, so a width of 8.43 comes back
        ' as 8; a successful read returns the width itself rather than 1.
        GetColumnWidth = objWorksheet.Columns(intCol).ColumnWidth
        If Err.Number <> 0 Then
            GetColumnWidth = -4
            Exit Function
        End If

    End Function

    '*********************************************************************************
    Public Function GetExcelObject(ByRef objExcelApp As Object) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            GetExcelObject = -1
            Exit Function
        End If

        ' The caller receives the same application reference this class holds, so anything done
        ' through it acts on the session the other methods use.
        objExcelApp = Me.objExcel
        If Err.Number <> 0 Then
            GetExcelObject = -2
            Exit Function
        End If

        GetExcelObject = 1
    End Function

    Public Function GetRangeObject(ByRef objExcelRange As Object, ByVal strRange As String) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            GetRangeObject = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetRangeObject = -2
            Exit Function
        End If

        ' strRange goes to Worksheet.Range unchanged, so any address Excel accepts works, such as
        ' "A1:D10" or a string built by GetRange; an address Excel rejects raises an error that
        ' becomes -3.
        objExcelRange = objWorksheet.Range(strRange)
        If Err.Number <> 0 Then
            GetRangeObject = -3
            Exit Function
        End If

        GetRangeObject = 1
    End Function

    '*********************************************************************************
    Public Function GetRange(ByVal intStartRow As Integer, ByVal intStartCol As Excel.ColType, Optional ByVal intEndRow As Integer = 0, Optional ByVal intEndCol As Excel.ColType = 0) As String
        'returns a range string

        'RETURN VAULES:
        'Range string (e.g. "A1" or "A1:D10")

        'PARAMETERS:
        'intStartRow ( Type: Integer, Opt: No)
        'intStartCol ( Type: Excel.ColType, Opt: No)
        'intEndRow (Type: Integer,  Opt: Yes)
        'intEndCol (Type: Excel.ColType,  Opt: Yes)

        'PROCESS FLOW:
        'edit parameters

        'build range string

        'return range string

        Dim strRange As String

        'edit params

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            GetRange = "#ERR - Invalid row/column."
            Exit Function
        End If

        ' The end row and end column may be 0, their default, which means no end cell was given;
        ' the start values must be 1 or more.
        If intEndRow < 0 Or intEndRow > MAX_ROWS Then
            GetRange = "#ERR - Invalid row/column."
            Exit Function
        End If

        If intStartCol < 1 Or intStartCol > MAX_COLS Then
            GetRange = "#ERR - Invalid row/column."
            Exit Function
        End If

        If intEndCol < 0 Or intEndCol > MAX_COLS Then
            GetRange = "#ERR - Invalid row/column."
            Exit Function
        End If

        On Error Resume Next

        'build range string

        If IsExcelUp() = False Then
            GetRange = "#ERR - Excel not active."
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetRange = "#ERR - No workbook."
            Exit Function
        End If

        strRange = GetRange2(intStartRow, intStartCol)

        ' Only the end row decides whether a second cell is added: GetRange(1, 1) gives "A1" and
        ' GetRange(1, 1, 10, 4) gives "A1:D10".
        If intEndRow > 0 Then
            strRange = strRange & ":" & GetRange2(intEndRow, intEndCol)
        End If

        'return value

        If Err.Number <> 0 Then
            ' Any error raised while the address was built stays pending under Resume Next, and
            ' this replaces the whole result.
            GetRange = "#ERR - Unknown error."
            Exit Function
        End If

        GetRange = strRange

    End Function

	'*********************************************************************************
    Private Function GetRange2(ByVal intRow As Integer, ByVal intCol As Excel.ColType) As String
        'private version of GetRange -- no error checking for valid param values
        Dim strColChars(25) As String 'array of column char values A-Z
        Dim strColChars2(229) As String 'array of column char values AA-IV (columns 27-256)
        Dim intC1 As Short 'column char loop counter #1
        Dim intC2 As Short 'column char loop counter #2
        Dim intD As Short 'array element counter

        ' The bounds are checked again so that this helper returns "ERR" instead of indexing
        ' outside its letter tables.
        If intRow < 1 Or intRow > MAX_ROWS Then
            GetRange2 = "ERR"
            Exit Function
        End If

        If intCol < 1 Or intCol > MAX_COLS Then
            GetRange2 = "ERR"
            Exit Function
        End If

        On Error Resume Next

        'front load the column array
        strColChars(0) = "A"
        strColChars(1) = "B"
        strColChars(2) = "C"
        strColChars(3) = "D"
        strColChars(4) = "E"
        strColChars(5) = "F"
        strColChars(6) = "G"
        strColChars(7) = "H"
        strColChars(8) = "I"
        strColChars(9) = "J"
        strColChars(10) = "K"
        strColChars(11) = "L"
        strColChars(12) = "M"
        strColChars(13) = "N"
        strColChars(14) = "O"
        strColChars(15) = "P"
        strColChars(16) = "Q"
        strColChars(17) = "R"
        strColChars(18) = "S"
        strColChars(19) = "T"
        strColChars(20) = "U"
        strColChars(21) = "V"
        strColChars(22) = "W"
        strColChars(23) = "X"
        strColChars(24) = "Y"
        strColChars(25) = "Z"

        'determine range
        If intCol < 27 Then 'single column char (e.g. a1) (a-z)
            ' Columns 1 to 26 map straight onto the letter table, so column 3 with row 7 gives
            ' strColChars(2) & 7 = "C7".
            GetRange2 = strColChars(intCol - 1) & intRow
            Exit Function
        End If

        'column is two char (e.g. aa1) (aa-iv)

        'build the array of values
        intC1 = 0
        ' The table is filled in the order AA, AB, ... AZ, BA, ..., and the first letter advances
        ' after each run of 26; intD starts at 0 as a new local and counts the entries written.
        Do
            intC2 = 0
            Do
                strColChars2(intD) = strColChars(intC1) & strColChars(intC2)
                intD = intD + 1
                ' Stopping at 230 entries ends the fill at IV and keeps intD inside strColChars2,
                ' whose last index is 229.
                If intD = 230 Then Exit Do
                intC2 = intC2 + 1
            Loop While intC2 <= 25
            If intD = 230 Then Exit Do
            intC1 = intC1 + 1
        Loop While intC1 <= 25

        GetRange2 = strColChars2(intCol - 27) & intRow

        If Err.Number <> 0 Then
            GetRange2 = "ERR"
            Exit Function
        End If

    End Function

	'*********************************************************************************
	Public Function GetRowHeight(ByVal lngRow As Long) As Integer
        On Error Resume Next

        If IsExcelUp() = False Then
            GetRowHeight = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetRowHeight = -2
            Exit Function
        End If

        If lngRow < 0 Or lngRow > MAX_ROWS Then
            GetRowHeight = -3
            Exit Function
        End If

        ' RowHeight is a Double in points and is rounded into the Integer result; as in
        ' GetColumnWidth, a successful read returns the height rather than 1.
        GetRowHeight = objWorksheet.Rows(lngRow).RowHeight
        If Err.Number <> 0 Then
            GetRowHeight = -4
            Exit Function
        End If

    End Function

	'*********************************************************************************
	Public Function GetWorkbookNames(ByRef objArray As Object) As Short
        On Error Resume Next

        Dim objApp As Object
        Dim objAWB As Object
        Dim objWB As Object

        ' Attaches to whichever Excel instance is already running rather than the one held in
        ' objExcel, so the names may come from another session. When none is running, objApp stays
        ' Nothing and the result is -1.
        objApp = GetObject(, "Excel.Application")
        If objApp Is Nothing Then
            GetWorkbookNames = -1
            Exit Function
        End If
        ' ActiveWorkbook is read only to detect an unusable instance; an error here gives -2.
        objAWB = objApp.ActiveWorkbook
        If Err.Number <> 0 Then
            GetWorkbookNames = -2
            Exit Function
        End If

        ' From here on, an error jumps to errEH, which releases both references and returns -3.
        On Error GoTo errEH

        Dim intCount As Short

        'loop thru all workbooks
        intCount = 0
        For Each objWB In objApp.Workbooks
            ' The array grows by one element per workbook, so on success its upper bound is the
            ' workbook count minus one.
            ReDim Preserve objArray(intCount)
            objArray(intCount) = objWB.Name
            intCount = intCount + 1
        Next objWB

        objAWB = Nothing
        objApp = Nothing

        ' Having no workbooks also returns -2, the same code as an ActiveWorkbook failure, and
        ' leaves objArray unchanged.
        If intCount = 0 Then
            GetWorkbookNames = -2
            Exit Function
        End If

        GetWorkbookNames = 1
        Exit Function

errEH:
        objAWB = Nothing
        objApp = Nothing

        GetWorkbookNames = -3
    End Function

	'*********************************************************************************
	Public Function GetWorkbookObject(ByRef objExcelWorkbook As Object) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            GetWorkbookObject = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetWorkbookObject = -2
            Exit Function
        End If

        ' This hands out the reference held in objWorkbook, not Excel's active workbook.
        objExcelWorkbook = Me.objWorkbook
        If Err.Number <> 0 Then
            GetWorkbookObject = -3
            Exit Function
        End If

        GetWorkbookObject = 1
    End Function

    '*********************************************************************************
    Public Function GetWorksheetNames(ByRef objArray As Object) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            GetWorksheetNames = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetWorksheetNames = -2
            Exit Function
        End If

        On Error GoTo errEH

        Dim vntCurrent As Short
        Dim objWks As Object

        'loop thru all worksheets
        vntCurrent = 0
        ' Sheets covers every sheet type, chart sheets included, in tab order; the array is
        ' resized on each pass, so its last index is the sheet count minus one.
        For Each objWks In objWorkbook.Sheets
            ReDim Preserve objArray(vntCurrent)
            objArray(vntCurrent) = objWks.Name
            vntCurrent = vntCurrent + 1
        Next objWks

        GetWorksheetNames = 1
        Exit Function

errEH:
        GetWorksheetNames = -3
    End Function

    '*********************************************************************************
    Public Function GetWorksheetObject(ByRef objExcelWorksheet As Object) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            GetWorksheetObject = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            GetWorksheetObject = -2
            Exit Function
        End If

        ' This returns the workbook's ActiveSheet, which can differ from objWorksheet, the sheet
        ' the other methods here read and change.
        objExcelWorksheet = objWorkbook.ActiveSheet
        If Err.Number <> 0 Then
            GetWorksheetObject = -3
            Exit Function
        End If

        GetWorksheetObject = 1
    End Function

    '*********************************************************************************
    Public Function HideColumn(ByVal intCol As Excel.ColType) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            HideColumn = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            HideColumn = -2
            Exit Function
        End If

        If intCol < 0 Or intCol > MAX_COLS Then
            HideColumn = -3
            Exit Function
        End If

        ' The column is hidden on objWorksheet, which need not be the sheet Excel is showing;
        ' hiding an already hidden column still returns 1.
        objWorksheet.Columns(intCol).Hidden = True
        If Err.Number <> 0 Then
            HideColumn = -4
            Exit Function
        End If

        HideColumn = 1
    End Function

    '*********************************************************************************
    Public Function HideExcel() As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            HideExcel = -1
            Exit Function
        End If

        ' The workbook is not activated first because only the application's Visible property
        ' changes; Excel keeps running hidden.
        objExcel.Visible = False
        If Err.Number <> 0 Then
            HideExcel = -2
            Exit Function
        End If

        HideExcel = 1
    End Function

    '*********************************************************************************
    Public Function HideRow(ByVal intRow As Integer) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            HideRow = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            HideRow = -2
            Exit Function
        End If

        If intRow < 0 Or intRow > MAX_ROWS Then
            HideRow = -3
            Exit Function
        End If

        ' The row is hidden on objWorksheet, with the same codes as HideColumn: -3 for a row
        ' outside 0 to MAX_ROWS and -4 when Excel refuses.
        objWorksheet.Rows(intRow).Hidden = True
        If Err.Number <> 0 Then
            HideRow = -4
            Exit Function
        End If

        HideRow = 1
    End Function

    '*********************************************************************************
    Public Function HideWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal blnVeryHidden As Boolean = False) As Short
        On Error Resume Next

        Dim objWSht As Object

        Dim blnRetVal As Boolean

        If IsExcelUp() = False Then
            HideWorksheet = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            HideWorksheet = -2
            Exit Function
        End If

        ' The type of objWSheet decides which sheet is hidden. A non-empty String is taken as a
        ' sheet name and a positive Integer as a 1-based index into Worksheets. Anything else,
        ' including the default Nothing, falls back to objWorksheet.
        Select Case CShort(VarType(objWSheet))
            Case VariantType.String
                If Len(objWSheet) > 0 Then
                    blnRetVal = True
                Else
                    blnRetVal = False
                End If
            ' VariantType.Integer is the 32-bit Integer, so a Short or Long index falls to Case
            ' Else and hides objWorksheet instead.
            Case VariantType.Integer
                If objWSheet > 0 Then
                    blnRetVal = True
                Else
                    blnRetVal = False
                End If
            Case VariantType.Single, VariantType.Currency, VariantType.Date
                blnRetVal = False
            Case Else
                blnRetVal = False
        End Select

        If blnRetVal = True Then
            objWSht = objWorkbook.Worksheets(objWSheet)

            If blnVeryHidden = True Then
                ' 2 is xlSheetVeryHidden, which Excel's Unhide command does not list; 0 is
                ' xlSheetHidden.
                objWSht.Visible = 2
            Else
                objWSht.Visible = 0
            End If
        Else
            If blnVeryHidden = True Then
                objWorksheet.Visible = 2
            Else
                objWorksheet.Visible = 0
            End If
        End If

        ' One check covers both branches, so a name or index not found in Worksheets, or an
        ' attempt to hide the last visible sheet, which Excel refuses, ends as -3.
        If Err.Number <> 0 Then
            HideWorksheet = -3
            Exit Function
        End If

        HideWorksheet = 1
    End Function

    ''' <summary>
    ''' Marks every row in the block whose cell values, joined left to right into one string, equal
    ''' those of another row in the block. Both rows of each matching pair get the pattern, plus the
    ''' font colour and fill colour when those are above 0. Returns -1 and -2 as elsewhere, -3 for a
    ''' row or column outside 1 to MAX_ROWS or 1 to MAX_COLS, -4 for a runtime error after
    ''' validation, and 1 when done.
    ''' </summary>
    Public Function HighlightDuplicateRows(ByVal intStartRow As Integer, ByVal intStartCol As Excel.ColType, ByVal intEndRow As Integer, ByVal intEndCol As Excel.ColType, Optional ByVal blnBinaryCompare As Boolean = False, Optional ByVal intPattern As Excel.PatternType = Excel.PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0, Optional ByRef objCells As Object = Nothing, Optional ByVal blnStopAtEmptyRow As Boolean = False) As Short
        On Error Resume Next

        Dim strCell1 As String
        Dim strCell2 As String
        Dim strRange As String
        Dim lngR1 As Integer
        Dim lngR2 As Integer
        Dim lngC1 As Integer
        Dim lngC2 As Integer

        Dim lngRetVal As Short
        Dim intMatch As Short
        Dim lngX As Integer
        Dim blnArray As Boolean
        Dim blnFound As Boolean

        If IsExcelUp() = False Then
            HighlightDuplicateRows = -1
            Exit Function
        End If

        'activate the workbook
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            HighlightDuplicateRows = -2
            Exit Function
        End If

        If (intStartRow < 1 Or intStartRow > MAX_ROWS) Then
            HighlightDuplicateRows = -3
            Exit Function
        End If

        If (intEndRow < 1 Or intEndRow > MAX_ROWS) Then
            HighlightDuplicateRows = -3
            Exit Function
        End If

        If (intStartCol < 1 Or intStartCol > MAX_COLS) Then
            HighlightDuplicateRows = -3
            Exit Function
        End If

        If (intEndCol < 1 Or intEndCol > MAX_COLS) Then
            HighlightDuplicateRows = -3
            Exit Function
        End If

        On Error GoTo errEH

        ' blnArray is set when VarType reports Object, which is what an omitted objCells (Nothing)
        ' gives; the ReDim Preserve calls below then build the list of highlighted ranges in it.
        If VarType(objCells).ToString() = "Object" Then
            blnArray = True
        End If

        Dim intCells As Integer

        'parse thru range one row at a time
        For lngR1 = intStartRow To intEndRow
            strCell1 = ""

            'parse thru entire r1
            For lngC1 = intStartCol To intEndCol
                ' Values are joined without a separator, so a row holding "ab" and "c" and a row
                ' holding "a" and "bc" both give "abc" and count as duplicates.
                strCell1 = strCell1 & objWorksheet.Cells(lngR1, lngC1).Value
            Next lngC1

            ' A row that is blank after Trim is never used as the row to match; with
            ' blnStopAtEmptyRow it also ends the whole scan.
            If Trim(strCell1) = "" Then
                'exit at empty row
                If blnStopAtEmptyRow = True Then
                    Exit For
                End If
            Else
                'cell r1 is not null/empty string

                'parse thru remaining rows for a match
                For lngR2 = lngR1 + 1 To intEndRow
                    ' Each row is compared only with the rows after it, so n rows cost about
                    ' n*(n-1)/2 comparisons, and each comparison reads every cell of both rows
                    ' from Excel.
                    strCell2 = ""

                    'parse thru entire r2
                    For lngC2 = intStartCol To intEndCol
                        strCell2 = strCell2 & objWorksheet.Cells(lngR2, lngC2).Value
                    Next lngC2
                    ' With blnStopAtEmptyRow, a blank later row ends only this inner search; the
                    ' outer loop goes on and stops when it reaches that row itself.
                    If blnStopAtEmptyRow And Trim(strCell2) = "" Then Exit For

                    'compare
                    intMatch = StrComp(strCell1, strCell2, IIf(blnBinaryCompare, CompareMethod.Binary, CompareMethod.Text))

                    ' StrComp uses the compare mode passed to it, so the default text mode treats
                    ' "ABC" and "abc" as duplicates, and blnBinaryCompare makes case count.
                    If intMatch = 0 Then
                        'highlight matching row(s)

                        strRange = GetRange(lngR2, intStartCol) & ":" & GetRange(lngR2, intEndCol)
                        ' GetRange joins two single-cell addresses, so row 5 from column 2 to
                        ' column 4 gives "B5:D5"; the Set* return codes are stored but do not stop
                        ' the loop.
                        lngRetVal = SetPattern(strRange, intPattern)
                        If intFontColor > 0 Then
                            lngRetVal = SetFontColor(strRange, intFontColor)
                        End If
                        If intColor > 0 Then
                            lngRetVal = SetColor(strRange, intColor)
                        End If

                        If blnArray = True Then
                            blnFound = False

                            'ARRAY Append to array
                            If intCells <> 0 Then
                                ' A row that matches several others is formatted again each time
                                ' but is added to objCells only once, because the list is searched
                                ' first.
                                For lngX = 0 To UBound(objCells)
                                    If objCells(lngX) = strRange Then
                                        'already exists in array
                                        blnFound = True
                                        Exit For
                                    End If
                                Next lngX
                            End If

                            If blnFound = False Then
                                'cell not yet in array
                                ReDim Preserve objCells(intCells)
                                objCells(intCells) = strRange
                                intCells = intCells + 1
                            End If
                        End If

                        ' The earlier row of the pair is handled the same way, so for each new
                        ' pair the later row is appended before the earlier one.
                        strRange = GetRange(lngR1, intStartCol) & ":" & GetRange(lngR1, intEndCol)
                        lngRetVal = SetPattern(strRange, intPattern)
                        If intFontColor > 0 Then
                            lngRetVal = SetFontColor(strRange, intFontColor)
                        End If
                        If intColor > 0 Then
                            lngRetVal = SetColor(strRange, intColor)
                        End If

                        If blnArray = True Then
                            blnFound = False

                            'ARRAY Append to array
                            If intCells <> 0 Then
                                For lngX = 0 To UBound(objCells)
                                    If objCells(lngX) = strRange Then
                                        'already exists in array
                                        blnFound = True
                                        Exit For
                                    End If
                                Next lngX
                            End If

                            If blnFound = False Then
                                'cell not yet in array
                                ReDim Preserve objCells(intCells)
                                objCells(intCells) = strRange
                                intCells = intCells + 1
                            End If
                        End If
                    End If
                Next lngR2
            End If
        Next lngR1

        HighlightDuplicateRows = 1
        Exit Function

errEH:
        ' Any runtime error after validation lands here; rows already formatted stay formatted,
        ' and objCells keeps the entries already added.
        HighlightDuplicateRows = -4
    End Function

End Class
