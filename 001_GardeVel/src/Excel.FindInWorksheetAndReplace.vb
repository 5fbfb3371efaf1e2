Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Public Class Excel

    'x1Apr12 -------------------------------------------------------------
    Public Function FindInWorksheetAndReplace(ByVal strTextToFind As String, _
                                ByVal strReplaceWithText As String, _
                                ByRef objCells As Object, _
                                Optional ByVal blnCaseSensitive As Boolean = False, _
                                Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                                Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                                Optional ByVal blnReplaceAll As Boolean = False, _
                                Optional ByVal intPattern As PatternType = PatternType.xloPatternNone _
                                ) As Integer

        'Input:
        '   strTextToFind               ... text to search for and replace with strReplaceWithText
        '   strReplaceWithText          ... text to replace strTextToFind with
        '   objCells                    ... receives the addresses of the cells found
        '   blnCaseSensitive            ... case sensitive search
        '   intCellData(CellDataType)   ... can be:     xloComments (find in and replace comments only)
        '                                               xloFormulas
        '                                               (otherwise (default) value cells will be used)
        '   intCellPart(CellPartType)   ... CellPartType can be: xloPart (default) or xloEntire
        '   blnReplaceAll               ... default is false; true to replace the whole content of found cells
        '   intPattern(PatternType)     ... pattern type to use for highlighting the selected cell (see Pattern parameter for the Interior object in MS Excel Help)

        'Output:
        'Returns:   -1 ...          Excel is not up
        '           -2 ...          Excel WorkBook is not Active
        '           -3 ...          Bad objCells or nothing found
        '           -4 ...          Error
        '           Otherwise no error and actual number of cells with matches is returned

        'objCells will contain the cell addresses found

        On Error Resume Next

        Dim objComments As Object 'x17May14
        Dim strCurCommentText, strNewCommentText As String 'x17May14

        Dim blnAllGood As Boolean 'x30Jul11

        If Not IsExcelUp() Then Return -1 'x25Jan12

        ' Under Resume Next a failed Activate only sets Err, which the next line turns into -2.
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2

        ' VarType of an object array is 8201 (vbArray 8192 + vbObject 9), so both a single object
        ' and an object array are accepted. Any other type returns -3.
        Select Case VB.VarType(objCells).ToString
            Case "Object", "8201" 'x9Dec05 'x1Apr12 vb object can be received as 8201
            Case Else
                Return -3
        End Select

        ' From here any error returns -4. Cells already changed stay changed.
        On Error GoTo Err_Undo
        blnAllGood = True
        Dim iRows As Integer : iRows = 0 'x1Apr12 vb 'x9Dec05 - Changed from Long to Integer

        Dim strTmp As String 'x17May14 - Added strTmp
        Dim objCell As Object 'x22Apr12 av

        Dim objUsedRange As Object = objWorksheet.UsedRange 'x22Apr12 av

        objRange = objUsedRange.Find(strTextToFind, _
                    MatchCase:=blnCaseSensitive, _
                    LookIn:=intCellData, _
                    LookAt:=intCellPart)

        If Not objRange Is Nothing Then
            strTmp = objRange.Address 'x17May14 vb added tmp

            ' Only the first match is replaced here. In comment mode the Find result is not used;
            ' every comment cell on the sheet is scanned instead.
            Select Case intCellData
                Case CellDataType.xloFormulas
                    If blnReplaceAll Then
                        objWorksheet.range(strTmp).Formula = strReplaceWithText
                    Else
                        objWorksheet.range(strTmp).Formula = Replace(objWorksheet.range(strTmp).Formula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                    End If
                Case CellDataType.xloValues
                    If blnReplaceAll Then
                        objWorksheet.range(strTmp).Value = strReplaceWithText
                    Else
                        objWorksheet.range(strTmp).Value = Replace(objWorksheet.range(strTmp).Value, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                    End If
                Case CellDataType.xloComments
                    If blnReplaceAll Then
                        'x17May14 vb - All code rewritten
                        If objWorksheet.Comments.Count <> 0 Then
                            objComments = GetCommentCells(objWorksheet)
                            For Each objCell In objComments
                                strCurCommentText = objCell.Comment.Text
                                ' A nonzero InStr position means the text is present. The
                                ' comparison follows blnCaseSensitive.
                                If InStr(1, strCurCommentText, _
                                         strTextToFind, _
                                         IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) _
                                  Then
                                    objCell.Comment.Text(strReplaceWithText)
                                    objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False

                                    If blnAllGood Then 'x1Apr12 vb
                                        ' The array grows by one per match, so objCells holds
                                        ' iRows entries. For example, 3 matches fill indices 0 to
                                        ' 2.
                                        ReDim Preserve objCells(iRows) 'x1Apr12 av
                                        objCells(iRows) = objCell.Address
                                    End If
                                    iRows += 1
                                End If
                            Next
                        End If
                    Else 'x17May14
                        'x17May14 - Code adjusted since Replace() in VB works differently from ObjectXVB
                        If objWorksheet.Comments.Count <> 0 Then
                            objComments = GetCommentCells(objWorksheet)
                            ' Only comments that contain strTextToFind are rewritten and listed,
                            ' as in the replace-all branch.
                            For Each objCell In objComments
                                strCurCommentText = objCell.Comment.Text
                                If InStr(1, strCurCommentText, strTextToFind, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                                    strNewCommentText = Replace(strCurCommentText, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))

                                    objCell.Comment.Text(strNewCommentText)
                                    objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False

                                    If blnAllGood Then 'x1Apr12 vb
                                        ReDim Preserve objCells(iRows) 'x1Apr12 av
                                        objCells(iRows) = objCell.Address
                                    End If
                                    iRows += 1
                                End If
                            Next
                        End If
                    End If
                    ' Comment mode returns here, so no cell is highlighted and a count of 0 is
                    ' returned instead of -3.
                    objRange = Nothing 'x30Jul11 vb
                    Return iRows
            End Select

            ' The first match is stored before the loop, and the loop stores each later one.
            If blnAllGood Then 'x1Apr12 vb
                ReDim Preserve objCells(iRows) 'x1Apr12 av
                objCells(iRows) = strTmp
            End If
            iRows += 1

            ' FindNext wraps round the used range, so this loop stops back at the first match or
            ' when none is left. Each cell found has already had its text replaced, and its highlight is
            ' set on the next pass.
            Dim strFirstAddress As String = strTmp
            While Not objRange Is Nothing

                objRange.Interior.Pattern = intPattern
                objRange = objUsedRange.FindNext(objRange)
                If Not objRange Is Nothing AndAlso objRange.Address = strFirstAddress Then objRange = Nothing

                If Not objRange Is Nothing Then
                    strTmp = objRange.Address 'x17May14 vb added tmp
                    Select Case intCellData
                        Case CellDataType.xloFormulas
                            If blnReplaceAll Then
                                objWorksheet.range(strTmp).Formula = strReplaceWithText
                            Else
                                objWorksheet.range(strTmp).Formula = _
                                        Replace(objWorksheet.range(strTmp).Formula, _
                                                    strTextToFind, _
                                                    strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text) _
                                                )
                            End If
                        Case CellDataType.xloValues
                            If blnReplaceAll Then
                                objWorksheet.range(strTmp).Value = strReplaceWithText
                            Else
                                objWorksheet.range(strTmp).Value = _
                                        Replace(objWorksheet.range(strTmp).Value, _
                                                    strTextToFind, _
                                                    strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text) _
                                                )
                            End If
                    End Select

                    If blnAllGood Then 'x1Apr12 vb
                        ReDim Preserve objCells(iRows) 'x1Apr12 av
                        objCells(iRows) = strTmp
                    End If
                    iRows += 1
                End If

            End While

            objUsedRange = Nothing
            Return iRows 'x9Dec05
        End If

        ' Nothing was found in the used range.
        Return -3

