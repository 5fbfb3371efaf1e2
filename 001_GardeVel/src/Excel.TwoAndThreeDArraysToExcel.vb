' Copies 2-D and 3-D arrays into Excel worksheet cells, writing each 2-D block with one
' Range.Value assignment. The 3-D version writes each slice of the third dimension to its own
' worksheet, starting at the active sheet and moving to the next sheet by index. Both functions
' use the class's objWorkbook and objWorksheet and return status codes: 1 for success, -1 if Excel
' is not up, -2 if activation fails, -3 for a bad start cell, -4 for a non-array, and -5 for a
' runtime error. Each call resets m_lngRows and m_lngCols, which RowsAdded and ColsAdded then
' report.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Public Class Excel

    Public Function TwoDArrayToExcel(ByVal objArray As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnFixData As Boolean = False) As Short
        Dim intRow1 As Integer
        Dim intStart As Short
        Dim intCol1 As Integer
        Dim intEnd As Integer
        Dim objValue(,) As Object

        ' Resume Next lets a failed Activate set Err instead of jumping, so the check below can
        ' return -2.
        On Error Resume Next

        'This checks the presence of Excel
        If Not IsExcelUp() Then
            TwoDArrayToExcel = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If (Err.Number <> 0) Then
            TwoDArrayToExcel = -2
            Exit Function
        End If

        'Check the given row and column values
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then 'Xls97
            TwoDArrayToExcel = -3
            Exit Function
        End If

        'Check the given display type
        If intDisplay < 0 Or intDisplay > 1 Then
            intDisplay = DisplayType.xloNormal
        End If

        ' From here on, any runtime error, including an out-of-range sheet cell, returns -5.
        On Error GoTo ErrorHandler
        'Check if given parameter is an array
        If Not IsArray(objArray) Then
            TwoDArrayToExcel = -4
            Exit Function
        End If

        intStart = LBound(objArray, 2)
        intEnd = UBound(objArray, 2)
        m_lngRows = 0
        m_lngCols = 0

        ' With blnFixData set, date elements become strings through Format and nested arrays
        ' become the text "Array Field", so each element is a plain value Excel can take.
        If blnFixData Then
            For intRow1 = LBound(objArray, 1) To UBound(objArray, 1)
                For intCol1 = intStart To intEnd
                    If IsDate(objArray(intRow1, intCol1)) Then
                        objArray(intRow1, intCol1) = VB.Format(objArray(intRow1, intCol1))
                    Else
                        If IsArray(objArray(intRow1, intCol1)) Then
                            objArray(intRow1, intCol1) = "Array Field"
                        End If
                    End If
                Next
            Next
        End If

        If (intDisplay = DisplayType.xloNormal) Then
            ' The sizes use UBound+1, so they match the element count only for zero-based arrays.
            ' For example, a (0 To 2, 0 To 3) array at row 5, column 2 fills rows 5-7 and columns
            ' 2-5, and gives RowsAdded=3 and ColsAdded=4.
            m_lngRows = UBound(objArray, 1) + 1
            m_lngCols = UBound(objArray, 2) + 1
            With objWorksheet
                .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(objArray, 1), intCol + UBound(objArray, 2))).Value = objArray
            End With

        Else
            m_lngRows = UBound(objArray, 2) + 1
            m_lngCols = UBound(objArray, 1) + 1
            ' The buffer swaps the dimensions, so source element (r,c) lands at (c,r). A 3x4
            ' source is written as 4 rows by 3 columns.
            ReDim objValue(UBound(objArray, 2), UBound(objArray, 1))
            intStart = LBound(objArray, 1)
            intEnd = UBound(objArray, 1)
            For intRow1 = LBound(objArray, 2) To UBound(objArray, 2)
                For intCol1 = intStart To intEnd
                    objValue(intRow1, intCol1) = objArray(intCol1, intRow1)
                Next
            Next
            With objWorksheet
                .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(objValue, 1), intCol + UBound(objValue, 2))).Value = objValue
            End With

        End If

        TwoDArrayToExcel = 1
        Exit Function

