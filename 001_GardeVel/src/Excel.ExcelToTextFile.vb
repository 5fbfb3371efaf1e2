' Reads cells from the worksheet in objWorkbook/objWorksheet into a string or a text file, reads
' such a file back into a two-dimensional array, and reports Excel's memory figures. Each function
' first checks IsExcelUp and, where it touches cells, activates objWorkbook. Failures become
' negative status codes rather than exceptions. When no delimiter is given, ExcelToTextFile writes
' the range with a temporary "~" delimiter, calls TextFileToArray to read it back, measures each
' column and rewrites the same file at fixed widths. Option Compare Text makes every string
' comparison here, delimiter matching included, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel
    'Excel Application
    'Excel Workbook

    'Excel WorkSheet
    Public Function ExcelCellToText(ByRef strText As String, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal blnCellValue As Boolean = False) As Short
        'PURPOSE: Places contents of selected cell to string
        'INPUT: Empty String, Row #, Col #, Cell Text(False) or Value(True)
        'RETURNS: 1 = OK, -1 = No Excel,-2 Workbook, -3 Bad Index, -4 = No Text/Value
        On Error Resume Next

        Select Case True
            Case Not IsExcelUp()
                ExcelCellToText = -1
                Exit Function
        End Select
        ' Under Resume Next a failed Activate only sets Err, which the next Select reads to return
        ' -2; the bounds check runs only while Err is still clear.
        objWorkbook.Activate()
        Select Case True
            Case Not Err.Number = 0
                ExcelCellToText = -2
                Exit Function
            ' Rows and columns are 1-based; intRow 0 or intCol one past MAX_COLS returns -3 and
            ' leaves strText unchanged.
            Case intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS
                ExcelCellToText = -3
                Exit Function
        End Select
        ' .Value reads the stored value as a string, .Text the cell's displayed, formatted text; a
        ' failed read leaves Err set for the -4 check.
        If blnCellValue Then
            strText = objWorksheet.Cells(intRow, intCol).Value
        Else
            strText = objWorksheet.Cells(intRow, intCol).Text
        End If
        Select Case True
            Case Err.Number <> 0
                ExcelCellToText = -4
                Exit Function
        End Select
        ExcelCellToText = 1
    End Function
    ''' <summary>
    ''' A failed MemoryFree read is swallowed by Resume Next and leaves the result at its default 0;
    ''' the two functions below behave the same way.
    ''' </summary>
    Public Function ExcelsFreeMemory() As Integer
        'PURPOSE: Returns Amount of Free Memory
        'RETURNS: -1 = No Excel, or K (Kilo Bytes)
        On Error Resume Next

        Select Case True
            Case Not IsExcelUp()
                ExcelsFreeMemory = -1
                Exit Function
        End Select

        ExcelsFreeMemory = objExcel.MemoryFree
    End Function
    Public Function ExcelsTotalMemory() As Integer
        'PURPOSE: Returns Amount of Total Memory
        'RETURNS: -1 = No Excel, or K (Kilo Bytes)
        On Error Resume Next

        Select Case True
            Case Not IsExcelUp()
                ExcelsTotalMemory = -1
                Exit Function
        End Select

        ExcelsTotalMemory = objExcel.MemoryTotal
    End Function
    Public Function ExcelsUsedMemory() As Integer
        'PURPOSE: Returns Amount of Memory Used
        'RETURNS: -1 = No Excel, or K (Kilo Bytes)
        On Error Resume Next

        Select Case True
            Case Not IsExcelUp()
                ExcelsUsedMemory = -1
                Exit Function
        End Select

        ExcelsUsedMemory = objExcel.MemoryUsed
    End Function
    Public Function ExcelToTextFile(ByVal strTextFile As String, ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal strDelimiter As String = "", Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, Optional ByVal blnQuotes As Boolean = False, Optional ByVal intJustify As JustifyType = JustifyType.xloLeftJustify, Optional ByVal blnCellValue As Boolean = False) As Short
        'PURPOSE: Converts portion of spreadsheet to ascii text file w/delimiter
        'INPUT: Filename, Start Row & Col, End Row &  Col, OPTIONAL: Delimiter - Default to Fixed Columns, Stop at 1st Empty Row - Default False,Use Quotes - Default False
        'RETURNS: 1 = Ok, -1 = No Excel, -2 = No Workbook, -3 = Bad Filename, -4 = Bad Limits, -5 = Error Condition (File Locked, etc)
        On Error Resume Next
        Select Case True
            Case Not IsExcelUp()
                ExcelToTextFile = -1
                Exit Function
        End Select
        objWorkbook.Activate()
        Select Case True
            Case Not Err.Number = 0
                ExcelToTextFile = -2
                Exit Function
        End Select
        Dim intFreeFile As Integer
        intFreeFile = FreeFile()
        ' Output mode creates or truncates the file before the limits are checked, so a -4 return
        ' still leaves an empty file.
        FileOpen(intFreeFile, strTextFile, OpenMode.Output)
        If Not Err.Number = 0 Then
            ExcelToTextFile = -3
            Exit Function
        End If
        ' Only the start row and column are checked here; an end below the start makes the loops
        ' below run zero times, so no rows are written.
        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            FileClose(intFreeFile)
            ExcelToTextFile = -4
            Exit Function
        End If
        Dim blnNoDelimiter As Boolean
        ' An empty delimiter selects fixed columns; "~" is only a temporary separator that
        ' TextFileToArray splits on later.
        If Len(strDelimiter) = 0 Then
            blnNoDelimiter = True
            strDelimiter = "~"
        End If
        Dim r As Integer
        Dim i As Integer
        Dim b As Boolean
        Dim c As String
        Dim strCell As String
        ' From here any runtime error jumps to Terminate_Error instead of resuming.
        On Error GoTo Terminate_Error
        ' b stays True only when every cell from intStartCol to intEndCol trims to zero length;
        ' the scan stops at the first non-blank cell.
        For r = intStartRow To intEndRow
            b = True
            For i = intStartCol To intEndCol
                If blnCellValue Then
                    If Len(Trim(objWorksheet.Cells(r, i).Value)) Then
                        b = False
                        Exit For
                    End If
                Else
                    If Len(Trim(objWorksheet.Cells(r, i).Text)) Then
                        b = False
                        Exit For
                    End If
                End If
            Next i
            ' With blnStopAtEmptyRow, a blank row ends the export and no later rows are written.
            ' With blnIgnoreEmptyRow only that row is dropped. With neither, the row is written as
            ' delimiters only.
            If blnStopAtEmptyRow And b Then Exit For
            If blnIgnoreEmptyRow And b Then GoTo Get_Next_Row
            c = ""
            For i = intStartCol To intEndCol
                If blnCellValue Then
                    strCell = Trim(objWorksheet.Cells(r, i).Value)
                Else
                    strCell = Trim(objWorksheet.Cells(r, i).Text)
                End If
                If blnQuotes Then strCell = Chr(34) & strCell & Chr(34)
                ' The delimiter goes between cells but not after the last: cells "A", " B " and ""
                ' with "," and quotes give "A","B","".
                c = c & strCell & IIf(i <> intEndCol, strDelimiter, "")
            Next i
            PrintLine(intFreeFile, c)
            c = ""