Err_Undo:
        Return -4
    End Function

    Public Function FreezePanes(ByVal intRow As Integer, _
                                ByVal intCol As ColType, _
                                Optional ByVal intScrollRow As Integer = 0, _
                                Optional ByVal intScrollCol As ColType = ColType.xlo_A _
                                ) As Short
        'Purpose:   Freezes panes

        'Input:     intRow              ... the row of the first cell of the first row to be unfrozen
        '                                   ("upper" and bottom one when freezing rows)
        '           intCol              ... Column of the first cell of the first column to be unfrozen
        '                                   (left and right outer one when freezing columns)

        'Output:    Returns     1           ...     No error
        '                       -1          ...     Excel is not up
        '                       -2          ...     Excel WorkBook is not Active
        '                       -3          ...     Bad input parameters
        '                       -4          ...     Error or bad scroll parameters

        On Error Resume Next

        If Not IsExcelUp() Then Return -1 '25Jan12
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If
        ' A scroll value of 0 leaves that direction unscrolled. The upper bounds are one below the
        ' sheet limits.
        If intScrollRow < 0 Or intScrollCol < 0 Or intScrollRow > 65535 Or intScrollCol > 255 Then
            Return -4
        End If

        On Error GoTo Err_Freeze

        ' Scrolling is done before freezing because the frozen area is taken from the window's
        ' current view.
        If intScrollRow > 0 Then objWorkbook.Windows(1).Panes(1).ScrollRow = intScrollRow
        If intScrollCol > 0 Then objWorkbook.Windows(1).Panes(1).ScrollColumn = intScrollCol
        ' The split falls at the active cell. Row 2, column B freezes row 1 and column A.
        objWorksheet.Cells(intRow, intCol).Activate()
        ' Any COM error from scrolling, activating or freezing is reported as -4.
        objWorkbook.Windows(1).FreezePanes = True
        FreezePanes = 1
        Exit Function
Err_Freeze:
        FreezePanes = -4
        Exit Function
    End Function
End Class
