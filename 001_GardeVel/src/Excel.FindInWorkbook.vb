Option Compare Text

Partial Public Class Excel

#Region "Find"
    ''' <summary>
    ''' Find and Select first occurrence of strTextToFind in Workbook
    ''' </summary>
    ''' <param name="strTextToFind">String to find</param>
    ''' <param name="blnCaseSensitive">Value indicating if search is CaseSensitive</param>
    ''' <param name="intCellData">Looking in Values, Notes, Formula, Comments</param>
    ''' <param name="intCellPart">Pattern is All or Part of cell</param>
    ''' <param name="strCell">Output: "Worksheet!Cell" found</param>
    ''' <returns>1=found;-3=not-found;-2=failed workbook-activate;-1=failed excel-activate;-4=generic error</returns>
    Public Function FindInWorkbook(ByVal strTextToFind As String, _
                         Optional ByVal blnCaseSensitive As Boolean = False, _
                         Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                         Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                         Optional ByRef strCell As String = "") As Short
        Dim found As Integer
        ' Errors are suppressed here so Err.Number can be tested right after Activate.
        On Error Resume Next
        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2

        ' From here on, any COM failure jumps to err_handler and returns -4.
        On Error GoTo err_handler
        Dim objSheet As Object = Nothing
        For Each objSheet In objWorkbook.Sheets
            ' The search covers only each sheet's UsedRange. MatchCase, not Option Compare Text,
            ' decides case sensitivity.
            objRange = objSheet.UsedRange.Find(strTextToFind, _
                                               MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)
            If Not objRange Is Nothing Then
                Dim strAddress As String = objRange.Address
                ' StrComp returns 0 when the names are equal, so this branch runs only when the
                ' match is on a sheet other than objWorksheet. objWorksheet must already be set,
                ' or reading its Name raises and the function returns -4.
                If StrComp(objWorksheet.Name, objSheet.Name, CompareMethod.Text) Then
                    objWorksheet = objSheet
                    objWorksheet.Activate()
                End If
                ' Selecting a cell requires its sheet to be active, which is why the sheet is
                ' activated first.
                objWorksheet.range(strAddress).Select()
                strCell = objSheet.Name & "!" & strAddress
                found = 1
                ' Only the first match is kept, taking sheets in workbook order.
                Exit For
            End If
        Next
        objRange = Nothing
        objSheet = Nothing
        If found Then Return 1
        Return -3

err_handler:
        objRange = Nothing
        objSheet = Nothing
        Return -4
    End Function
    ''' <summary>
    ''' Find and Delete every occurrence of strTextToFind in Workbook
    ''' </summary>
    ''' <param name="strTextToFind">String to find</param>
    ''' <param name="blnCaseSensitive">Value indicating if search is CaseSensitive</param>
    ''' <param name="intCellData">Looking in Values, Notes, Formula, Comments</param>
    ''' <param name="intCellPart">Pattern is All or Part of cell</param>
    ''' <param name="blnClearFormulas">Select to clear formulas</param>
    ''' <param name="blnClearFormats">Select to clear formatting</param>
    ''' <param name="blnClearComments">Select to clear comments</param>
    ''' <param name="blnClearNotes">Select to clear notes</param>
    ''' <returns>number of occurrencies found; -3=not-found;-2=failed workbook-activate;-1=failed excel-activate;-4=generic error</returns>
    Public Function FindInWorkbookAndDelete(ByVal strTextToFind As String, _
                         Optional ByVal blnCaseSensitive As Boolean = False, _
                         Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                         Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                         Optional ByVal blnClearFormulas As Boolean = True, _
                         Optional ByVal blnClearFormats As Boolean = True, _
                         Optional ByVal blnClearComments As Boolean = True, _
                         Optional ByVal blnClearNotes As Boolean = True) As Integer
        On Error Resume Next
        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2

        On Error GoTo err_handler
        Dim iCount As Integer = 0
        Dim objSheet As Object = Nothing
        Dim strAddress As String
        Dim strFirstAddress As String
        For Each objSheet In objWorkbook.Sheets
            objRange = objSheet.UsedRange.Find(strTextToFind, _
                                               MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)
            If Not objRange Is Nothing Then
                strAddress = objRange.Address
                strFirstAddress = strAddress
                ' ClearContents removes both constant values and formulas from the cell.
                If blnClearFormulas Then objSheet.range(strAddress).ClearContents()
                If blnClearFormats Then objSheet.range(strAddress).ClearFormats()
                If blnClearComments Then objSheet.range(strAddress).ClearComments()
                If blnClearNotes Then objSheet.range(strAddress).ClearNotes()
                iCount += 1
                Do
                    objRange = objSheet.UsedRange.FindNext(objRange)
                    If objRange Is Nothing Then Exit Do
                    strAddress = objRange.Address
                    ' FindNext wraps around the used range, so returning to the first address
                    ' means every match on this sheet has been handled.
                    If strAddress = strFirstAddress Then Exit Do
                    If blnClearFormulas Then objSheet.range(strAddress).ClearContents()
                    If blnClearFormats Then objSheet.range(strAddress).ClearFormats()
                    If blnClearComments Then objSheet.range(strAddress).ClearComments()
                    If blnClearNotes Then objSheet.range(strAddress).ClearNotes()
                    iCount += 1
                Loop
            End If
        Next
        objSheet = Nothing
        ' A zero count is reported as -3, so callers never receive 0.
        If iCount Then Return iCount
        Return -3

err_handler:
        objSheet = Nothing
        Return -4
    End Function
    ''' <summary>
    ''' Find and Select every occurrence of strTextToFind in Workbook; collect all matching celss on array
    ''' </summary>
    ''' <param name="strTextToFind">String to find</param>
    ''' <param name="objCells">Output: array containing "Worksheet!Cell" found</param>
    ''' <param name="blnCaseSensitive">Value indicating if search is CaseSensitive</param>
    ''' <param name="intPattern">Highlight pattern</param>
    ''' <param name="intCellData">Looking in Values, Notes, Formula, Comments</param>
    ''' <param name="intCellPart">Pattern is All or Part of cell</param>
    ''' <returns>number of occurrencies found; -3=not-found;-2=failed workbook-activate;-1=failed excel-activate;-4=generic error</returns>
    Public Function FindInWorkbookAndHighlight(ByVal strTextToFind As String, _
                         ByRef objCells As Object, _
                         Optional ByVal blnCaseSensitive As Boolean = False, _
                         Optional ByVal intPattern As PatternType = PatternType.xloPatternGray50, _
                         Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                         Optional ByVal intCellPart As CellPartType = CellPartType.xloPart) As Integer
        On Error Resume Next
        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2

        ' Only an unset or object argument ("Object", 9) or an object array (8201 = 8192 array
        ' flag + 9) is accepted. Anything else returns -3, the same code as not-found.
        If VarType(objCells).ToString = "Object" Or VarType(objCells).ToString = "8201" Then
        Else
            Return -3
        End If

        On Error GoTo err_handler
        ' blnClearCache is always True here, so every match address is stored.
        Dim blnClearCache As Boolean = True
        Dim iCount As Integer = 0
        Dim objSheet As Object = Nothing
        Dim strAddress As String
        For Each objSheet In objWorkbook.Sheets
            objRange = objSheet.UsedRange.Find(strTextToFind, _
                                               MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)
            If Not objRange Is Nothing Then
                strAddress = objRange.Address
                If blnClearCache Then
                    ' The array grows by one slot per match, so its upper bound is always iCount.
                    ' For example, three matches fill indices 0 to 2.
                    ReDim Preserve objCells(iCount)
                    objCells(iCount) = objSheet.Name & "!" & strAddress
                End If
                iCount += 1
                Do
                    ' Shading happens before moving on, so the first match is shaded and the
                    ' wrapped-around match is not shaded twice.
                    objRange.Interior.Pattern = intPattern
                    objRange = objSheet.UsedRange.FindNext(objRange)
                    ' FindNext wraps back to the sheet's first match. strAddress still holds that
                    ' first address because it is not updated in the loop, so seeing it again ends
                    ' the sheet.
                    If objRange Is Nothing Or strAddress = objRange.Address Then
                        objRange = Nothing
                        Exit Do
                    End If
                    If blnClearCache Then
                        ReDim Preserve objCells(iCount)
                        objCells(iCount) = objSheet.Name & "!" & objRange.Address
                    End If
                    iCount += 1
                Loop
            End If
        Next
        objRange = Nothing
        objSheet = Nothing
        If iCount Then Return iCount
        Return -3

err_handler:
        objRange = Nothing
        objSheet = Nothing
        Return -4
    End Function
#End Region

End Class
