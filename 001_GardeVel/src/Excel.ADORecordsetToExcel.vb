' Copies tabular data between Windows Forms controls, ADO recordsets and an Excel worksheet, and
' builds a tree view from a 2D array. The Excel-bound methods check IsExcelUp and activate
' objWorkbook before they touch objWorksheet. The two that take a start cell also check it against
' MAX_ROWS and MAX_COLS, then either fill a 2D array for TwoDArrayToExcel or write to the sheet
' directly. Results come back as Short codes rather than exceptions: 1 means success, and each
' negative value names the step that failed.
Option Compare Text

Imports System.Windows.Forms

Partial Public Class Excel

    ' Special Excel Class Functions and Utilities

    Public Function TwoDArrayToTreeView(ByVal objArray As Object, ByRef tv As Object, Optional ByVal blnExpandAll As Boolean = False) As Short
        ' Builds a tree from a 2D array in which the column index is the depth. A non-empty cell
        ' in column 0 starts a new root, and a non-empty cell in column n becomes a child of the
        ' latest node at depth n-1. Returns -1 for a non-array, -2 on any runtime error (such as
        ' selecting Nodes(0) of an empty tree view), and 1 otherwise.
        Dim objNode() As Object
        Dim intLevel As Integer
        Dim intRows As Integer
        Dim intCols As Integer
        Dim strValue As String
        ' objNode holds the latest node at each depth and intOldLevel its highest index, so a
        ' deeper cell finds its parent in objNode(intLevel - 1).
        Dim intOldLevel As Integer

        On Error GoTo ErrorHandler

        ' Check for array
        If Not IsArray(objArray) Then
            Return -1
        End If

        ' Loop through rows and look for items that have length - these are nodes
        For intRows = LBound(objArray, 1) To UBound(objArray, 1)
            ' Depth counts from 0 on every row, whatever the array's lower bound in dimension 2.
            intLevel = 0

            ' Loop through cols and look for items that have length
            For intCols = LBound(objArray, 2) To UBound(objArray, 2)
                ' Empty cells only advance the depth. Example: rows (A,,), (,B,), (,,C), (,D,)
                ' give root A with child B holding C, then D as a second child of A, because D
                ' replaces objNode(1).
                If Len(objArray(intRows, intCols)) Then
                    strValue = objArray(intRows, intCols)

                    ' Check if resize needed
                    If intLevel > intOldLevel Then
                        intOldLevel = intLevel
                        ' Preserve keeps the parents already stored at shallower depths when the
                        ' array grows.
                        ReDim Preserve objNode(intOldLevel)
                    End If

                    ' Add node here
                    If intLevel = 0 Then
                        tv.Nodes.Add(strValue)
                        ' A new root clears the stored path without Preserve, so deeper cells
                        ' cannot attach to nodes under the previous root. The new root is then
                        ' read back as the last entry of tv.Nodes.
                        ReDim objNode(intOldLevel)
                        objNode(0) = tv.Nodes(tv.Nodes.Count - 1)
                    Else
                        objNode(intLevel) = New TreeNode(strValue)
                        ' If no parent is stored at the depth above, objNode(intLevel - 1) is
                        ' Nothing, and the error ends in the -2 return.
                        objNode(intLevel - 1).Nodes.Add(objNode(intLevel))
                    End If
                End If

                ' Next level of node
                intLevel += 1
            Next intCols

        Next intRows

        If blnExpandAll Then
            tv.ExpandAll()
        End If

        ' Select the first node
        tv.SelectedNode = tv.Nodes(0)

        ' Focus on the treeview, this will select the first node
        tv.Select()

        Return 1

