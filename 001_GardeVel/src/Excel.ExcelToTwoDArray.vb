' Copies cell contents from the workbook and worksheet held in objWorkbook and objWorksheet into
' caller-supplied arrays, or onto the clipboard as delimited text, and reads a single cell's
' comment into a string. Every routine first checks IsExcelUp, activates objWorkbook and checks
' the start cell against MAX_ROWS and MAX_COLS. Each then reports its outcome as a Short: 1 for
' success and a negative code for each kind of failure. Cells are read through their displayed
' Text unless blnCellValue asks for the underlying Value. Option Compare Text makes the "Object"
' type-name checks case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.Clipboard
Imports ADODB

Partial Public Class Excel

    ''' <summary>
    ''' Fills objArray with a zero-based rows-by-columns copy of the range. With blnStopAtEmptyRow
    ''' or blnIgnoreEmptyRow set, rows go first into the staging array strArray so that the result
    ''' can be cut down to only the rows actually kept. If both flags are set, stopping takes
    ''' precedence.
    ''' </summary>
    Public Function ExcelToTwoDArray(ByRef objArray As Object, ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        On Error Resume Next

        Dim RowLoop As Integer, ColLoop As Short
        Dim blnIsEmpty As Boolean
        Dim ColCount As Short, RowCount As Integer
        Dim strArray(,) As Object
        Dim blnEmptyAlreadyReadIsEmpty As Boolean

        If Not IsExcelUp() Then
            ExcelToTwoDArray = -1
            Exit Function
        End If

        objWorkbook.Activate()

        ' Err.Number here reflects any error raised since Resume Next, including one from
        ' IsExcelUp or from Activate.
        If Err.Number <> 0 Then
            ExcelToTwoDArray = -2 ' Excel not running
            Exit Function
        End If

        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            ExcelToTwoDArray = -3 'Start row or start column was invalid
            Exit Function
        End If

        ' From here on, any runtime error, such as a bad cell address or an array index past its
        ' bound, jumps to L1 and returns -5.
        On Error GoTo L1 ' Array was not type object

        'Array is passed in as an object but since it can be any runtime type
        'this function must ReDim it, rather than the code calling this function.

        If VarType(objArray).ToString <> "Object" Then
            ExcelToTwoDArray = -4 'Array was not of type object
            Exit Function
        End If

        ' Upper bounds are differences, so rows 2..5 and columns 1..3 give a 4 by 3 array with
        ' bounds (3, 2).
        If blnStopAtEmptyRow Or blnIgnoreEmptyRow Then
            ReDim strArray(intEndRow - intStartRow, intEndCol - intStartCol)
        Else
            ReDim objArray(intEndRow - intStartRow, intEndCol - intStartCol)
        End If

        For RowLoop = intStartRow To intEndRow

            ' A row counts as empty only if every cell in the range trims to an empty string; Len
            ' used as a Boolean is True for any nonzero length.
            blnIsEmpty = True

            For ColLoop = intStartCol To intEndCol
                If blnCellValue Then
                    If Len(Trim(objWorksheet.Cells(RowLoop, ColLoop).Value)) Then
                        blnIsEmpty = False
                        Exit For
                    End If
                Else
                    If Len(Trim(objWorksheet.Cells(RowLoop, ColLoop).Text)) Then
                        blnIsEmpty = False
                        Exit For
                    End If
                End If
            Next

            ' RowCount holds the number of rows staged so far, so the result is sized to exactly
            ' those rows. If the very first row is empty, the upper bound is -1 and the array has
            ' no rows.
            If blnStopAtEmptyRow And blnIsEmpty Then

                'Copy the two dimensional array to a zero based one and exit
                ReDim objArray(RowCount - 1, intEndCol - intStartCol)
                ColCount = UBound(strArray, 2)
                ' RowCount is reused as the copy index. Staged rows past the last filled one are
                ' still Nothing, CStr turns them into "", and so the first of them ends the copy.
                For RowCount = 0 To UBound(strArray, 1)
                    blnIsEmpty = True
                    For ColLoop = 0 To ColCount
                        If Len(Trim(CStr(strArray(RowCount, ColLoop)))) Then
                            blnIsEmpty = False
                            Exit For
                        End If
                    Next
                    If blnIsEmpty Then
                        Exit For
                    End If

                    For ColLoop = 0 To ColCount
                        objArray(RowCount, ColLoop) = strArray(RowCount, ColLoop)
                    Next
                Next

                ExcelToTwoDArray = 1
                Exit Function

            ElseIf blnIgnoreEmptyRow And blnIsEmpty Then

                ' row is empty but we dont want to break out of the loop so set the flag
                ' and do nothing in this loop iteration
                blnEmptyAlreadyReadIsEmpty = True

            Else

                ' ColCount is the zero-based output column, while ColLoop is the worksheet column.
                ColCount = 0
                For ColLoop = intStartCol To intEndCol

                    If blnStopAtEmptyRow Or blnIgnoreEmptyRow Then
                        If blnCellValue Then
                            strArray(RowCount, ColCount) = objWorksheet.Cells(RowLoop, ColLoop).Value
                        Else
                            strArray(RowCount, ColCount) = objWorksheet.Cells(RowLoop, ColLoop).Text
                        End If
                    Else
                        If blnCellValue Then
                            objArray(RowCount, ColCount) = objWorksheet.Cells(RowLoop, ColLoop).Value
                        Else
                            objArray(RowCount, ColCount) = objWorksheet.Cells(RowLoop, ColLoop).Text
                        End If
                    End If

                    ColCount = ColCount + 1
                Next
                ' RowCount advances only for rows actually stored, so skipped empty rows leave no
                ' gaps in the output.
                RowCount = RowCount + 1
            End If
        Next


        ' Reaching here with blnStopAtEmptyRow means no empty row was met, so every row of
        ' strArray is filled and it can be handed back whole.
        If blnStopAtEmptyRow Then
            ' if we ever get here then the row count must be greater than x 
            ' therefore we can pass the strarray back
            objArray = strArray
        ElseIf blnIgnoreEmptyRow Then
            ' If rows 1..5 are read and row 3 is empty, rows 1, 2, 4 and 5 land in staged rows
            ' 0..3 and RowCount is 4. The result then gets bounds (3, cols) and the copy stops at
            ' the unfilled staged row 4.
            If blnEmptyAlreadyReadIsEmpty Then

                ReDim objArray(RowCount - 1, intEndCol - intStartCol)
                ColCount = UBound(strArray, 2)
                For RowCount = 0 To UBound(strArray, 1)
                    blnIsEmpty = True
                    For ColLoop = 0 To ColCount
                        If Len(Trim(CStr(strArray(RowCount, ColLoop)))) Then
                            blnIsEmpty = False
                            Exit For
                        End If
                    Next
                    If blnIsEmpty Then
                        Exit For
                    End If

                    For ColLoop = 0 To ColCount
                        objArray(RowCount, ColLoop) = strArray(RowCount, ColLoop)
                    Next
                Next

            Else
                ' With no row skipped, every staged row is filled, so strArray already has the
                ' final size.
                objArray = strArray
            End If
        End If


        ExcelToTwoDArray = 1
        Exit Function
' Reached only through the On Error GoTo handler set before the type check.
L1:
        ExcelToTwoDArray = -5 ' Array was not of type "object"

    End Function

    ''' <summary>
    ''' Reads the same rectangle from intSheets consecutive worksheets, starting at the one in
    ''' objWorksheet, into objArray(row, column, sheet). Each sheet's slice is zero-based like the
    ''' two-dimensional version.
    ''' </summary>
    Public Function ExcelToThreeDArray(ByRef objArray As Object, ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, ByVal intSheets As Integer, Optional ByVal blnCellValue As Boolean = False) As Short
        On Error Resume Next

        Dim intSheetLoop, RowLoop, ColLoop, ArrayZ As Integer
        Dim ArrayY As Integer
        Dim intIndex As Integer

        If Not IsExcelUp() Then
            ExcelToThreeDArray = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            ExcelToThreeDArray = -2 ' Excel not running
            Exit Function
        End If

        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            ExcelToThreeDArray = -3 'Start row or start column was invalid
            Exit Function
        End If

        On Error GoTo L0 ' Array was not type object

        'Array is passed in as an object but since it can be any runtime type
        'this function must ReDim it, rather than the code calling this function.

        If VarType(objArray).ToString <> "Object" Then
            ExcelToThreeDArray = -4 'Array was not of type object
            Exit Function
        End If

        ' A negative count becomes 1. A count of 0 gives a third dimension with upper bound -1, so
        ' no sheet is read and the function still returns 1.
        If intSheets < 0 Then intSheets = 1

        'Make the array
        ReDim objArray(intEndRow - intStartRow, intEndCol - intStartCol, intSheets - 1)

        ' Sheets are addressed by position, so the run continues rightward from the active
        ' worksheet. Asking for more sheets than remain raises an error that leads to -5.
        intIndex = objWorksheet.index

        For intSheetLoop = 0 To intSheets - 1
            With objWorkbook.Worksheets(intIndex)
                ArrayY = 0
                For RowLoop = intStartRow To intEndRow
                    ArrayZ = 0
                    For ColLoop = intStartCol To intEndCol
                        If blnCellValue Then
                            objArray(ArrayY, ArrayZ, intSheetLoop) = .Cells(RowLoop, ColLoop).Value
                        Else
                            objArray(ArrayY, ArrayZ, intSheetLoop) = .Cells(RowLoop, ColLoop).Text
                        End If
                        ArrayZ = ArrayZ + 1
                    Next
                    ArrayY = ArrayY + 1
                Next
            End With
            ' Moves to the next worksheet by position for the next slice of the third dimension.
            intIndex = intIndex + 1
        Next

        ExcelToThreeDArray = 1
        Exit Function
' Any error after the handler was set, including reading a worksheet that does not exist, returns
' -5.
L0:
        ExcelToThreeDArray = -5 ' Array was not of type "object"

    End Function

    ''' <summary>
    ''' Builds delimited text from the range, one line per kept row, and places it on the clipboard.
    ''' The two empty-row flags behave as in ExcelToTwoDArray, with stopping checked first.
    ''' </summary>
    Public Function ExcelToClipboardText(ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal strDelimiter As String = "", Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        On Error Resume Next

        Dim RowLoop As Integer, ColLoop As Short
        Dim blnIsEmpty As Boolean
        Dim strText As String
        Dim strCellText As String

        If Not IsExcelUp() Then
            ExcelToClipboardText = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            ExcelToClipboardText = -2 ' Excel not running
            Exit Function
        End If

        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            ExcelToClipboardText = -3 'Start row or start column was invalid
            Exit Function
        End If

        ' An empty delimiter falls back to a comma.
        If Len(strDelimiter) = 0 Then strDelimiter = ","

        On Error GoTo L0

        strText = ""

        ' Errors inside the loop or while setting the clipboard jump to L0 and return -4.
        For RowLoop = intStartRow To intEndRow
            blnIsEmpty = True
            For ColLoop = intStartCol To intEndCol
                If blnCellValue Then
                    If Len(Trim(objWorksheet.Cells(RowLoop, ColLoop).Value)) Then
                        blnIsEmpty = False
                        Exit For
                    End If
                Else
                    If Len(Trim(objWorksheet.Cells(RowLoop, ColLoop).Text)) Then
                        blnIsEmpty = False
                        Exit For
                    End If
                End If
            Next

            If blnStopAtEmptyRow And blnIsEmpty Then
                Exit For
            ElseIf blnIgnoreEmptyRow And blnIsEmpty Then
                ' do nothing when ignoring empty rows
            Else
                For ColLoop = intStartCol To intEndCol
                    If blnCellValue Then
                        strCellText = Trim(objWorksheet.Cells(RowLoop, ColLoop).Value)
                    Else
                        strCellText = Trim(objWorksheet.Cells(RowLoop, ColLoop).Text)
                    End If

                    ' Blank cells add neither text nor a delimiter. A row "a", "", "c" over
                    ' columns A..C gives "a,c", while "a", "b", "" gives "a,b," because the
                    ' delimiter follows each nonblank cell except the last column.
                    If Len(strCellText) Then
                        strText = strText & strCellText & IIf(ColLoop <> intEndCol, strDelimiter, "")
                    End If
                Next
                ' The test is on all the text gathered so far, not on this row. With neither flag
                ' set, an empty row before any text adds nothing, while an empty row after text
                ' adds a blank line.
                If Len(strText) Then strText = strText & vbNewLine
            End If
        Next

        ' When no text was gathered, the clipboard is left untouched, yet the function still
        ' returns 1.
        If Len(strText) Then
            Dim dataSourceAsDataObject As New DataObject()

            ' Put text on the clipboard.
            dataSourceAsDataObject.SetData(DataFormats.Text, strText)
            SetDataObject(dataSourceAsDataObject)

        End If

        ExcelToClipboardText = 1
        Exit Function
L0:
        ExcelToClipboardText = -4 ' Error copying to clipboard

    End Function

    ''' <summary>
    ''' Returns the text of the comment on one cell through strText. It returns -4 when the comment
    ''' cannot be read.
    ''' </summary>
    Public Function ExcelCellCommentsToText(ByRef strText As String, ByVal intRow As Integer, ByVal intCol As ColType) As Short
        On Error Resume Next

        Dim objComment As Object

        If Not IsExcelUp() Then
            ExcelCellCommentsToText = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            ExcelCellCommentsToText = -2 ' Excel not running
            Exit Function
        End If

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ExcelCellCommentsToText = -3 'Start row or start column was invalid
            Exit Function
        End If

        ' Excel gives Nothing for a cell without a comment, so reading Text fails under Resume
        ' Next. strText then keeps its prior content and Err drives the -4 result below.
        objComment = objWorksheet.Cells(intRow, intCol).Comment
        strText = objComment.Text

        If Err.Number <> 0 Then
            ExcelCellCommentsToText = -4
            Exit Function
        End If

        ExcelCellCommentsToText = 1

    End Function

End Class
