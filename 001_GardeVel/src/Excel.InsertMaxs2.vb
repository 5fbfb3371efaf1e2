Option Compare Text
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Public Class Excel
    Public Function InsertMaxs2(ByVal intStartRow As Integer, ByVal intGroupCol As ColType, ByVal intMaxCol As ColType, ByVal intOffset As Integer, Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal blnUseFormula As Boolean = False, Optional ByRef objCells As Object = Nothing) As Short
        ' Purpose: Inserts in srow any text branch an additional row with
        ' the biggest value for intMaxCol
        ' If objCells is requested then the address of each cell set
        ' is stored there, one address per element
        ' Parameters: intStart - first row to check should contain names of groups
        'intGroupCol - col which groups texts should be checked for max values
        ' intMaxCol - col that contains values to be checked to get max per group
        ' intOffset - offset from intMaxCol to store the result of the insert
        ' intOffset = 0 will replace the value in col intMaxCol with the larger value
        ' if blnIncludeTotal then it also checks intMaxCol for largest value in all data
        ' and adds a row at the end with this value
        ' blnUseFormula
        ' if TRUE then the Max of ranges will be used otherwise values stored on vars
        ' objCells grows by one element as each value is set
        ' InsertMaxs2 = 1 on success,
        ' -1 when Excel not even running at all
        ' -2 if this sheet is not active
        ' -3 if bad parameters passed
        ' -4 if fails in calling Excel external functions

        On Error Resume Next

        Dim blnCells As Boolean
        Dim sngCurrentMax As Double
        Dim sngTotalMax As Double
        Dim intCellsCol As Integer
        Dim intRow As Integer
        Dim strLastTitle As String
        Dim strCurrentTitle As String
        Dim strMaxAddress As String
        Dim strTotalMaxAddress As String

        Dim strCurrentMaxAddress As String

        ' first check connection to Excel
        If IsExcelUp() = False Then
            InsertMaxs2 = -1
            Exit Function
        End If
        ' we'll be inserting rows and setting values so object has to be active
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            InsertMaxs2 = -2
            Exit Function
        End If
        ' check params passed
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertMaxs2 = -3
            Exit Function
        End If
        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            InsertMaxs2 = -3
            Exit Function
        End If
        If intMaxCol < 1 Or intMaxCol > MAX_COLS Then
            InsertMaxs2 = -3
            Exit Function
        End If

        ' With offset 0 the result replaces a value inside its own group range, where a formula
        ' would refer to itself, so the value is written instead.
        If intOffset = 0 Then blnUseFormula = False
        ' from here call Excel but prepare to respond on error
        On Error GoTo Err_Renamed

        ' check to see if objCells need to be returned
        If VarType(objCells).ToString() = "Object" Then
            blnCells = True
        End If

        ' load first col values vars
        sngCurrentMax = objWorksheet.Cells(intStartRow, intMaxCol).Value
        If blnIncludeTotal = True Then
            ' The overall maximum starts from the first data row, like the first group's maximum.
            sngTotalMax = sngCurrentMax
        End If

        strLastTitle = objWorksheet.Cells(intStartRow, intGroupCol).Text

        ' get ranges in case using formulae
        strMaxAddress = GetRange(intStartRow, intMaxCol, 0, 0)
        strTotalMaxAddress = GetRange(intStartRow, intMaxCol, 0, 0)

        ' now go thru the first rows one by one and then insert rows when needed
        For intRow = intStartRow + 1 To MAX_ROWS
            ' The first row whose group text is blank ends the data, and the open group's maximum
            ' goes on the row above it.
            If objWorksheet.Cells(intRow, intGroupCol).Text = "" Then
                ' from here we are not interested in any other text value in group col
                ' check to see if max going to be the current one or the last one
                If blnUseFormula Then
                    strCurrentMaxAddress = GetRange(intRow - 1, intMaxCol, 0, 0)
                    ' Keeps the last group's closing address so the overall MAX formula written
                    ' after the loop can end on the last data row.
                    strCurrentTitle = strCurrentMaxAddress
                    objWorksheet.Cells(intRow - 1, intMaxCol + intOffset).Value = "=MAX(" & strMaxAddress & ":" & strCurrentMaxAddress & ")"
                Else
                    ' Stores a fixed number, so later edits to the column do not update it, unlike
                    ' the formula form.
                    objWorksheet.Cells(intRow - 1, intMaxCol + intOffset).Value = sngCurrentMax
                End If
                ' update cells object with the new inserted row if needed
                If blnCells = True Then
                    ' Grows the array by one slot per written cell, starting at index 0.
                    ReDim Preserve objCells(intCellsCol)
                    objCells(intCellsCol) = GetRange(intRow - 1, intMaxCol + intOffset, 0, 0)
                    intCellsCol = intCellsCol + 1
                End If
                ' and finish loop
                Exit For
            End If

            ' We have to insert a total row with the biggest value
            ' just in case we reach an empty row
            If objWorksheet.Cells(intRow, intGroupCol).Text <> strLastTitle Then
                strLastTitle = objWorksheet.Cells(intRow, intGroupCol).Text
                If blnUseFormula Then
                    ' insert text of current max address
                    strCurrentMaxAddress = GetRange(intRow - 1, intMaxCol, 0, 0)
                    ' Written on the group's last row, covering the group's first to last row.
                    ' Rows 2 to 4 give a MAX over those three cells, placed in row 4.
                    objWorksheet.Cells(intRow - 1, intMaxCol + intOffset).Value = "=MAX(" & strMaxAddress & ":" & strCurrentMaxAddress & ")"
                    ' and default the address for next group
                    strMaxAddress = GetRange(intRow, intMaxCol, 0, 0)
                Else
                    objWorksheet.Cells(intRow - 1, intMaxCol + intOffset).Value = sngCurrentMax
                End If
                ' update cells object with the new inserted row
                If blnCells = True Then
                    ReDim Preserve objCells(intCellsCol)
                    objCells(intCellsCol) = GetRange(intRow - 1, intMaxCol + intOffset, 0, 0)
                    intCellsCol = intCellsCol + 1
                End If
                ' default curent max for this group
                sngCurrentMax = objWorksheet.Cells(intRow, intMaxCol).Value
            End If
            ' Same title compare and also insert title if needed
            If objWorksheet.Cells(intRow, intMaxCol).Value > sngCurrentMax Then
                sngCurrentMax = objWorksheet.Cells(intRow, intMaxCol).Value
            End If
            ' if there must be a max between all data this is the place to check
            If blnIncludeTotal = True Then
                If objWorksheet.Cells(intRow, intMaxCol).Value > sngTotalMax Then
                    sngTotalMax = objWorksheet.Cells(intRow, intMaxCol).Value
                End If
            End If
        Next
        ' last values if checking for max in total data
        If blnIncludeTotal = True Then
            If blnUseFormula Then
                ' intRow is the first blank row here, so the overall maximum lands just below the
                ' data, spanning from intStartRow to the last data row.
                objWorksheet.Cells(intRow, intMaxCol + intOffset).Value = "=MAX(" & strTotalMaxAddress & ":" & strCurrentTitle & ")"
            Else
                objWorksheet.Cells(intRow, intMaxCol + intOffset).Value = sngTotalMax
            End If
            ' update cells object if needed
            If blnCells = True Then
                ReDim Preserve objCells(intCellsCol)
                objCells(intCellsCol) = GetRange(intRow, intMaxCol + intOffset, 0, 0)
            End If
        End If

        InsertMaxs2 = 1
        Exit Function

Err_Renamed:
        InsertMaxs2 = -4
    End Function
End Class