ErrorHandler:
        Return -2
    End Function

    ''' <summary>
    ''' Copies the DataTable behind a grid into the worksheet, starting at row intRow and column
    ''' intCol. Returns -1 if Excel is not up, -2 if the workbook cannot be activated, -3 for a
    ''' start cell outside 1..MAX_ROWS or 1..MAX_COLS, -4 if the grid cannot be read or
    ''' TwoDArrayToExcel does not return 1, and 1 on success.
    ''' </summary>
    Public Function DataGridToExcel(ByVal dg As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal lngDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim tdArray(,) As Object
        Dim intRows As Integer
        Dim intCols As Integer
        Dim dt As DataTable
        Dim lngRow As Integer
        Dim lngCol As Integer

        ' Resume Next lets an Activate failure be read from Err.Number instead of jumping away.
        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If

        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        ' Check bounds
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If

        ' Check clipboard option
        If lngDisplay < 0 Or lngDisplay > 1 Then
            ' Any display value outside 0 and 1 falls back to xloNormal instead of failing.
            lngDisplay = DisplayType.xloNormal
        End If

        ' Set up error handler
        On Error GoTo ErrorHandler

        ' Get data view of datagrid
        dt = dg.DataSource

        ' Get rows, cols
        intRows = dt.Rows.Count - 1
        intCols = dt.Columns.Count - 1

        If blnIncludeHeadings Then
            ' With headings the array gets one extra first row for the column captions. Example: 3
            ' rows by 2 columns give intRows 2, raised to 3, so tdArray is 4 by 2.
            intRows = intRows + 1
        End If
        ReDim tdArray(intRows, intCols)

        'Load 2D array from datagrid
        If blnIncludeHeadings Then
            ' Get headings
            For lngCol = 0 To intCols
                tdArray(0, lngCol) = dt.Columns(lngCol).Caption
            Next

            For lngRow = 0 To intRows - 1
                For lngCol = 0 To intCols
                    ' Grid cells are read through dg.item by row and column index and shifted down
                    ' one row, which leaves row 0 for the captions.
                    tdArray(lngRow + 1, lngCol) = dg.item(lngRow, lngCol)
                Next
            Next

        Else
            For lngRow = 0 To intRows
                For lngCol = 0 To intCols
                    tdArray(lngRow, lngCol) = dg.item(lngRow, lngCol)
                Next
            Next
        End If

        ' Push 2D array into excel
        lngCol = TwoDArrayToExcel(tdArray, intRow, intCol, lngDisplay, False)
        ' The result of TwoDArrayToExcel, called with the clamped display mode, decides between 1
        ' and -4.
        If lngCol = 1 Then
            Return 1
        End If
        Return -4

ErrorHandler:
        ' Can't access datagrid
        Return -4
    End Function

    ''' <summary>
    ''' Does the same copy as DataGridToExcel, but into the caller's objArray, which is
    ''' redimensioned here. Returns -1 when the VarType of the argument does not print as Object, -2
    ''' when the grid or its DataSource cannot be read as a DataTable, and 1 on success.
    ''' </summary>
    Public Function DataGridToArray(ByVal dg As Object, ByRef objArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim intCols As Integer
        Dim intRows As Integer
        Dim dt As DataTable
        Dim intRow As Integer
        Dim intCol As Integer

        On Error Resume Next

        ' Check for array
        If VarType(objArray).ToString <> "Object" Then
            Return -1
        End If


        ' Set up error handler
        On Error GoTo ErrorHandler

        ' Get dataview of datagrid
        dt = dg.DataSource

        ' Get rows, cols
        intRows = dt.Rows.Count - 1
        intCols = dt.Columns.Count - 1

        If blnIncludeHeadings Then
            intRows = intRows + 1
        End If
        ReDim objArray(intRows, intCols)

        'Load 2D array from datagrid
        If blnIncludeHeadings Then

            ' Get headings
            For intCol = 0 To intCols
                objArray(0, intCol) = dt.Columns(intCol).Caption
            Next

            For intRow = 0 To intRows - 1
                For intCol = 0 To intCols
                    objArray(intRow + 1, intCol) = dg.item(intRow, intCol)
                Next
            Next

        Else
            For intRow = 0 To intRows
                For intCol = 0 To intCols
                    objArray(intRow, intCol) = dg.item(intRow, intCol)
                Next
            Next
        End If

        Return 1

ErrorHandler:
        ' Can't access datagrid
        Return -2
    End Function

    ''' <summary>
    ''' Adds a QueryTable to the active worksheet that runs strSQL over strConnection and places its
    ''' results at strRange. Returns -1 if Excel is not up, -2 if activation fails, -3 if adding or
    ''' refreshing fails, and 1 on success.
    ''' </summary>
    Public Function CreateQueryTable(ByVal strConnection As String, ByVal strRange As String, ByVal strSQL As String) As Short
        Dim objNewQT As Object
        Dim queryTables As Object

        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If

        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        ' Set up error handler
        On Error GoTo ErrorHandler
        queryTables = objWorksheet.QueryTables

        objNewQT = queryTables.Add(strConnection, objWorksheet.Range(strRange), strSQL)


        objNewQT.RefreshStyle = 2
        ' Refresh(False) runs the query in the foreground, so the data is on the sheet before the
        ' method returns 1.
        objNewQT.Refresh(False)

        objNewQT = Nothing
        Return 1

ErrorHandler:
        Return -3
    End Function

    ''' <summary>
    ''' Writes an ADO recordset to the worksheet from row intRow, column intCol. The recordset is
    ''' rewound before reading and again afterwards, so the caller gets it back at its first record.
    ''' Return codes match DataGridToExcel.
    ''' </summary>
    Public Function ADORecordsetToExcel(ByVal objRecd As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim tdArray(,) As Object
        Dim intRows As Integer
        Dim intCols As Integer

        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If

        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        ' Check bounds
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If

        ' Check clipboard option
        If intDisplay < 0 Or intDisplay > 1 Then
            intDisplay = DisplayType.xloNormal
        End If

        ' Monitor errors from here
        On Error GoTo ExitMe

        objRecd.MoveFirst()

        ' Get cols - rows
        If intDisplay = DisplayType.xloTranspose Then

            If blnIncludeHeadings Then
                intRows = 1

                ' The array is sized from RecordCount, which must report the real number of
                ' records, plus one row for field names. Example: 5 records of 3 fields with
                ' headings give tdArray 6 by 3, filled from row 1.
                ReDim tdArray(objRecd.RecordCount, objRecd.Fields.Count - 1)


                ' Load field names

                For intCols = 0 To objRecd.Fields.Count - 1
                    tdArray(0, intCols) = objRecd(intCols).Name
                Next



            Else
                intRows = 0
                ReDim tdArray(objRecd.RecordCount - 1, objRecd.Fields.Count - 1)
            End If


            ' Load the array
            Do Until objRecd.EOF
                For intCols = 0 To objRecd.Fields.Count - 1
                    tdArray(intRows, intCols) = objRecd(intCols).Value
                Next intCols
                intRows = intRows + 1
                objRecd.MoveNext()
            Loop


            ' Pass in the array
            intCols = TwoDArrayToExcel(tdArray, intRow, intCol, DisplayType.xloTranspose, False)
            ' The record-by-field array is written with xloTranspose, so records land as columns
            ' and fields as rows.
            If intCols <> 1 Then
                Return -4
            End If

        Else
            ' Cells
            Dim dblRow As Integer
            Dim dblCol As Integer

            dblRow = intRow
            dblCol = intCol

            ' Headings
            If blnIncludeHeadings Then
                For intCols = 0 To objRecd.Fields.Count - 1
                    ' Headings go one cell at a time across the start row. The data then starts
                    ' one row lower, back at the original column.
                    objWorksheet.Cells(dblRow, dblCol).Value = objRecd.Fields(intCols).Name
                    dblCol = dblCol + 1
                Next intCols

                dblRow = dblRow + 1
                dblCol = intCol
            End If

            ' Data
            If excelVersion > 8 Then
                ' Record and Cols count

                m_lngRows = objRecd.RecordCount
                ' The class fields m_lngRows and m_lngCols keep the size of the written block,
                ' headings row included, but only on this branch.
                m_lngCols = objRecd.Fields.Count
                If blnIncludeHeadings Then
                    m_lngRows = m_lngRows + 1
                End If
                objWorksheet.Cells(dblRow, dblCol).CopyFromRecordset(objRecd)
            Else
                ' Old way - build 2D array and push in
                tdArray = objRecd.GetRows()
                intCols = TwoDArrayToExcel(tdArray, dblRow, dblCol, DisplayType.xloTranspose, False)

                If intCols <> 1 Then
                    Return -4
                End If
            End If
        End If

        objRecd.MoveFirst()

        Return 1


ExitMe:
        ' A recordset with both BOF and EOF true is empty, where MoveFirst would fail, so the
        ' rewind is skipped.
        If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
        Return -4
    End Function

End Class