Get_Next_Row:
        Next r
        FileClose(intFreeFile)
        If blnNoDelimiter Then
            'Convert To Fixed Column Structure
            Dim iCol As Integer
            Dim iRow As Integer
            Dim iLen As Integer
            Dim iTotCols As Integer
            Dim iUBound As Integer
            Dim iLBound As Integer
            Dim iTab() As Integer
            Dim objArray As Object
            Dim intTabLen As Integer
            ' Reading the file back gives a zero-based array with one row per written line and one
            ' column per "~"-separated field; quotes added above are kept.
            iTotCols = TextFileToArray(strTextFile, objArray, strDelimiter, False)
            iLBound = LBound(objArray, 2)
            iUBound = UBound(objArray, 2)
            ' Each width is the column's longest entry plus 2, stored in iTab at the same
            ' zero-based index; entries "ab" and "abcd" give 6.
            For iCol = iLBound To iUBound
                iLen = Len(objArray(0, iCol))
                For iRow = LBound(objArray, 1) To UBound(objArray, 1)
                    If Len(objArray(iRow, iCol)) > iLen Then
                        iLen = Len(objArray(iRow, iCol))
                    End If
                Next iRow
                ReDim Preserve iTab(intTabLen)
                iTab(intTabLen) = iLen + 2
                intTabLen = intTabLen + 1
            Next iCol
            intFreeFile = FreeFile()
            ' Output mode overwrites the delimited text with the fixed-width version under the
            ' same name.
            FileOpen(intFreeFile, strTextFile, OpenMode.Output)
            For iRow = LBound(objArray, 1) To UBound(objArray, 1)
                c = ""
                For iCol = LBound(objArray, 2) To UBound(objArray, 2)
                    ' A nonzero intJustify pads on the left and zero pads on the right; at width
                    ' 6, "ab" gets four spaces before or after it.
                    If intJustify <> 0 Then
                        c = c & Space(iTab(iCol) - Len(objArray(iRow, iCol))) & objArray(iRow, iCol)
                    Else
                        c = c & objArray(iRow, iCol) & Space(iTab(iCol) - Len(objArray(iRow, iCol)))
                    End If
                Next iCol
                PrintLine(intFreeFile, c)
                c = ""
            Next iRow
            FileClose(intFreeFile)
        End If
        ExcelToTextFile = 1
        Exit Function
