' Writes standard-deviation formulas and pictures into the Excel worksheet held by this class, and
' adds a page break to a Word document. Each routine reports its outcome as a Short status code
' instead of raising errors: 1 means success and negative values name the step that failed. The
' two STDEV routines scan a column downward from a start row and find where each group of rows
' ends. They write an =STDEV formula over that group's range, using GetRange to build range text,
' and can append each formula cell's address to the caller's objCells. The Excel routines need
' IsExcelUp, objWorkbook and objWorksheet to be usable first.
Option Compare Text
Imports ADODB

Partial Public Class Excel

    ''' <summary>
    ''' Returns -1 when IsExcelUp is false, -2 when activation fails, -3 for a row or column outside
    ''' 1 to MAX_ROWS or MAX_COLS, and -4 for any error raised while writing.
    ''' </summary>
    Public Function InsertStandardDeviations(ByVal intStartRow As Integer, _
                                             ByVal intCol As ColType, _
                                             ByVal intEndRow As Integer, _
                                             Optional ByVal blnSpaced As Boolean = False, _
                                             Optional ByVal blnStopAtEmptyCell As Boolean = False, _
                                             Optional ByVal strInsertOnLeft As String = "", _
                                             Optional ByVal intOffset As Integer = 0, _
                                             Optional ByRef objCells As Object = Nothing, _
                                             Optional ByVal blnUseGroupname As Boolean = False) As Short
        ' This function assumes that the standard deviation that is being found is
        ' done so for a group of rows as given. That group is either bordered by
        ' another group after an empty cell, or optionally by an empty cell
        ' The text in strInsertOnLeft is inserted to the left of the standard
        ' deviation. If this parameter is an empty string, no text will be inserted
        Dim strTemp As String
        Dim strFirst As String
        Dim strLast As String
        Dim intLoop As Integer
        Dim blnArray As Boolean
        Dim intCurr As Integer
        ' Counts the rows since the current group began; it starts at 1 because the first row
        ' examined is one below intStartRow.
        Dim intRowCount As Integer = 1

        On Error Resume Next

        If Not IsExcelUp() Then
            InsertStandardDeviations = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            InsertStandardDeviations = -2
            Exit Function
        End If
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertStandardDeviations = -3 ' invalid row
            Exit Function
        End If
        If intEndRow < 1 Or intEndRow > MAX_ROWS Then
            InsertStandardDeviations = -3 ' invalid row
            Exit Function
        End If
        If intCol < 1 Or intCol > MAX_COLS Then
            InsertStandardDeviations = -3 ' invalid column
            Exit Function
        End If

        On Error GoTo ERR_InsertStandardDeviations

        ' When this holds, each formula cell's address is appended to objCells, which grows by one
        ' slot per formula through ReDim Preserve.
        If VarType(objCells).ToString = "Object" Then
            blnArray = True
        End If

        strFirst = GetRange(intStartRow, intCol, 0, 0)
        strLast = objWorksheet.Cells(intStartRow, intCol - 1).Text

        ' An empty cell ends a group: with data in rows 5 to 9 and row 10 empty, the formula
        ' covers rows 5 to 9 and lands on row 10. With blnSpaced it lands on row 11, and the next
        ' group starts on row 13 instead of 11.
        For intLoop = intStartRow + 1 To intEndRow
            If objWorksheet.Cells(intLoop, intCol).Text = "" Then
                strTemp = GetRange(intLoop - 1, intCol, 0, 0)
                If blnSpaced Then
                    intLoop = intLoop + 1
                End If
                objWorksheet.Cells(intLoop, intCol + intOffset).Value = _
                    "=STDEV(" & strFirst & ":" & strTemp & ")"
                If blnArray Then
                    ReDim Preserve objCells(intCurr)
                    objCells(intCurr) = _
                        GetRange(intLoop, intCol + intOffset, 0, 0)
                    intCurr = intCurr + 1
                End If
                ' The label goes one column left of the formula cell, and a group name takes
                ' precedence over strInsertOnLeft.
                If blnUseGroupname Then
                    objWorksheet.Cells(intLoop, intCol - 1 + intOffset).Value = _
                        strLast
                ElseIf Len(strInsertOnLeft) Then
                    objWorksheet.Cells(intLoop, intCol - 1 + intOffset).Value = _
                        strInsertOnLeft
                End If
                If blnSpaced Then
                    intLoop = intLoop + 1
                End If
                ' With this flag, a second empty row after the formula, or after the spacing row,
                ' stops the scan; otherwise it runs to intEndRow.
                If blnStopAtEmptyCell Then
                    If objWorksheet.Cells(intLoop + 1, intCol).Text = "" Then
                        Exit For
                    End If
                End If
                ' Zero because on the next iteration intLoop - intRowCount must point at the new
                ' group's own first row.
                intRowCount = 0 ' reset row count
                strFirst = GetRange(intLoop + 1, intCol, 0, 0)
            Else
                ' intRowCount grows in step with intLoop, so intLoop - intRowCount stays on the
                ' group's first row and the label always comes from there.
                strLast = objWorksheet.Cells(intLoop - intRowCount, intCol - 1).Text
                intRowCount = intRowCount + 1
            End If
        Next intLoop

        InsertStandardDeviations = 1
        Exit Function

