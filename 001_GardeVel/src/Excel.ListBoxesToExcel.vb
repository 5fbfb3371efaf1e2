' Copies the contents of list-type controls into consecutive worksheet cells, or into a
' one-dimensional array. The controls are passed as late-bound Object, so any object with the
' members the code uses (Items, SelectedItems, Text or Drive) works; Option Strict Off is what
' allows those late-bound calls. Each worksheet writer follows the same order: check IsExcelUp,
' activate objWorkbook, check the start cell against MAX_ROWS and MAX_COLS, fall back to a default
' direction, then write one cell per item while stepping down, right, up or left. m_lngRows and
' m_lngCols record the size of the block written. Errors come back as negative return codes, and 1
' means success.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class Excel

    '===============================================================================
    '== CLASS to manage .XLS Files.
    '== This class provides the UI developer with the most common functions/properties
    '== to manage .XLS files programatically
	'== Requires Microsoft Excel v95 or better
	'=============================================================================

#Region "Declarations"
#Region "Local Variables"
        'Declarations of local variables to store cell containing
        'information on active worksheet

#End Region
#End Region

#Region "Functions"
#Region "Public"
    ''' <summary>
    ''' With blnSelectedOnly set, only cb.Text goes to the start cell, and m_lngRows and m_lngCols
    ''' stay 0; otherwise every item is written.
    ''' </summary>
    Function ComboBoxToExcel(ByVal cb As Object, ByVal intRow As Integer, _
      ByVal intCol As Excel.ColType, _
      Optional ByVal intDirection As DirectionType = DirectionType.xloDown, _
      Optional ByVal blnSelectedOnly As Boolean = False) As Short
    '--------------------------------
    'General: Reads selected rows from a combo 
    '         box control into Excel
    'In  : Combo box control reference
    '      Start row/column
    'Out : 1 on success, else error <0       
    'Added: 4.0.2
    '--------------------------------   
        On Error Resume Next

        ' Returns -1 before anything touches the workbook when Excel is not available.
        If IsExcelUp() = False Then Return -1

        ' On Error Resume Next means failures do not throw, so Err.Number must be checked straight
        ' after Activate to report -2.
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        ' Only the start cell is checked against the limits. Cells reached later by stepping are
        ' not checked, and a failed write there sets Err, which ends the loop.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then Return -3
        ' Any direction below 0 or above 3 is replaced by xloDown instead of being rejected.
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        Dim intItem As Integer

        ' The counters describe the block just written. For example, three items written down from
        ' row 2 fill rows 2, 3 and 4, leaving m_lngRows = 3 and m_lngCols = 1.
        m_lngRows = 0                                           'overall count
        m_lngCols = 0                                           'overall count

        If blnSelectedOnly = True Then
            'Read only those selected in the combo box
            objWorksheet.Cells(intRow, intCol).Value = cb.Text
        Else
            'Read all items in the combo box
            For intItem = 0 To cb.Items.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = cb.Items(intItem).ToString
                ' Stops at the first failed write, and Err stays set so the check after the loop
                ' reports it.
                If Err.Number <> 0 Then Exit For

                ' After each write the target cell moves one step. Going right from column 4 with
                ' three items fills columns 4, 5 and 6, and m_lngCols ends at 3.
                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    ' Going up from row 5 with three items fills rows 5, 4 and 3, so the block
                    ' grows upward while m_lngRows still counts 3.
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next
        End If
        ' This function reports a write failure as -5, while the list box and drive list writers
        ' use -4.
        If Err.Number <> 0 Then Return -5
        Return 1

    End Function

    ''' <summary>
    ''' Unlike ComboBoxToExcel, selected-only mode writes every selected item, laid out in the
    ''' chosen direction.
    ''' </summary>
    Function ListBoxToExcel(ByVal lb As Object, ByVal intRow As Integer, _
      ByVal intCol As Excel.ColType, _
      Optional ByVal intDirection As DirectionType = DirectionType.xloDown, _
      Optional ByVal blnSelectedOnly As Boolean = False) As Short
    '--------------------------------
    'General: Reads selected rows from a list 
    '         box control into Excel
    'In  : List box control reference
    '      Start row/column
    'Out : 1 on success, else error <0       
    'Added: 2.5.2
    '     : 4.0.2 (refactored)
    '--------------------------------   
        On Error Resume Next

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then Return -3
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        Dim intItem As Integer

        m_lngRows = 0                                           'overall count
        m_lngCols = 0                                           'overall count

        If blnSelectedOnly = True Then
            ' With no selection the loop does not run, the counters stay 0, and the function
            ' returns 1.
            For intItem = 0 To lb.SelectedItems.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = lb.SelectedItems(intItem).ToString
                If Err.Number <> 0 Then Exit For

                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next

        Else
            ' Writes every item in index order, whatever is selected.
            For intItem = 0 To lb.Items.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = lb.Items(intItem).ToString
                If Err.Number <> 0 Then Exit For

                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next

        End If

        ' Any error left over from the loop, including one that ended it early, becomes -4.
        If Err.Number <> 0 Then Return -4
        Return 1
    End Function

    ''' <summary>
    ''' objArray is ByRef, so the caller's variable receives the newly sized array. Any runtime
    ''' error jumps to Err_Handler and gives -2.
    ''' </summary>
    Function ListBoxToOneDArray(ByVal lb As Object, ByRef objArray As Object, _
      Optional ByVal blnSelectedOnly As Boolean = False) As Short
    '--------------------------------
    'General: Reads lb items or selected lb items 
    '         into passed array
    'Added: 4.0.9
    '--------------------------------   
        On Error GoTo Err_Handler
        Dim intItem As Integer

        ' The function continues only when VarType reports Object for the argument; any other kind
        ' returns -1 with the array untouched.
        If VarType(objArray).ToString <> "Object" Then Return -1

        If blnSelectedOnly = True Then
            ' The upper bound is Count - 1, so an empty selection produces a zero-length array and
            ' the function returns 1.
            ReDim objArray(lb.SelectedItems.Count - 1)
            For intItem = 0 To lb.SelectedItems.Count - 1
                objArray(intItem) = lb.SelectedItems(intItem).ToString
            Next

        Else
            ReDim objArray(lb.Items.Count - 1)
            For intItem = 0 To lb.Items.Count - 1
                objArray(intItem) = lb.Items(intItem).ToString
            Next
        End If

        ' Returns before the label, so success never reaches the -2 path.
        Return 1
