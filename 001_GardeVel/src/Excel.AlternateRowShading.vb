Option Compare Text

Partial Public Class Excel

#Region "Member Variables"

    '=================
    ' Member Variables
    '=================

#End Region

#Region "Methods"

    '=================
    '   Methods
    '=================
    Public Function SetAlternateRowShading( _
           ByVal strRange As String, Optional ByVal intColor As Integer = 0, _
           Optional ByVal intSkipRows As Integer = 0, _
           Optional ByVal intRowShading As RowShadeType = RowShadeType.xloConditional, _
           Optional ByVal blnKeepShading As Boolean = False) As Short

        'Sets alternating row shading for the specified
        'range using the color specified.  The function
        'expects a color in integer RRGGBB format.
        '
        'The rowshading can either be standard(implemented via
        'application attributes) or conditional(implemented via
        'intelligent addressing and calculation.  Standard results
        'in faster performance but obliterates anypre-existing
        'color formatting in the specified range, conditional
        'preserves preexisting formatting, but may result in
        'performance degradation in large ranges.  Another difference
        '.is if the intrinsic end-user is permitted rowshading used
        'standard is comparatively easy to remove by selecting the
        'range and changing the refill color etc.  Conditinal rowshading
        'must be removed by selecting the range of cells and selecting
        'delete conditional formatting.  This of course is assuming
        'the function is not called to remove the shading.

        'Used to alternate fill color of rows on grid

        Dim objRange As Object
        Dim strRNumberFormulaA1 As String
        Dim intRow As Integer
        Dim intStartRow As Integer
        Dim intStartColumn As Integer
        Dim intEndRow As Integer
        Dim intEndColumn As Integer
        Dim intRowCounter As Integer
        Dim intConditionNumber As Integer
        Dim objCrntRange As Object
        Dim objNewRange As Object

        ' Resume Next lets an Activate failure be reported as -2 instead of reaching the handler.
        ' After this, any error returns -5.
        On Error Resume Next

        If IsExcelUp() = False Then
            SetAlternateRowShading = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetAlternateRowShading = -2
            Exit Function
        End If

        On Error GoTo Err_SetAlternateRowShading

        objRange = objWorksheet.range(strRange)

        ' A single-row range has nothing to alternate and returns -3. A multi-area range returns
        ' -4.
        If objRange.Rows.Count = 1 Then
            SetAlternateRowShading = -3
            Exit Function
        End If

        If objRange.Areas.Count > 1 Then
            SetAlternateRowShading = -4
            Exit Function
        End If

        ' An out-of-range shade type falls back to conditional. A shade type that is neither
        ' standard nor conditional removes shading.
        If intRowShading < 0 Or intRowShading > 2 Then
            intRowShading = RowShadeType.xloConditional
        End If

        ' Values outside 0 to 3 become 1.
        If intSkipRows < 0 Or intSkipRows > 3 Then
            intSkipRows = 1
        End If

        If intRowShading = RowShadeType.xloStandard Then

            'We are using standard based shading.
            'Get the starting row of the range
            intStartRow = objRange.Rows(1).row
            intEndRow = intStartRow + objRange.Rows.Count - 1

            'Get the starting column of the range
            intStartColumn = objRange.Columns(1).column
            intEndColumn = intStartColumn + objRange.Columns.Count - 1

            ' Starting the counter at 0 shades the first row, then every (intSkipRows + 2)th row as
            ' in the conditional case. With intSkipRows 0, rows 1, 3, 5 of the range are shaded.
            intRowCounter = 0

            'Remove preexisting shading
            If blnKeepShading = False Then
                ' ColorIndex -4142 is Excel's xlNone and clears the fill.
                objRange.Interior.ColorIndex = -4142
            End If

            For intRow = intStartRow To intEndRow
                If intRowCounter Mod (intSkipRows + 2) = 0 Then
                    objCrntRange = objWorksheet.range(objWorksheet.Cells(intRow, intStartColumn), _
                                                      objWorksheet.Cells(intRow, intEndColumn))

                    objCrntRange.Interior.Color = intColor
                End If
                intRowCounter = intRowCounter + 1
            Next intRow

        ElseIf intRowShading = RowShadeType.xloConditional Then

            'We are using conditional based shading.
            'We use some pretty fancy stuff for this one!

            If objRange.FormatConditions.Count <> 0 Then
                ' Clearing earlier conditions makes the new condition index 1, which the color
                ' assignment below relies on.
                objRange.FormatConditions.Delete()
            End If

            'Remove preexisting shading
            If blnKeepShading = False Then
                objRange.Interior.ColorIndex = -4142
            End If

            Select Case intSkipRows

                Case 0
                    ' The range's first row is always shaded. For a range starting at row 5,
                    ' intSkipRows 0 shades rows 5, 7, 9, and intSkipRows 1 (divisor 3) shades rows
                    ' 5, 8, 11.
                    strRNumberFormulaA1 = "=MOD(ROW()-" & objRange.row & ",2*1)+1<=1"

                Case 1
                    strRNumberFormulaA1 = "=MOD(ROW()-" & objRange.row & ",3*1)+1<=1"

                Case 2
                    strRNumberFormulaA1 = "=MOD(ROW()-" & objRange.row & ",4*1)+1<=1"

                Case 3
                    strRNumberFormulaA1 = "=MOD(ROW()-" & objRange.row & ",5*1)+1<=1"

            End Select

            'Use the intelligent 0 addressing to figure this out for us.
            'Set up our formula = (IF MOD(1000+1,2) = 0) THEN TRUE ELSE FALSE
            With objWorksheet.Cells(MAX_ROWS, MAX_COLS)
                .Formula = strRNumberFormulaA1
                strRNumberFormulaA1 = .FormulaLocal
            End With
            ' IV65536 is the scratch cell at row MAX_ROWS, column 256; clearing it leaves nothing
            ' behind on the sheet.
            ClearCells("IV65536")

            ' Type 2 is xlExpression, so the condition applies wherever the formula is TRUE.
            objRange.FormatConditions.Add(Type:=2, _
                                          Formula1:=strRNumberFormulaA1)

            objRange.FormatConditions(1).Interior.Color = intColor

        Else
            'Okay, we are removing shading
            'Was conditional shading used?
            If objRange.FormatConditions.Count <> 0 Then

                objRange.Interior.ColorIndex = -4142
                objWorksheet.Cells(MAX_ROWS, MAX_COLS).Formula = "=MOD(ROW(),999)"
                ' With a comma separator this gives "=MOD(ROW()*", so Like matches any condition
                ' whose formula starts with MOD(ROW(). Option Compare Text makes the match
                ' case-insensitive.
                strRNumberFormulaA1 = Replace(objWorksheet.Cells(MAX_ROWS, MAX_COLS).FormulaLocal, ",999)", "", 1, -1, CompareMethod.Text) & "*"
                ClearCells("IV65536")

                ' Only conditions matching the MOD(ROW() pattern are deleted. Other conditions on
                ' the range are kept.
                Select Case objRange.FormatConditions.Count

                    Case -1 'Standard ColorIndex shading

                        For Each objCrntRange In objRange

                            If objCrntRange.FormatConditions.Count <> 0 Then

                                For Each objNewRange In objCrntRange.FormatConditions
                                    If objNewRange.Formula1 Like "=MOD(ROW()*" Then objNewRange.Delete()
                                Next

                            End If

                        Next

                    Case 1

                        If objRange.FormatConditions(1).Formula1 Like strRNumberFormulaA1 Then
                            objRange.FormatConditions(1).Delete()
                        End If

                    Case 2

                        ' Deleting shifts the later conditions down, so the loop runs from the last.
                        For intConditionNumber = 2 To 1 Step -1
                            If objRange.FormatConditions(intConditionNumber).Formula1 Like strRNumberFormulaA1 Then
                                objRange.FormatConditions(intConditionNumber).Delete()
                            End If
                        Next

                    Case 3

                        For intConditionNumber = 3 To 1 Step -1
                            If objRange.FormatConditions(intConditionNumber).Formula1 Like strRNumberFormulaA1 Then
                                objRange.FormatConditions(intConditionNumber).Delete()
                            End If
                        Next

                End Select

            Else
                'Standard ColorIndex shading
                objRange.Interior.ColorIndex = -4142
            End If
        End If

        SetAlternateRowShading = 1
        Exit Function