ERR_InsertStandardDeviations:

        InsertStandardDeviations = -4 ' unknown error
        Exit Function

    End Function

    ''' <summary>
    ''' Uses the same status codes, but only the start row and both columns are checked, because the
    ''' scan runs until an empty group cell or MAX_ROWS.
    ''' </summary>
    Public Function InsertStandardDeviations2(ByVal intStartRow As Integer, _
                                             ByVal intGroupCol As ColType, _
                                             ByVal intStdDevCol As ColType, _
                                             ByVal intOffset As Integer, _
                                             Optional ByVal blnIncludeTotal As Boolean = False, _
                                             Optional ByRef objCells As Object = Nothing) As Short
        ' This function assumes that the standard deviation that is being found is
        ' done so for a group of rows as given. That group is either bordered by
        ' another group value.  Font should be a number for this function to work.
        Dim strTemp As String
        Dim strFirst As String
        Dim strLast As String
        Dim strEnd As String
        Dim intLoop As Integer
        Dim blnArray As Boolean
        Dim intCurr As Integer
        Dim strTotal As String

        On Error Resume Next

        If Not IsExcelUp() Then
            InsertStandardDeviations2 = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            InsertStandardDeviations2 = -2
            Exit Function
        End If
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertStandardDeviations2 = -3 ' invalid row
            Exit Function
        End If
        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            InsertStandardDeviations2 = -3 ' invalid column
            Exit Function
        End If
        If intStdDevCol < 1 Or intStdDevCol > MAX_COLS Then
            InsertStandardDeviations2 = -3 ' invalid column
            Exit Function
        End If

        On Error GoTo ERR_InsertStandardDeviations2

        If VarType(objCells).ToString = "Object" Then
            blnArray = True
        End If

        ' strFirst tracks the current group value, strTotal the first cell of the current group,
        ' and strTemp the first cell of the whole block for the optional total.
        strFirst = objWorksheet.Cells(intStartRow, intGroupCol).Text
        strTemp = GetRange(intStartRow, intStdDevCol, 0, 0)
        strTotal = GetRange(intStartRow, intStdDevCol, 0, 0)

        ' A changed or empty group value closes a group, and its formula goes on that group's last
        ' row. For example, values X, X, Y, Y in rows 2 to 5 with row 6 empty give STDEV of rows 2
        ' to 3 on row 3 and of rows 4 to 5 on row 5. With blnIncludeTotal, STDEV of rows 2 to 5
        ' goes on row 6.
        For intLoop = intStartRow + 1 To MAX_ROWS
            If objWorksheet.Cells(intLoop, intGroupCol).Text = "" Then
                strLast = GetRange(intLoop - 1, intStdDevCol, 0, 0)
                strEnd = strLast
                objWorksheet.Cells(intLoop - 1, intStdDevCol + intOffset).Value = _
                    "=STDEV(" & strTotal & ":" & strLast & ")"
                If blnArray Then
                    ReDim Preserve objCells(intCurr)
                    objCells(intCurr) = _
                        (GetRange(intLoop - 1, intStdDevCol + intOffset, 0, 0))
                    intCurr = intCurr + 1
                End If
                ' Exiting here leaves intLoop on the empty row, which the total formula below uses
                ' as its target row.
                Exit For
            ElseIf objWorksheet.Cells(intLoop, intGroupCol).Text <> strFirst Then
                strFirst = objWorksheet.Cells(intLoop, intGroupCol).Text
                strLast = GetRange(intLoop - 1, intStdDevCol, 0, 0)
                objWorksheet.Cells(intLoop - 1, intStdDevCol + intOffset).Value = _
                    "=STDEV(" & strTotal & ":" & strLast & ")"
                If blnArray Then
                    ReDim Preserve objCells(intCurr)
                    objCells(intCurr) = _
                        (GetRange(intLoop - 1, intStdDevCol + intOffset, 0, 0))
                    intCurr = intCurr + 1
                End If
                strTotal = GetRange(intLoop, intStdDevCol, 0, 0)
            End If
        Next intLoop

        If blnIncludeTotal Then
            objWorksheet.Cells(intLoop, intStdDevCol + intOffset).Value = _
                "=STDEV(" & strTemp & ":" & strEnd & ")"
            If blnArray Then
                ReDim Preserve objCells(intCurr)
                objCells(intCurr) = _
                    (GetRange(intLoop, intStdDevCol + intOffset, 0, 0))
            End If
        End If

        InsertStandardDeviations2 = 1
        Exit Function

