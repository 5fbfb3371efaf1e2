Option Compare Text

Imports ADODB
Imports System.Data.OleDb

Partial Public Class Excel

    'Sorts the worksheets in the workbook, based on worksheet names.
    '-Returns: 1 (on success), -1 (Microsoft Excel is not active), 
    '-2 (Workbook activation failed), -3 (Excel could not sort the sheets).
    Public Function SortWorksheets( _
                    Optional ByVal intSortOrder As SortOrderType = SortOrderType.xloAscending _
                    ) As Short

        On Error Resume Next

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2
                            
        ' Any value other than 0 or 1 falls back to ascending.
        If intSortOrder < 0 Or intSortOrder > 1 Then intSortOrder = SortOrderType.xloAscending
        
        On Error GoTo Err_SortWorksheets

        Dim intSheetCount, intLoopSheets As Integer
        intSheetCount = objWorkbook.Sheets.Count

        ' Index 0 is unused so slots match the 1-based Sheets indexes.
        Dim strSheets(intSheetCount + 1) As String
        For intLoopSheets = 0 To intSheetCount - 1
            strSheets(intLoopSheets + 1) = objWorkbook.Sheets(intLoopSheets + 1).Name
        Next

        Dim shtTmp
        ' Names are read before this add, so the temporary sheet is never sorted.
        shtTmp = objWorkbook.Worksheets.Add()
        ' Text format keeps names such as "001" as they are written.
        shtTmp.Columns(1).NumberFormat = "@"

        For intLoopSheets = 0 To intSheetCount - 1
            shtTmp.Cells(intLoopSheets + 1, 1).Value = strSheets(intLoopSheets + 1)
        Next

        ' Maps order 0/1 to Excel's sort codes 1 (ascending) and 2 (descending).
        shtTmp.Columns(1).Sort(Key1:=shtTmp.Columns(1), Order1:=intSortOrder + 1)

        For intLoopSheets = 0 To intSheetCount - 1
            strSheets(intLoopSheets + 1) = shtTmp.Cells(intLoopSheets + 1, 1).Value
        Next

        ' Suppresses Excel's delete confirmation prompt.
        objExcel.DisplayAlerts = False
        shtTmp.Delete()
        objExcel.DisplayAlerts = True

        ' Moving each name, in sorted order, to the end yields the sorted order. For example,
        ' C,A,B becomes C,B,A, then C,A,B, then A,B,C. Sheets(intSheetCount) is the last sheet
        ' once the temporary sheet is gone.
        For intLoopSheets = 0 To intSheetCount - 1
            objWorkbook.Sheets(strSheets(intLoopSheets + 1)).Move( _
                          After:=objWorkbook.Sheets(intSheetCount) _
                        )
        Next

        objWorksheet.Activate()

        Return 1

Err_SortWorksheets:
        Return -3

    End Function


    ' Swap two cell ranges.
    '-Returns: 1 (success), -1 (Excel is not active), -2 (Workbook activation failed),
    ' -3 (Could not assign the source and destination ranges), -4 (The source and destination ranges are not the same size), 
    ' -5 (The source and destination ranges overlap), -6 (Source and destination ranges could not be swapped).
    Public Function SwapRanges( _
                        ByVal strRange1 As String, _
                        ByVal strRange2 As String _
                    ) As Short
        ' Initialize.
        Dim rngRange1, rngRange2 As Object
        Dim strTempSheet As String

        On Error Resume Next

        If IsExcelUp() = False Then Return -1

        ' Activate workbook.
        objWorkbook.Activate()
        If Err.Number Then Return -2

        ' Instantiate the ranges to swap.
        rngRange1 = objWorksheet.Range(strRange1)
        rngRange2 = objWorksheet.Range(strRange2)
        If Err.Number Then Return -3

        ' Validate ranges.
        On Error GoTo Err_SwapRanges

        If rngRange1.Rows.Count <> rngRange2.Rows.Count OrElse _
            rngRange1.Columns.Count <> rngRange2.Columns.Count Then Return -4

        ' Overlap is only checked when both ranges are on the same sheet of the same workbook.
        If rngRange1.Parent.Name = rngRange2.Parent.Name Then
            If rngRange1.Parent.Parent.Name = rngRange2.Parent.Parent.Name Then
                If objExcel.Intersect(rngRange1, rngRange2) Is Nothing = False Then Return -5
            End If
        End If

        ' Get the name of the active worksheet.
        strTempSheet = ActiveWorksheetName()

        ' Add temporary worksheet.
        AddWorksheet("_TMP_SHT", InsertType.xloEnd, Nothing)
        ' Returns to the sheet that was active before the temporary sheet was added.
        ActivateWorksheet(strTempSheet, False)
        HideWorksheet("_TMP_SHT", False)

        ' Swap the ranges.
        objWorksheet.range(strRange1).Cut( _
                        Destination:=objWorkbook.Sheets("_TMP_SHT").range(strRange1) _
                    )
        ' Range 1 has been emptied into the temporary sheet, so range 2 can move into it.
        objWorksheet.range(strRange2).Cut( _
                        Destination:=objWorksheet.range(strRange1) _
                    )
        objWorkbook.Sheets("_TMP_SHT").range(strRange1).Cut( _
                        Destination:=objWorksheet.range(strRange2) _
                    )

        ' Remove the temporary worksheet.
        DeleteWorksheet("_TMP_SHT", Nothing, False, "")

        Return 1

Err_SwapRanges:
        Return -6

    End Function

End Class
