' Copies tabular data between a list view control and worksheet cells. ListViewToArray fills a
' caller-supplied two-dimensional array from the list view's rows, and ExcelToListView adds one
' list view item per worksheet row, or per column when transposed. Both return Int16 status codes:
' 1 for success and negative values that identify the failing stage. ExcelToListView reads through
' objWorkbook and objWorksheet, which are members of the partial Excel class that must be set
' beforehand, and it calls IsExcelUp to check that Excel is running. Option Compare Text makes the
' string comparisons here case-insensitive, including the StrComp matches used to reselect items.
Option Compare Text

Partial Public Class Excel


    Public Function ListViewToArray(ByVal lv As Object, _
                                ByRef objArray As Object, _
                                Optional ByVal blnSelectedOnly As Boolean = False, _
                                Optional ByVal blnIncludeHeadings As Boolean = False) As Int16
        Dim i As Int32
        Dim s As Int32
        Dim numItems As Int32
        Dim startRow As Int32

        ' Only an argument whose VarType reports Object passes. Anything else, such as an already
        ' dimensioned array, returns -1 before the list view is read.
        If VarType(objArray).ToString <> "Object" Then
            ListViewToArray = -1
            Exit Function
        End If
        On Error GoTo ListViewToArrayCatch
        ' Decide whether we want only selected items or all the list items
        If blnSelectedOnly = True Then
            numItems = lv.SelectedItems.Count
        Else
            numItems = lv.Items.Count
        End If
        ' If column headings are to be included
        ' * we need to add 1 to the number of rows
        ' * we put the data into the array starting from start row 1
        If blnIncludeHeadings = True Then
            startRow = 1
            ' With headings the upper bound is numItems, so row 0 holds column titles. For
            ' example, 3 items and 4 columns give objArray(3, 3), which is 4 rows by 4 columns.
            ReDim objArray(numItems, lv.Columns.Count - 1)
            For i = 0 To lv.Columns.Count - 1
                objArray(0, i) = lv.Columns.Item(i).Text
            Next
        Else
            startRow = 0
            ' With no items the first upper bound becomes -1, giving an array with no rows.
            ReDim objArray(numItems - 1, lv.Columns.Count - 1)
        End If
        ' Start looping through the rows
        If blnSelectedOnly Then
            For i = 0 To lv.SelectedItems.Count - 1
                s = 0
                ' Column 0 comes from the item's Text and columns 1 onward from SubItems, so s
                ' always matches the column index.
                objArray(startRow, s) = lv.SelectedItems(i).Text
                s += 1
                For n As Int32 = 1 To lv.Columns.Count - 1
                    objArray(startRow, s) = lv.SelectedItems(i).SubItems.Item(n).Text
                    s += 1
                Next
                ' startRow doubles as the output row counter, so heading mode shifts every data
                ' row down by one.
                startRow += 1
            Next
        Else
            For i = 0 To lv.Items.Count - 1
                s = 0
                objArray(startRow, s) = lv.Items(i).Text
                s += 1
                For n As Int32 = 1 To lv.Columns.Count - 1
                    objArray(startRow, s) = lv.Items(i).SubItems.Item(n).Text
                    s += 1
                Next
                startRow += 1
            Next
        End If
        ListViewToArray = 1
        Exit Function
