' Two Excel helpers that work on the class's shared application, workbook and worksheet objects:
' one clears repeated values along a row, the other deletes a worksheet. Each first checks
' IsExcelUp and activates objWorkbook, returning -1 if Excel is not up and -2 if activation fails.
' Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ADODB
Partial Public Class Excel

#Region "Private & Excluded Functions"
    ''' <summary>
    ''' Clears each cell in intStartCol+1..intEndCol whose text equals the last non-blank value seen
    ''' and returns how many it cleared. For example, A,A,B,"",B returns 2: the reference moves from
    ''' A to B, and a blank does not reset it. A start column past the end column clears nothing and
    ''' returns 0.
    ''' </summary>
    Public Function DeleteRowDuplicates(ByVal intStartCol As ColType, ByVal intRow As Integer, ByVal intEndCol As ColType) As Short
        Dim intCount As Integer
        On Error Resume Next
        Dim icntr As Integer
        Dim strFirstColVal As String

        If IsExcelUp() = False Then
            DeleteRowDuplicates = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            DeleteRowDuplicates = -2
            Exit Function
        End If

        ' Column or row outside 1..MAX_COLS or 1..MAX_ROWS returns -3.
        If intStartCol < 1 Or intEndCol < 1 Or intStartCol > MAX_COLS Or intEndCol > MAX_COLS Then
            DeleteRowDuplicates = -3
            Exit Function
        End If

        If intRow < 1 Or intRow > MAX_ROWS Then
            DeleteRowDuplicates = -3
            Exit Function
        End If

        ' From here any runtime error jumps to ErrHandler and returns -4 instead of being skipped.
        On Error GoTo ErrHandler

        strFirstColVal = objWorksheet.Cells(intRow, intStartCol).Value
        For icntr = intStartCol + 1 To intEndCol
            If CStr(objWorksheet.Cells(intRow, icntr).Value) = strFirstColVal Then
                objWorksheet.Cells(intRow, icntr).Value = ""
                intCount = intCount + 1
            Else
                ' Blank cells never become the reference, so duplicates separated by blanks are
                ' still cleared.
                If CStr(objWorksheet.Cells(intRow, icntr).Value) <> "" Then
                    If CStr(objWorksheet.Cells(intRow, icntr).Value) <> strFirstColVal Then
                        strFirstColVal = objWorksheet.Cells(intRow, icntr).Value
                    End If
                End If
            End If

        Next

        DeleteRowDuplicates = intCount
        Exit Function

ErrHandler:
        DeleteRowDuplicates = -4
    End Function

    ''' <summary>
    ''' Returns 1 on success. The workbook is looked up only when objWBook is a non-empty String or
    ''' a positive Integer; otherwise the shared objWorkbook is used. The sheet is taken by name or
    ''' index in the same way.
    ''' </summary>
    Public Function DeleteWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal objWBook As Object = Nothing, Optional ByVal blnConfirmMessage As Boolean = False, Optional ByVal strFormCaption As String = "") As Short
        Dim objWkBook As Object
        Dim objWrkSheet As Object
        Dim blnIsDefSheets As Boolean
        Dim blnIsSheetIndex As Boolean

        On Error Resume Next

        If IsExcelUp() = False Then
            DeleteWorksheet = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            DeleteWorksheet = -2
            Exit Function
        End If

        Select Case VarType(objWBook)
            Case VB.vbString
                blnIsDefSheets = Len(objWBook) > 0
            Case VB.vbInteger
                blnIsDefSheets = objWBook > 0
            Case Else
                blnIsDefSheets = False
        End Select

        ' In this branch the sheet must be given; otherwise Delete fails on an unset object and
        ' the call ends with -3.
        If blnIsDefSheets Then
            objWkBook = objExcel.Workbooks(objWBook)

            Select Case VarType(objWSheet)
                Case VB.vbString
                    blnIsSheetIndex = Len(objWSheet) > 0
                Case VB.vbInteger
                    blnIsSheetIndex = objWSheet > 0
                Case Else
                    blnIsSheetIndex = False
            End Select

            If blnIsSheetIndex Then
                objWrkSheet = objWkBook.Worksheets(objWSheet)
            End If

            ' With confirmation, Excel is brought to the front so its delete prompt can be seen.
            ' Without it, alerts are turned off so Delete runs silently, and they are turned back
            ' on afterwards.
            If blnConfirmMessage = True Then
                VB.AppActivate(objExcel.Caption)
            Else
                objExcel.DisplayAlerts = False
            End If

            objWrkSheet.Delete()

            ' Returns focus to the calling form when its caption is supplied.
            If blnConfirmMessage = True Then
                If VB.Len(strFormCaption) Then
                    VB.AppActivate(strFormCaption)
                End If
            Else
                objExcel.DisplayAlerts = True
            End If
        Else
            Select Case VarType(objWSheet)
                Case VB.vbString
                    blnIsSheetIndex = Len(objWSheet) > 0
                Case VB.vbInteger
                    blnIsSheetIndex = objWSheet > 0
                Case Else
                    blnIsSheetIndex = False
            End Select

            If blnIsSheetIndex Then
                objWrkSheet = objWorkbook.Worksheets(objWSheet)
            Else
                objWrkSheet = objWorkbook.ActiveSheet
            End If

            If blnConfirmMessage = True Then
                VB.AppActivate(objExcel.Caption)
            Else
                objExcel.DisplayAlerts = False
            End If

            objWrkSheet.Delete()

            If blnConfirmMessage = True Then
                If VB.Len(strFormCaption) Then
                    VB.AppActivate(strFormCaption)
                End If
            Else
                objExcel.DisplayAlerts = True
            End If

            ' Repoints the shared objWorksheet, which may have referred to the sheet just deleted.
            objWorksheet = objWorkbook.ActiveSheet
        End If

        ' Resume Next is still active, so any error in the steps above shows up here as -3.
        If Err.Number Then
            DeleteWorksheet = -3
            Exit Function
        End If

        DeleteWorksheet = 1
    End Function

#End Region

End Class