Err_SetAlternateRowShading:

        SetAlternateRowShading = -5
    End Function


    Public Function SetCommentView(Optional ByVal intCommentView As CommentViewType = CommentViewType.xloNoIndicator) As Short

        'Sets the display indicator for cells with comments.
        'CommentViewType
        '0 = No Indicator; comments are displayed on hover(mouse over) only
        '1 = Display indicator only and display comments on hover(mouse over)
        '2 = Display comments and indicators permanently
        '
        On Error Resume Next

        If IsExcelUp() = False Then
            SetCommentView = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetCommentView = -2
            Exit Function
        End If

        On Error GoTo err_SetCommentView

        ' The value is passed to Excel unchanged. If Excel rejects it, the function returns -3.
        objExcel.DisplayCommentIndicator = intCommentView

        SetCommentView = 1
        Exit Function

err_SetCommentView:

        SetCommentView = -3
    End Function


    Public Function SetScreenUpdating(ByVal blnOn As Boolean) As Short

        'Sets the screen updating.
        '
        On Error Resume Next

        If IsExcelUp() = False Then
            SetScreenUpdating = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetScreenUpdating = -2
            Exit Function
        End If

        objExcel.ScreenUpdating = blnOn

        SetScreenUpdating = 1

    End Function

#End Region


End Class