ErrorHandler:
        ' The counts may already have been set when the error came from the write itself.
        TwoDArrayToExcel = -5
        Exit Function

    End Function

    Public Function ThreeDArrayToExcel(ByVal objArray As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnFixData As Boolean = False) As Short
        Dim objValue(,) As Object
        Dim intRow1 As Integer
        Dim intStartCol As Short
        Dim intSheet As Short
        Dim intStartRow As Short
        Dim intStartSheet As Short
        Dim intCol1 As Integer
        Dim objWorksheet1 As Object
        Dim intEnd As Integer
        Dim intStart As Integer

        ' As in the 2-D version, an Activate failure is caught through Err and returns -2.
        On Error Resume Next 'This checks the presence of Excel

        If Not IsExcelUp() Then
            ThreeDArrayToExcel = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If (Err.Number <> 0) Then
            ThreeDArrayToExcel = -2
            Exit Function
        End If


        'Check the given row and column values
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then 'Xls97
            ThreeDArrayToExcel = -3
            Exit Function
        End If

        'Check the given display type
        If intDisplay < 0 Or intDisplay > 1 Then
            intDisplay = DisplayType.xloNormal
        End If

        On Error GoTo ErrorHandler
        'Check if given parameter is an array
        If Not IsArray(objArray) Then
            ThreeDArrayToExcel = -4
            Exit Function
        End If

        ' intStartCol holds the index of the current worksheet, not a column. It is the first
        ' sheet written, and it grows by one for each slice.
        intStartCol = objWorksheet.index
        ' intStartRow and intEnd bound dimension 1. intStartSheet and intStart bound dimension 2,
        ' which is the column dimension.
        intStartRow = LBound(objArray, 1)
        intEnd = UBound(objArray, 1)
        intStartSheet = LBound(objArray, 2)
        intStart = UBound(objArray, 2)

        If blnFixData Then
            ' The third dimension is always walked from 0, while dimensions 1 and 2 use their
            ' lower bounds.
            For intSheet = 0 To UBound(objArray, 3)
                For intRow1 = intStartRow To intEnd
                    For intCol1 = intStartSheet To intStart
                        If IsDate(objArray(intRow1, intCol1, intSheet)) Then
                            objArray(intRow1, intCol1, intSheet) = VB.Format(objArray(intRow1, intCol1, intSheet))
                        Else
                            If IsArray(objArray(intRow1, intCol1, intSheet)) Then
                                objArray(intRow1, intCol1, intSheet) = "Array Field"
                            End If
                        End If
                    Next
                Next
            Next
        End If
        m_lngRows = 0
        m_lngCols = 0

        If (intDisplay = DisplayType.xloNormal) Then
            ' These counts describe one sheet's block, not a total across sheets.
            m_lngRows = intEnd + 1
            m_lngCols = intStart + 1
            For intSheet = (0) To UBound(objArray, 3)
                ' The buffer is recreated for each slice, so no values from the previous sheet
                ' carry over.
                ReDim objValue(intEnd, intStart)
                ' If the workbook has no sheet at this index, the error handler returns -5, and
                ' the sheets already filled keep their data.
                objWorksheet1 = objWorkbook.Worksheets(intStartCol)

                For intRow1 = intStartRow To intEnd
                    For intCol1 = intStartSheet To intStart
                        objValue(intRow1, intCol1) = objArray(intRow1, intCol1, intSheet)
                    Next
                Next

                With objWorksheet1
                    .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(objValue, 1), intCol + UBound(objValue, 2))).Value = objValue
                End With

                intStartCol = intStartCol + 1
            Next
        Else
            m_lngRows = intStart + 1
            m_lngCols = intEnd + 1
            For intSheet = (0) To UBound(objArray, 3)
                ' In transposed mode each slice's buffer is sized columns by rows, and element
                ' (r,c) is stored at (c,r).
                ReDim objValue(intStart, intEnd)
                objWorksheet1 = objWorkbook.Worksheets(intStartCol)
                For intCol1 = intStartSheet To intStart
                    For intRow1 = intStartRow To intEnd
                        objValue(intCol1, intRow1) = objArray(intRow1, intCol1, intSheet)
                    Next
                Next

                With objWorksheet1
                    .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(objValue, 1), intCol + UBound(objValue, 2))).Value = objValue
                End With

                intStartCol = intStartCol + 1
            Next
        End If
        ThreeDArrayToExcel = 1

        Exit Function

ErrorHandler:
        ThreeDArrayToExcel = -5
        Exit Function
    End Function

    ''' <summary>
    ''' Reports the row count set by the last call that got past the array check, measured in sheet
    ''' rows after any transposition.
    ''' </summary>
    Public ReadOnly Property RowsAdded() As Integer
        Get
            RowsAdded = m_lngRows
        End Get
    End Property

    ''' <summary>
    ''' Reports the matching column count for one block, even when a 3-D array spans several sheets.
    ''' </summary>
    Public ReadOnly Property ColsAdded() As Integer
        Get
            ColsAdded = m_lngCols
        End Get
    End Property
End Class
