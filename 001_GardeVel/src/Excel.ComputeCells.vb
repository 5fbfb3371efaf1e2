Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Math
Imports ADODB

Partial Public Class Excel

#Region " Class Level Declarations "

#End Region

    Public Function ComputeCells(ByVal intStartRow As Integer, _
            ByVal intStartCol As ColType, _
            ByVal intEndRow As Integer, _
            ByVal intEndCol As ColType, _
            ByVal intCompute As ComputeType, _
            Optional ByVal dblNumber As Object = 0, _
            Optional ByVal blnStopAtEmptyRow As Boolean = False, _
            Optional ByVal blnIgnoreEmptyRow As Boolean = False, _
            Optional ByVal intFunction As FunctionType = FunctionType.xloABS) As Short
                    
                    
        ' DESCRIPTION:      Performs computations on cell values based on
        '                   criteria
        '
        ' PARAMETERS:
        '   INTEGER intStartRow - Row # of where to start processing
        '   INTEGER intStartCol - Column # of where to start processing
        '   INTEGER intEndRow - Row # of where processing stops
        '   INTEGER intEndCol - Column # of where processing stops
        '   INTEGER intCompute - Computation to insert. Can be:
        '       xloAdd - Add dblNumber to the value in the cell
        '       xloSubtract - Subtract dblNumber from cell value
        '       xloMultiply - Multiply cell value by dblNumber
        '       xloDivide - Divide cell value by dblNumber
        '       xloExponent - Exponentiate cell value by dblNumber
        '       xloRound - Round cell value using dblNumber as the number of digits to the right of the decimal point, just as the Round worksheet function does.
        '       xloRunFunction - Run function intFunction on value of cell
        '       xloCustom - Build a formula from dblNumber, replacing ? with the cell value
        '   BOOLEAN blnStopAtEmptyRow - Stops processing at the first empty row encountered. Default = FALSE
        '   BOOLEAN blnIgnoreEmptyRow - Skips empty rows. Default = FALSE
        ' RETURNS:
        '   SHORT - 1 if successful, otherwise one of following on error:
        '       -1 - Excel not open. Could not be opened.
        '       -2 - Could not bring Excel to the foreground
        '       -3 - Invalid row and/or column parameter(s)
        '       -4 - Invalid intCompute or intFunction parameter(s)
        '       -5 - Error occurred during processing
        '
        ' NOTES:
        '   Must use ColType object to specify which column
        Dim blnEmptyRow As Boolean
        Dim intCol As Integer
        Dim strTemp As String
        Dim intRow As Integer

        ' Errors are suppressed so that a failed Activate can be caught through Err.Number and
        ' reported as -2.
        On Error Resume Next
        If IsExcelUp = False Then ComputeCells = -1 : Exit Function

        objWorkbook.Activate()
        If Err.Number Then
            ComputeCells = -2 : Exit Function
        End If

        ' Check parameters
        If intStartRow < 1 Or intStartCol < 1 Or _
                intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            ComputeCells = -3
            Exit Function
        End If
        ' This range check treats every value between the enum bounds as valid, so it depends on
        ' the enums staying contiguous.
        If intCompute < ComputeType.xlNone Or _
                intCompute > ComputeType.xloCustom Or _
                (intFunction < FunctionType.xloNONE Or _
                intFunction > FunctionType.xloTRUE) Then
            ComputeCells = -4 : Exit Function
        End If

        ' From here any failure jumps to ErrorHandler and returns -5. Cells written before the
        ' failure are not undone here.
        On Error GoTo ErrorHandler
        ' If intEndRow is below intStartRow, no rows are processed and the function returns 1.
        For intRow = intStartRow To intEndRow  'Loop thru all rows
            blnEmptyRow = True         ' Assume these are empty rows
            For intCol = intStartCol To intEndCol
                ' A row counts as non-empty when any cell in the column range has non-blank text
                ' after trimming. A nonzero Len is treated as True.
                If Len(Trim(objWorksheet.Cells(intRow, intCol).Value)) Then
                    blnEmptyRow = False
                    Exit For
                End If
            Next intCol

            ' Stop takes precedence when both flags are set. Rows already processed keep their new
            ' values and the result is still 1.
            If blnStopAtEmptyRow And blnEmptyRow Then
                ComputeCells = 1 : Exit Function
            ElseIf blnIgnoreEmptyRow And blnEmptyRow Then
                ' do nothing
            Else
                For intCol = intStartCol To intEndCol
                    Select Case intCompute
                        Case ComputeType.xloAdd     ' Add a value
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objWorksheet.Cells(intRow, intCol).Value + dblNumber
                        Case ComputeType.xloSubtract    ' Subtract a value
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objWorksheet.Cells(intRow, intCol).Value - dblNumber
                        Case ComputeType.xloMultiply    ' Multiply value by...
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objWorksheet.Cells(intRow, intCol).Value * dblNumber
                        Case ComputeType.xloDivide      ' Divide value by...
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objWorksheet.Cells(intRow, intCol).Value / dblNumber
                        Case ComputeType.xloExponent    ' Raise value to a power of...
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objWorksheet.Cells(intRow, intCol).Value ^ dblNumber
                        Case ComputeType.xloRound       ' Rounds value to accuracy...
                            ' WorksheetFunction.Round rounds halves away from zero, so 2.5 with 0
                            ' digits gives 3, where Math.Round would give 2.
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objExcel.WorksheetFunction.Round( _
                                        objWorksheet.Cells(intRow, intCol).Value, dblNumber)
                        Case ComputeType.xloRunFunction    ' Run a predefined function
                            objWorksheet.Cells(intRow, intCol).Value = _
                                RunFunction(objWorksheet.Cells(intRow, intCol).Value, _
                                    intFunction, dblNumber)
                        Case ComputeType.xloCustom
                            strTemp = "=" & dblNumber
                            strTemp = Replace(strTemp, "?", objWorksheet.Cells(intRow, intCol).Value)
                            ' FormulaLocal reads the formula in the user's regional syntax, such
                            ' as the local decimal separator.
                            objWorksheet.Cells(intRow, intCol).FormulaLocal = strTemp
                            objWorksheet.Cells(intRow, intCol).Value = _
                                objExcel.Substitute(objWorksheet.Cells(intRow, intCol).Value, "=", "", 1)
                    End Select 'intCompute
                Next intCol
            End If
        Next intRow
        
        ComputeCells = 1
        Exit Function
        
ErrorHandler:
        ComputeCells = -5
    End Function
End Class