ListViewToArrayCatch:
        ' Any runtime error lands here with -2, and objArray may already be partly filled.
        ListViewToArray = -2
    End Function

    Public Function ExcelToListView(ByVal lv As Object, _
                                ByVal intRow As Int32, _
                                ByVal intCol As ColType, _
                                ByVal intItems As Int32, _
                                Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, _
                                Optional ByVal blnStopAtEmptyCell As Boolean = False, _
                                Optional ByVal blnIgnoreEmptyCell As Boolean = False, _
                                Optional ByVal objSelectItems As Object = Nothing, _
                                Optional ByVal blnCellValue As Boolean = False) As Int16
        Dim lvItem As Object
        Dim s As String
        Dim i As Int32
        Dim n As Int32
        Dim intOrigRow As Int32
        Dim intOrigCol As Int32

        ' Errors are deferred during the setup checks so that Err.Number can be tested after
        ' Activate.
        On Error Resume Next
        ' Check to see if Excel is running.  Does not open Excel
        If Not IsExcelUp() Then
            ExcelToListView = -1
            Exit Function
        End If
        ' Make the workbook active if it is not
        objWorkbook.Activate()
        If Err.Number Then
            ExcelToListView = -2
            Exit Function
        End If
        ' Check for valid row and column numbers
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ExcelToListView = -3
            Exit Function
        End If
        ' Set intDisplay to default if value is not valid
        If intDisplay < 0 Or intDisplay > 1 Then intDisplay = DisplayType.xloNormal
        On Error GoTo ExcelToListViewCatch
        ' We need to keep a copy of the intCol & intRow, as the intCol & intRow
        ' will be modified in the loop
        intOrigCol = intCol
        intOrigRow = intRow
        ' intItems counts rows in normal layout or columns in transposed layout, including cells
        ' that are skipped as empty.
        For i = 1 To intItems
            If blnCellValue Then
                s = Trim(objWorksheet.Cells(intRow, intCol).Value)
            Else
                s = Trim(objWorksheet.Cells(intRow, intCol).Text)
            End If
            ' When both flags are set, the stop check runs first and wins.
            If blnStopAtEmptyCell And s = "" Then Exit For
            If blnIgnoreEmptyCell And s = "" Then
                ' do nothing
            Else
                ' The first cell becomes the item text and the next lv.Columns.Count - 1 cells
                ' become subitems. For example, in normal layout at row 2, column 3 with 3
                ' columns, the item comes from (2,3) and its subitems from (2,4) and (2,5).
                lvItem = lv.Items.Add(s)
                If Err.Number Then Exit For
                Select Case intDisplay
                    Case DisplayType.xloNormal
                        intCol = intCol + 1
                    Case DisplayType.xloTranspose
                        intRow = intRow + 1
                End Select
                For n = 1 To lv.Columns.Count - 1
                    If blnCellValue Then
                        s = Trim(objWorksheet.Cells(intRow, intCol).Value)
                    Else
                        s = Trim(objWorksheet.Cells(intRow, intCol).Text)
                    End If
                    lvItem.SubItems.Add(s)
                    Select Case intDisplay
                        Case DisplayType.xloNormal
                            intCol += 1
                        Case DisplayType.xloTranspose
                            intRow += 1
                    End Select
                Next
            End If
            ' Rewinding to the original column or row and stepping to the next record happens even
            ' for ignored empty cells.
            Select Case intDisplay
                Case DisplayType.xloNormal
                    intCol = intOrigCol
                    intRow += 1
                Case DisplayType.xloTranspose
                    intRow = intOrigRow
                    intCol += 1
            End Select
        Next
        lv.Focus()
        ' Errors while selecting items are ignored, so a bad selection value still returns 1.
        On Error Resume Next
        ' If objSelectItems is an array (String or Object)
        If IsArray(objSelectItems) Then
            For i = 0 To UBound(objSelectItems)
                For n = 0 To lv.Items.Count - 1
                    If StrComp(objSelectItems(i), lv.Items(n).Text) = 0 Then
                        lv.Items(n).Selected = True
                        Exit For
                    End If
                Next
            Next
        ElseIf Len(objSelectItems) Then
            For i = 0 To lv.Items.Count - 1
                If StrComp(objSelectItems, lv.Items(i).Text) = 0 Then
                    lv.Items(i).Selected = True
                    Exit For
                End If
            Next
        End If
        ExcelToListView = 1
        Exit Function
ExcelToListViewCatch:
        ' Any error while reading cells or adding items returns -4, and items added before the
        ' error stay in the list view.
        ExcelToListView = -4
    End Function

End Class
