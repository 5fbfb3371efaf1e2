Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB
Partial Public Class Excel

    'Selected Workbook
    'Selection Worksheets
    'Selected Range
    'Max Rows


    ''' <summary>
    ''' !Unchecked the code, unknown results is possible!
    ''' Insert Hyperlinks into Excel wrokbook from array.
    ''' </summary>
    ''' <param name="objArray">Array of Links to input into worksheet. Array dimensions 3 columns by 1 row or more: (0) hyperlink address, (1) optional screen tip, (2) optional text to display</param>
    ''' <param name="intRow">The row number for insertion of the first array row</param>
    ''' <param name="intCol">The column number for the insertion of the first array column</param>
    ''' <returns>
    ''' 1 = Success,
    ''' -1 = Excel not running,
    ''' -2 = Cannot activate workbook,
    ''' -3 = Invalid array object,
    ''' -4 = Invalid cell,
    ''' </returns>
    ''' <remarks>Insert Hyperlinks into Excel wrokbook from array.</remarks>
    Public Function InsertHyperlinks(ByVal objArray As Object, ByVal intRow As Integer, ByVal intCol As ColType) As Short
        ' Resume Next lets an Activate failure be detected through Err.Number instead of stopping
        ' the function.
        On Error Resume Next

        'Returned From Function
        '  1 = Success
        ' -1 = Excel not running
        ' -2 = Cannot activate workbook
        ' -3 = Invalid array object
        ' -4 = Invalid cell

        'Check Excel is Up and Running
        If IsExcelUp() = False Then InsertHyperlinks = -1 : Exit Function

        'Activate the Workbook. Avoids Fucking up Connection.Execute Method
        objWorkbook.Activate()
        'Return If Workbook Error
        If Err.Number <> 0 Then InsertHyperlinks = -2 : Exit Function

        ' From here any runtime error jumps to Warning instead of being skipped.
        On Error GoTo Warning

        'Validate Array
        If IsArray(objArray) = False Then InsertHyperlinks = -3 : Exit Function

        'Loop Through Array
        Dim i As Integer
        Dim filepath As String
        Dim strText As String
        Dim strScreenTip As String

        ' Walks the first dimension of the array, and each row needs indexes 0 to 2. A
        ' one-dimensional array raises an error at the first two-index lookup and returns -4.
        For i = LBound(objArray) To UBound(objArray) Step 1
            ' Only intRow advances, so all links go down one column. intCol is not range-checked
            ' here, and an invalid cell raises an error that returns -4.
            objRange = objWorksheet.Cells(intRow, intCol)
            filepath = objArray(i, 0)
            ' Whitespace-only text is passed as an empty string. Anything else is passed
            ' untrimmed, so " Docs " keeps its spaces.
            If Trim(objArray(i, 1)) = "" Then
                strText = ""
            Else
                strText = objArray(i, 1)
            End If
            If Trim(objArray(i, 2)) = "" Then
                strScreenTip = ""
            Else
                strScreenTip = objArray(i, 2)
            End If
            objWorksheet.Hyperlinks.Add(objRange, filepath, , strText, strScreenTip)
            intRow = intRow + 1
        Next i

        'Dispose of Excel Objects
        objRange = Nothing

        'Finished, return success
        InsertHyperlinks = 1

        ' Keeps the success path from falling into Warning and replacing the 1 with -4.
        Exit Function
Warning:
        'An Error Has Occured
        'Dispose of Excel Objects
        objRange = Nothing
        ' Links added before the error stay on the sheet.
        InsertHyperlinks = -4
        Exit Function
    End Function

    ''' <summary>
    ''' Function to read a cell's content in specific Row &amp; Column. Output will be displayed in an individual TextBox
    ''' </summary>
    ''' <param name="lbl">Refer to a TextBox</param>
    ''' <param name="intRow">Cell Row</param>
    ''' <param name="intCol">Cell Col</param>
    ''' <param name="blnCellValue">If True value will be read instead of Formula</param>
    ''' <returns>1 = Success, -1 = Excel not running, -2 = Cannot activate workbook, -3 = Invalid Cell, -4 = Error Parsing Excel TextBox</returns>
    Public Function ExcelToLabel( _
                                 ByVal lbl As Object, _
                                 ByVal intRow As Integer, _
                                 ByVal intCol As ColType, _
                                 Optional ByVal blnCellValue As Boolean = False _
                                 ) _
                                                                                                        As Short
        On Error Resume Next

        'Returned From Function
        '  1 = Success
        ' -1 = Excel not running
        ' -2 = Cannot activate workbook
        ' -3 = Invalid Cell
        ' -4 = Error Parsing Excel TextBox

        'Check Excel is Up and Running
        If IsExcelUp() = False Then ExcelToLabel = -1 : Exit Function

        'Activate the Workbook. Avoids Fucking up Connection.Execute Method
        objWorkbook.Activate()
        'Return If Workbook Error
        If Err.Number <> 0 Then ExcelToLabel = -2 : Exit Function

        'Check the Current Cell is Valid
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
                                                    ExcelToLabel = -3 : Exit Function

        'Get TextBox Cell Value
        If blnCellValue = True Then
            'Read Value Instead of Formula
            lbl.Text = objWorksheet.Cells(intRow, intCol).Value
        Else
            ' Text is the cell's displayed, formatted string, so 0.5 formatted as a percentage
            ' reads "50%".
            lbl.Text = objWorksheet.Cells(intRow, intCol).Text
        End If


        ' Resume Next is still in force, so a failed read or a failed assignment to lbl.Text only
        ' shows up here as a nonzero Err.Number.
        If Err.Number <> 0 Then ExcelToLabel = -4 : Exit Function

        ExcelToLabel = 1
    End Function

    ''' <summary>
    ''' Function to read an Excel column to ListBox. TextField assigned, not ValueField or Tag
    ''' </summary>
    ''' <param name="lb">Refer to a ListBox name</param>
    ''' <param name="intRow">Cell Row</param>
    ''' <param name="intCol">Cell Column</param>
    ''' <param name="intItems">Number of Excel cells to read to the ListBox, 1 = 1 item</param>
    ''' <param name="intDirection">ListBox RowSource</param>
    ''' <param name="blnStopAtEmptyCell">True: Stops inputting and returns a value</param>
    ''' <param name="blnIgnoreEmptyCell">True: Doesn't input empty cells into ListBox</param>
    ''' <param name="objSelectItems">Optional. Can be either an Array of Text, or a String Item (Will be searched for)</param>
    ''' <param name="blnCellValue">If True value will be read instead of Formula</param>
    ''' <returns>
    ''' 1 = Success
    ''' -1 = Excel not running
    ''' -2 = Cannot activate workbook
    ''' -3 Invalid Cell
    ''' -4 = Error Parsing Excel data to ListBox
    ''' </returns>
    ''' <remarks>Adds Excel Column to a ListBox</remarks>
    Public Function ExcelToListBox( _
                                    ByVal lb As Object, _
                                    ByVal intRow As Integer, _
                                    ByVal intCol As ColType, _
                                    ByVal intItems As Integer, _
                                    Optional ByVal intDirection As DirectionType = DirectionType.xloDown, _
                                    Optional ByVal blnStopAtEmptyCell As Boolean = False, _
                                    Optional ByVal blnIgnoreEmptyCell As Boolean = False, _
                                    Optional ByVal objSelectItems As Object = Nothing, _
                                    Optional ByVal blnCellValue As Boolean = False _
                                    ) _
                                                                                                        As Short
        ' Resume Next stays on through the checks below, so only a failed Activate is reported
        ' before the handler is switched.
        On Error Resume Next

        'Returned From Function
        '  1 = Success
        ' -1 = Excel not running
        ' -2 = Cannot activate workbook
        ' -3 Invalid Cell
        ' -4 = Error Parsing Excel data to ListBox

        'Check Excel is Up and Running
        If IsExcelUp() = False Then ExcelToListBox = -1 : Exit Function

        'Activate the Workbook. Avoids Fucking up Connection.Execute Method
        objWorkbook.Activate()
        'Return If Workbook Error
        If Err.Number <> 0 Then ExcelToListBox = -2 : Exit Function

        'Check the Current Cell is Valid
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
                                                    ExcelToListBox = -3 : Exit Function

        'Check for Valid Direction
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        'Loop through Excel Rows
        'LB.AddItem Data retrieved From Cell is added to the List Box
        On Error GoTo Warning

        'Declare Item
        Dim strItem As String
        Dim i As Integer

        ' Items are appended to whatever the list already holds. An intItems below 1 adds nothing
        ' and still returns 1. Stop-at-empty is tested before ignore-empty, so with both set the
        ' first empty cell ends the loop.
        For i = 1 To intItems Step 1
            If blnCellValue = True Then
                'Read Value Instead of Formula
                strItem = Trim(objWorksheet.Cells(intRow, intCol).Value)
            Else
                ' The trimmed text is what gets added and later compared, so "  Red " is stored as
                ' "Red".
                strItem = Trim(objWorksheet.Cells(intRow, intCol).Text)
            End If

            'Exit at Empty Cell if selected
            If blnStopAtEmptyCell = True And strItem = "" Then Exit For

            'Continue at Empty Cell if selected
            If blnIgnoreEmptyCell = True And strItem = "" Then GoTo NextRow

            'Add Item to the ListBox
            lb.items.Add(strItem)

' Skipped cells also pass through here, so an ignored empty cell still advances the position.
NextRow:
            'Change Row
            Select Case intDirection
                Case DirectionType.xloDown
                    'Next Row
                    intRow = intRow + 1
                Case DirectionType.xloRight
                    'Next Col
                    intCol = intCol + 1
                ' Moves are not bounds-checked. Starting at row 3 going up with 5 items reads rows
                ' 3, 2 and 1, then row 0 raises an error and returns -4 with three items already
                ' in the list.
                Case DirectionType.xloUp
                    'Previous Row
                    intRow = intRow - 1
                Case DirectionType.xloLeft
                    'Previous Col
                    intCol = intCol - 1
            End Select

        Next i

        ' An array of items (String or Object) takes this branch. Any other argument falls to the
        ' single-item test below.
        If IsArray(objSelectItems) Then
            'Search Array for Items to be Selected
            Dim j As Integer
            ' Starts at 0, so the selection array is expected to be zero-based.
            For i = 0 To UBound(objSelectItems, 1) 'Search array by Item
                For j = 0 To lb.items.Count - 1 'Search ListBox Item by Item
                    ' CompareMethod.Text ignores case, so "red" selects "Red".
                    If StrComp(CType(objSelectItems(i), String), lb.items(j).ToString, CompareMethod.Text) = 0 Then
                        'Found An Item, so select it
                        lb.SetSelected(j, True)
                        ' Only the first list entry equal to each array element is selected, so a
                        ' duplicate entry further down stays unselected.
                        Exit For
                    End If
                Next 'Next ListBox Item
            Next 'Next Array Item
        ElseIf Len(objSelectItems) Then
            'Scroll through listbox and find matching items
            For i = 0 To lb.items.count - 1
                ' Uses the same case-insensitive match, and stops at the first equal entry.
                If StrComp(CType(objSelectItems, String), lb.items(i).ToString, CompareMethod.Text) = 0 Then
                    'Found item
                    lb.SetSelected(i, True)
                    Exit For
                End If
            Next
        End If


        ExcelToListBox = 1
        Exit Function
Warning:
        ExcelToListBox = -4
        Exit Function
    End Function

    ''' <summary>
    ''' Grab Data from Excel to a collection.
    ''' </summary>
    ''' <param name="cl">Refer to a defined collection.</param>
    ''' <param name="intStartRow">Starting Row</param>
    ''' <param name="intStartCol">Starting Column</param>
    ''' <param name="intEndRow">End Row</param>
    ''' <param name="blnStopAtEmptyRow">Optional, Checks for an entire empty row before exiting</param>
    ''' <param name="blnIgnoreEmptyRow">Optional, Checks for an entire empty row before entering into the collection</param>
    ''' <param name="blnCellValue">If True value will be read instead of Formula</param>
    ''' <returns>
    ''' 1 = Success
    ''' -1 = Excel not running
    ''' -2 = Cannot activate workbook
    ''' -3 = Not Referred a Collection
    ''' -4 = Invalid range
    ''' -5 = Error parsing Excel data to Collection
    ''' </returns>
    ''' <remarks>Grab Data from Excel List Object to a Collection. "YourCollection.Item(i)(c)"</remarks>
    Public Function ExcelToCollection( _
                                        ByVal cl As Collection, _
                                        ByVal intStartRow As Integer, _
                                        ByVal intStartCol As ColType, _
                                        ByVal intEndRow As Integer, _
                                        Optional ByVal blnStopAtEmptyRow As Boolean = False, _
                                        Optional ByVal blnIgnoreEmptyRow As Boolean = False, _
                                        Optional ByVal blnCellValue As Boolean = False _
                                        ) _
                                                                                                        As Short
        On Error Resume Next

        'Returned From Function
        '  1 = Success
        ' -1 = Excel not running
        ' -2 = Cannot activate workbook
        ' -3 = Not Referred a Collection
        ' -4 = Invalid range
        ' -5 = Error parsing Excel data to Collection

        Dim booNullRow As Boolean ' True = empty row, False = Data present
        ' intCol walks only intStartCol and intStartCol + 1, the two columns later stored. A row
        ' counts as empty only when both trim to an empty string.
        Dim intCol As Integer
        Dim i As Integer

        'Check Excel is Up and Running
        If IsExcelUp() = False Then ExcelToCollection = -1 : Exit Function

        'Activate the Workbook. Avoids Fucking up Connection.Execute Method
        objWorkbook.Activate()
        'Return If Workbook Error
        If Err.Number <> 0 Then ExcelToCollection = -2 : Exit Function

        'Check Collection is Being Referred
        If TypeOf cl Is Collection Then
            'Go on
        Else
            'Returned From Function
            ' -3 = Not Referred a Collection
            ExcelToCollection = -3 : Exit Function
        End If

        'Check the Current Cell is Valid
        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then _
                                                    ExcelToCollection = -4 : Exit Function

        'Loop through Excel Rows
        On Error GoTo Warning

        ' An intEndRow below intStartRow reads no rows and still returns 1. intEndRow is not
        ' range-checked.
        For i = intStartRow To intEndRow Step 1
            'Assume the row is empty and check if not empty
            booNullRow = True
            'Inner Loop through Columns
            For intCol = intStartCol To (intStartCol + 1) Step 1
                If blnCellValue = True Then
                    'Read Value Instead of Formula
                    If Len(Trim(objWorksheet.Cells(i, intCol).Value)) Then
                        'Not Empty, exit loop
                        booNullRow = False : Exit For
                    End If
                Else
                    If Len(Trim(objWorksheet.Cells(i, intCol).Text)) Then
                        'Not Empty, exit loop
                        booNullRow = False : Exit For
                    End If
                End If

            Next
            'Exit At Null Row
            If blnStopAtEmptyRow = True And booNullRow = True Then Exit For

            'Continue At Null Row
            If blnIgnoreEmptyRow = True And booNullRow = True Then GoTo NextRow

            'Get Column Value
            If blnCellValue = True Then
                'Read Value Instead of Formula
                cl.Add(objWorksheet.Cells(i, intStartCol + 1).Value, objWorksheet.Cells(i, intStartCol).Value, Nothing, Nothing) 'Add To Collection
            Else
                ' The second column becomes the item and the first column its key. A repeated key
                ' raises an error, which returns -5 and leaves the rows added so far in the
                ' collection. Without either empty-row option, an empty row is still added.
                cl.Add(objWorksheet.Cells(i, intStartCol + 1).Text, objWorksheet.Cells(i, intStartCol).Text, Nothing, Nothing) 'Add To Collection
            End If

' Sits just before Next so an ignored empty row skips the Add and moves on.
NextRow:
        Next i

        ExcelToCollection = 1
        Exit Function
Warning:
        ExcelToCollection = -5
        Exit Function
    End Function
End Class
