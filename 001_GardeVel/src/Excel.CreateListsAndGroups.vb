' These routines build comment listings, table lists and row outline groups in the shared workbook
' and worksheet fields, `objWorkbook` and `objWorksheet`. Each one first checks Excel with
' `IsExcelUp` and activates the workbook, returning -1 or -2 when that fails. Later runtime errors
' go to a handler that returns -4. `CreateCommentList` adds a sheet and makes it `objWorksheet`,
' so the other two calls will then work on that sheet.
Option Compare Text
Option Explicit On 
Imports ADODB
Partial Public Class Excel
    'XL Objects
    Public Function CreateCommentList(ByVal arrSheets As System.Array, Optional ByVal strSheetName As String = "CommentSheet") As Short
        ' Errors are deferred here so that the `IsExcelUp` and `Activate` failures can be read
        ' from `Err.Number` and turned into codes; the handler is only armed afterwards.
        On Error Resume Next
        If Not IsExcelUp() Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If
        If Not IsArray(arrSheets) Then
            Return -3
        End If
        On Error GoTo ErrHandler
        Dim colComments, objComment, objSheet As Object
        Dim intRow, i As Integer
        Dim arrHeadings() As String
        ' The new sheet goes after the last worksheet and becomes the active sheet that
        ' `objWorksheet` takes. A duplicate `strSheetName` makes the rename fail, which returns
        ' -4.
        objWorkbook.Worksheets.Add.Move(After:=objWorkbook.Worksheets(objWorkbook.Worksheets.Count))
        objWorksheet = objWorkbook.ActiveSheet
        objWorksheet.Name = strSheetName
        With objWorksheet
            .range("A1").Value = "Comment listing for " & objWorkbook.Name
            .range("A1").Font.Size = 14
            .range("A1").Font.Bold = True
            .range("A2") = "Generated: " & Now()
            .range("A2").Font.Italic = True
            With .range("A4:E4")
                arrHeadings = New String() {"Worksheet", "Cell", "Row", "Col", "Comment"}
                .Value = arrHeadings
                .Font.Bold = True
                .Interior.ColorIndex = 36
                ' Border indexes 7 to 11 are Excel's left, top, bottom and right edges and inside
                ' verticals of the heading range.
                .Borders(7).LineStyle = 1
                .Borders(8).LineStyle = 1
                .Borders(9).LineStyle = 1
                .Borders(10).LineStyle = 1
                .Borders(11).LineStyle = 1
            End With
        End With
        ' Data rows start under the headings in row 4. Three comments leave `intRow` at 8, so the
        ' function returns 3.
        intRow = 5
        For i = LBound(arrSheets) To UBound(arrSheets)
            ' Each array element is passed to `Sheets` as a name or index, and a sheet that does
            ' not exist raises an error that returns -4.
            objSheet = objWorkbook.Sheets(arrSheets(i))
            If objSheet.Comments.Count <> 0 Then
                colComments = GetCommentCells(objSheet)
                If colComments IsNot Nothing Then
                    For Each objComment In colComments
                        With objWorksheet
                            .Cells(intRow, 1) = objSheet.Name
                            ' Passing `False, False` gives a relative address such as `B3`.
                            .Cells(intRow, 2) = objComment.Address(False, False)
                            .Cells(intRow, 3) = objComment.row
                            .Cells(intRow, 4) = objComment.column
                            .Cells(intRow, 5) = objComment.Comment.Text
                        End With
                        intRow = intRow + 1
                    Next
                End If
            End If
        Next
        With objWorksheet
            .range("A4:D65536").Columns.AutoFit()
            .range("E:E").ColumnWidth = 60
            .Cells.EntireRow.AutoFit()
        End With
        ' Returning here keeps a successful run from falling into the handler.
        Return intRow - 5
ErrHandler:
        Return -4
    End Function

    Public Function CreateDropDownList(ByVal strRange As String, ByVal strName As String, Optional ByVal blnIncludeHeading As Boolean = False) As Short
        On Error Resume Next
        If Not IsExcelUp() Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If
        On Error GoTo ErrHandler
        ' Source type 1 takes the range as a table; header flag 1 treats the first row as
        ' headings, and 2 means no headings. The range is read from the current `objWorksheet`.
        objWorksheet.ListObjects.Add(1, objWorksheet.range(strRange), , IIf(blnIncludeHeading = True, 1, 2)).Name = strName
        Return 1
ErrHandler:
        If Err.Number = 1004 Then
            'range isn't part of the sheet
            Return -3
        Else
            'Undocumented error
            Return -4
        End If
    End Function

    ''' <summary>
    ''' Rows are scanned from `intStartRow`, and each block of rows ending before a blank row is
    ''' grouped, where a blank row has no displayed text in columns `intStartCol` to `intEndCol`.
    ''' Runs of blank rows are skipped and grouping stops after `intEndRow`.
    ''' </summary>
    Public Function CreateGroups(ByVal intStartRow As Integer, ByVal intEndRow As Integer, ByVal intStartCol As ColType, ByVal intEndCol As ColType) As Short
        On Error Resume Next
        If Not IsExcelUp() Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If
        ' Only the start row is range-checked.
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            Return -3
        End If
        On Error GoTo ErrHandler
        Dim strStartRange, strEndRange As String
        Dim i, j As Integer
        Dim strValue As String
        strStartRange = GetRange(intStartRow, intStartCol, 0, 0)
        ' With rows 5 to 10, `intEndRow` becomes 11, so reaching `i` = 11 groups the open block
        ' through row 10.
        intEndRow = intEndRow + 1
        For i = intStartRow To MAX_ROWS
            If i >= intEndRow Then
                strEndRange = GetRange(i - 1, intEndCol, 0, 0)
                With objWorksheet.Outline
                    ' Summary rows are placed below their detail and summary columns to the right.
                    .AutomaticStyles = False
                    .SummaryRow = 1
                    .SummaryColumn = -4152
                End With
                objWorksheet.range(strStartRange & ":" & strEndRange).Rows.Group()
                Exit For
            Else
                strValue = ""
                For j = CInt(intStartCol) To CInt(intEndCol)
                    strValue = strValue & objWorksheet.Cells(i, j).Text
                Next
                If Trim(strValue) = "" Then
                    strEndRange = GetRange(i - 1, intEndCol, 0, 0)
                    With objWorksheet.Outline
                        .AutomaticStyles = False
                        .SummaryRow = 1
                        .SummaryColumn = -4152
                    End With
                    objWorksheet.range(strStartRange & ":" & strEndRange).Rows.Group()
                    ' Consecutive blank rows are skipped, and the first non-blank row opens the
                    ' next block. The `For` increment then moves past that row.
                    i = i + 1
                    Do
                        strValue = ""
                        For j = CInt(intStartCol) To CInt(intEndCol)
                            strValue = strValue & objWorksheet.Cells(i, j).Text
                        Next
                        If Trim(strValue) <> "" Then
                            strStartRange = GetRange(i, intStartCol, 0, 0)
                            Exit Do
                        Else
                            i = i + 1
                            ' If the blank run reaches the limit, the function returns with no
                            ' further group.
                            If i = MAX_ROWS OrElse i >= intEndRow Then Return 1
                        End If
                    Loop
                End If
            End If
        Next
        Return 1
ErrHandler:
        Return -4
    End Function

End Class