ERR_InsertStandardDeviations2:

        InsertStandardDeviations2 = -4 ' unknown error
        Exit Function

    End Function

    Public Function InsertPageBreakInWord() As Short

        Dim Word, Doc, Doc2, objBreak As Object

        On Error Resume Next
        ' Reuses a running Word instance if one exists, otherwise starts one; failing both returns
        ' -1.
        Word = GetObject(, "Word.Application")
        If Word Is Nothing Then
            Err.Clear()
            Word = CreateObject("Word.Application", "")
            If Err.Number Then
                InsertPageBreakInWord = -1 ' can't get or create word object
                Exit Function
            End If
        End If

        Doc = Word.ActiveDocument
        ' The break goes at the range of Word's built-in \EndOfDoc bookmark, read before a
        ' paragraph is appended to the content.
        Doc2 = Doc.Bookmarks("\EndOfDoc").Range
        objBreak = Doc.Content.Paragraphs.Add

        Doc2.InsertBreak(7)

        objBreak = Nothing
        Doc2 = Nothing
        Doc = Nothing
        Word = Nothing

        ' Resume Next stays active throughout, so a failure in any step above, such as having no
        ' active document, shows up only here as -2.
        If Err.Number Then
            InsertPageBreakInWord = -2
            Exit Function
        End If

        InsertPageBreakInWord = 1

    End Function

    Public Function InsertPicture(ByVal strFile As String, _
                                  ByVal sngLeft As Single, _
                                  ByVal sngTop As Single, _
                                  ByVal sngWidth As Single, _
                                  ByVal sngHeight As Single) As Short

        On Error Resume Next
        If Not IsExcelUp() Then
            InsertPicture = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            InsertPicture = -2
            Exit Function
        End If

        On Error GoTo GENERAL_ERROR

        ' Shapes.AddPicture takes the file, the LinkToFile and SaveWithDocument flags, then left,
        ' top, width and height in points.
        objWorksheet.Shapes.AddPicture(strFile, 0, -1, sngLeft, sngTop, sngWidth, sngHeight)

        InsertPicture = 1
        Exit Function

GENERAL_ERROR:

        ' Any error raised by AddPicture, such as a missing file, is reported as -3.
        InsertPicture = -3
        Exit Function

    End Function

End Class