' Reached on any error during the export or the fixed-width rewrite; intFreeFile holds whichever
' file was opened last.
Terminate_Error:
        'Close File
        FileClose(intFreeFile)
        'Return Error
        ExcelToTextFile = -5
    End Function
    ''' <summary>
    ''' Reads the file in two passes. The first counts lines and the largest delimiter count on any
    ''' line, and the second fills objArray(line, field).
    ''' </summary>
    Public Function TextFileToArray(ByVal strTextFile As String, ByRef objArray As Object, Optional ByVal strDelimiter As String = "", Optional ByVal blnRemoveQuotes As Boolean = False) As Short
        'PURPOSE: Converts text file to Array
        'ARRAY STARTS AT (0,0)
        'INPUT: Text File, Empty Array, Custom Delimiter
        'RETURNS: 1 = Ok, -1 Couldn't Load, -2 No Array,-3 = Error Condition
        On Error Resume Next
        Dim freeFileNumber As Integer
        freeFileNumber = FreeFile()
        FileOpen(freeFileNumber, strTextFile, OpenMode.Input)
        If Not Err.Number = 0 Then
            TextFileToArray = -1
            Exit Function
        End If
        If Len(strDelimiter) = 0 Then strDelimiter = ","
        Dim strTemp As String
        Dim strInLine As String
        Dim strField As String
        Dim iCount As Integer
        Dim iBuffCount As Integer
        Dim intLine As Integer
        Dim intChar As Integer
        On Error GoTo Terminate_Error
        ' VarType reports Object for an unassigned Object variable such as the one ExcelToTextFile
        ' passes; any other type returns -2.
        If Not VarType(objArray).ToString = "Object" Then
            FileClose(freeFileNumber)
            TextFileToArray = -2
            Exit Function
        End If
        iCount = 0
        iBuffCount = 0
        While Not EOF(freeFileNumber)
            strInLine = LineInput(freeFileNumber)
            intLine = 0
            For intChar = 1 To Len(strInLine)
                strTemp = Mid(strInLine, intChar, 1)
                If strTemp = strDelimiter Then
                    intLine = intLine + 1
                End If
            Next
            ' iBuffCount keeps the largest delimiter count, which is the last field index needed:
            ' "a,b,c" has 2 delimiters, giving fields 0 to 2.
            If intLine > iBuffCount Then
                iBuffCount = intLine
            End If

            iCount = iCount + 1
        End While
        FileClose(freeFileNumber)
        ' Bounds are inclusive, so three lines with at most two delimiters give a 3 by 3 array;
        ' shorter lines leave trailing slots unset.
        ReDim objArray(iCount - 1, iBuffCount)
        ' The file is reopened to read from the start again, reusing the same handle number.
        FileOpen(freeFileNumber, strTextFile, OpenMode.Input)
        strField = ""

        iCount = 0
        While Not EOF(freeFileNumber)
            strInLine = LineInput(freeFileNumber)
            ' A delimiter is appended so the last field is stored too: "a,b" becomes "a,b,". A
            ' line already ending in one is left as is, so its final slot stays unset.
            If Right(strInLine, 1) <> strDelimiter Then strInLine = strInLine & strDelimiter
            iBuffCount = 0
            For intChar = 1 To Len(strInLine)
                strTemp = Mid(strInLine, intChar, 1)
                ' Quotes do not protect a delimiter; every matching character ends a field.
                If strTemp = strDelimiter Then
                    If blnRemoveQuotes Then
                        ' Quotes are stripped only when the field starts and ends with one, so "x"
                        ' becomes x.
                        If Left(strField, 1) = Chr(34) And Right(strField, 1) = Chr(34) Then
                            strField = Mid(strField, 2, Len(strField) - 2)
                        End If
                    End If
                    objArray(iCount, iBuffCount) = strField
                    iBuffCount = iBuffCount + 1
                    strField = ""
                Else
                    strField = strField & strTemp
                End If
            Next
            iCount = iCount + 1
        End While
        FileClose(freeFileNumber)
        TextFileToArray = 1
        Exit Function
' An error in either pass closes the file and returns -3.
Terminate_Error:

        FileClose(freeFileNumber)
        TextFileToArray = -3
    End Function
End Class