Err_Handler:
        Return -2
    End Function

    ''' <summary>
    ''' In selected-only mode the start cell receives dlb.Drive, and m_lngRows and m_lngCols are not
    ''' reset in that branch.
    ''' </summary>
    Function DriveListBoxToExcel(ByVal dlb As Object, ByVal intRow As Integer, _
    ByVal intCol As Excel.ColType, _
    Optional ByVal intDirection As DirectionType = DirectionType.xloDown, _
    Optional ByVal blnSelectedOnly As Boolean = False) As Short
    '--------------------------------
    'General: Reads selected rows from a drive list 
    '         box control into Excel
    'In  : Drive list box control reference
    '      Start row/column
    'Out : 1 on success, else error <0       
    'Added: 2.5.2
    '     : 4.0.2 (refactored)
    '--------------------------------   
        On Error Resume Next

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then Return -3
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        Dim intItem As Integer

        If blnSelectedOnly = True Then
            'Read only selected item in the drive list box
            objWorksheet.Cells(intRow, intCol).Value = dlb.Drive
        Else
            ' The counters are reset only when all items are written.
            m_lngRows = 0                                       'overall count
            m_lngCols = 0                                       'overall count
            'Read all items in the drive list box
            For intItem = 0 To dlb.Items.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = dlb.Items(intItem).ToString
                If Err.Number <> 0 Then Exit For

                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next
        End If

        ' Reports -4 if the loop was cut short or any later step failed.
        If Err.Number <> 0 Then Return -4
        Return 1
    End Function

    ''' <summary>
    ''' Copies every item, with no selected-only option. An empty list gives a zero-length array,
    ''' and any error returns -2.
    ''' </summary>
    Function DriveListBoxToOneDArray(ByVal dlb As Object, ByRef objArray As Object) As Short
    '--------------------------------
    'General: Reads dlb items into passed array
    'Added: 4.0.9
    '--------------------------------   
        On Error GoTo Err_Handler
        Dim intItem As Integer

        ' Uses the same VarType guard as ListBoxToOneDArray: anything other than Object returns
        ' -1.
        If VarType(objArray).ToString <> "Object" Then Return -1

        ' Sizing from dlb.Items.Count makes the array bounds match the loop exactly.
        ReDim objArray(dlb.Items.Count - 1)
        For intItem = 0 To dlb.Items.Count - 1
            objArray(intItem) = dlb.Items(intItem).ToString
        Next
        Return 1
Err_Handler:
        Return -2
    End Function
#End Region
#End Region

End Class
