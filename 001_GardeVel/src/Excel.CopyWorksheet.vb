' Splits delimited cell text into columns, clears the cells in a range that match a search, and
' copies worksheets, all through a late-bound Excel session held in the class's shared fields
' objExcel, objWorkbook, objWorksheet and objRange. Each method first checks IsExcelUp and
' activates objWorkbook, returning -1 or -2 when either fails, and otherwise returns 1 (or a
' count) on success and another negative code on failure. ExpandCellData reads a column through
' ExcelToOneDArray and writes a grid back through TwoDArrayToExcel. FindInRangeAndDelete leaves
' objRange on its last Find result, and CopyWorksheet repoints objWorksheet at the new copy, so
' later calls act on that sheet. Option Compare Text makes string = comparisons case-insensitive,
' including the address check in the Find loop.
Option Compare Text
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class Excel
#Region "Objects used to access Excel"
#End Region

    ''' <summary>
    ''' Reads intItems cells downward from intRow and intCol, splits each on strDelimiter and writes
    ''' the pieces back starting at that same cell. Returns 1 on success and -3 for any failure
    ''' after the shared Excel and workbook checks.
    ''' </summary>
    Public Function ExpandCellData(ByVal intRow As Integer, ByVal intCol As ColType, ByVal intItems As Integer, Optional ByVal strDelimiter As String = ",", Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIgnoreEmptyCell As Boolean = False, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal) As Short
        On Error Resume Next

        If IsExcelUp() = False Then
            ExpandCellData = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            ExpandCellData = -2
            Exit Function
        End If

        ' Display values outside 0 and 1 fall back to normal instead of failing the call.
        If intDisplay < 0 Or intDisplay > 1 Then intDisplay = DisplayType.xloNormal

        ' Each Case exits before ReturnOne, so that label is reached only through a runtime error,
        ' which yields -3.
        On Error GoTo ReturnOne

        Dim sBuff As Object
        Dim intResult As Short

        intResult = ExcelToOneDArray(sBuff, intRow, intCol, intItems, DirectionType.xloDown, blnStopAtEmptyCell, blnIgnoreEmptyCell, False)

        Select Case intResult
            Case 1
                Dim i As Integer, x As Integer
                Dim sArr As Object
                ' The column count comes from the first cell only: "a,b,c" has two delimiters, so
                ' intCount is 2 and every row gets indices 0 to 2. A later row with fewer pieces
                ' makes sArr(x) go out of range and the call returns -3, while pieces past the
                ' third are dropped.
                Dim intCount As Integer = CountChars(sBuff(0), strDelimiter)

                ' VB array bounds are inclusive, so this holds UBound(sBuff)+1 rows by intCount+1
                ' columns.
                Dim sBuff2(UBound(sBuff), intCount)

                For i = 0 To UBound(sBuff)
                    sArr = Split(sBuff(i), strDelimiter)
                    For x = 0 To intCount
                        sBuff2(i, x) = sArr(x)
                    Next
                Next

                ' Writing at the source row and column puts piece 0 over the original text and the
                ' other pieces into the columns to its right.
                If TwoDArrayToExcel(sBuff2, intRow, intCol, intDisplay, False) = 1 Then
                    ExpandCellData = 1
                    Exit Function
                Else
                    ExpandCellData = -3
                    Exit Function
                End If

            Case Else
                ExpandCellData = -3
                Exit Function

        End Select

ReturnOne:
        ExpandCellData = -3

    End Function

    ''' <summary>
    ''' Returns the number of cells cleared, -3 when nothing matches, and -4 when a runtime error
    ''' occurs during the search or clearing. The search always runs on objWorksheet.
    ''' </summary>
    Public Function FindInRangeAndDelete(ByVal strRange As String, ByVal strTextToFind As String, Optional ByVal blnCaseSensitive As Boolean = False, Optional ByVal intCellData As CellDataType = CellDataType.xloValues, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, Optional ByVal blnClearFormulas As Boolean = True, Optional ByVal blnClearFormats As Boolean = True, Optional ByVal blnClearComments As Boolean = True, Optional ByVal blnClearNotes As Boolean = True) As Integer
        On Error Resume Next

        If IsExcelUp() = False Then
            FindInRangeAndDelete = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            FindInRangeAndDelete = -2
            Exit Function
        End If

        On Error GoTo ReturnTwo

        Dim i As Integer = 0
        Dim strAdd As String
        Dim strFirstAdd As String
        Dim oFound As Object
        oFound = objWorksheet.range(strRange)
        ' The CellDataType and CellPartType values are passed straight to Find as its LookIn and
        ' LookAt arguments.
        objRange = oFound.Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

        If Not objRange Is Nothing Then
            strAdd = objRange.Address
            strFirstAdd = strAdd

            ' ClearContents is controlled by blnClearFormulas and removes values as well as
            ' formulas.
            If blnClearFormulas Then objWorksheet.range(strAdd).ClearContents()
            If blnClearFormats Then objWorksheet.range(strAdd).ClearFormats()
            If blnClearComments Then objWorksheet.range(strAdd).ClearComments()
            If blnClearNotes Then objWorksheet.range(strAdd).ClearNotes()

            i += 1
            Do
                ' FindNext wraps around to the start of the range, so the loop ends when it comes
                ' back to the first address found, or when nothing is returned.
                objRange = oFound.FindNext(objRange)

                If objRange Is Nothing Then Exit Do
                If objRange.Address = strFirstAdd Then Exit Do

                strAdd = objRange.Address

                If blnClearFormulas Then objWorksheet.range(strAdd).ClearContents()
                If blnClearFormats Then objWorksheet.range(strAdd).ClearFormats()
                If blnClearComments Then objWorksheet.range(strAdd).ClearComments()
                If blnClearNotes Then objWorksheet.range(strAdd).ClearNotes()

                i += 1
            Loop
        Else
            FindInRangeAndDelete = -3
            Exit Function
        End If

' Reached by falling out of the loop: i counts the first match plus each further one, so three
' matching cells return 3.
ReturnOne:
        oFound = Nothing

        FindInRangeAndDelete = i
        Exit Function

ReturnTwo:
        FindInRangeAndDelete = -4

    End Function

    'Complete code for copying a worksheet.
    Public Function CopyWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal intInsert As InsertType = InsertType.xloBefore, Optional ByVal strWorksheet As String = "", Optional ByVal objWBook As Object = Nothing) As Short
        ' Every step runs under Resume Next, so a failed lookup, copy or rename does not stop the
        ' method. The accumulated Err.Number is checked once at the end and returns -3.
        On Error Resume Next

        If IsExcelUp() = False Then
            CopyWorksheet = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            CopyWorksheet = -2
            Exit Function
        End If

        Dim blnWBook As Boolean
        Dim blnWSheet As Boolean

        ' Only a non-empty String or a positive Integer counts as a workbook identifier. Nothing,
        ' other numeric types and anything else leave blnWBook False, and the class's own workbook
        ' is used.
        Select Case VarType(objWBook)
            Case VariantType.String
                If Len(objWBook) > 0 Then
                    blnWBook = True
                Else
                    blnWBook = False
                End If
            Case VariantType.Integer
                If objWBook > 0 Then
                    blnWBook = True
                Else
                    blnWBook = False
                End If
            Case VariantType.Single, VariantType.Currency, VariantType.Date
                blnWBook = False
            Case Else
                blnWBook = False
        End Select

        Dim obWBook As Object
        Dim obWSheet As Object

        If blnWBook = True Then
            ' obWBook only decides where xloEnd places the copy; the sheet to copy is still looked
            ' up in objWorkbook below.
            obWBook = objExcel.Workbooks(objWBook)

            ' The same rule applies to the sheet: a non-empty name or a positive index selects a
            ' worksheet, and anything else copies the active sheet.
            Select Case VarType(objWSheet)
                Case VariantType.String
                    If Len(objWSheet) > 0 Then
                        blnWSheet = True
                    Else
                        blnWSheet = False
                    End If
                Case VariantType.Integer
                    If objWSheet > 0 Then
                        blnWSheet = True
                    Else
                        blnWSheet = False
                    End If
                Case VariantType.Single, VariantType.Currency, VariantType.Date
                    blnWSheet = False
                Case Else
                    blnWSheet = False
            End Select

            If blnWSheet = True Then
                obWSheet = objWorkbook.Worksheets(objWSheet)
            Else
                obWSheet = objWorkbook.ActiveSheet
            End If

            Select Case intInsert
                Case InsertType.xloBefore
                    obWSheet.Copy(Before:=obWSheet)
                Case InsertType.xloAfter
                    obWSheet.Copy(After:=obWSheet)
                Case InsertType.xloEnd
                    ' Copying after the last sheet of another workbook puts the copy into that
                    ' workbook.
                    obWSheet.Copy(After:=obWBook.Worksheets(obWBook.Worksheets.Count))
                ' Any InsertType value other than the three handled ones behaves like xloBefore.
                Case Else
                    obWSheet.Copy(Before:=obWSheet)
            End Select

            ' Relies on the new copy being the active sheet after Copy, in whichever workbook it
            ' landed.
            If Len(strWorksheet) Then objExcel.ActiveSheet.Name = strWorksheet
        Else
            Select Case VarType(objWSheet)
                Case VariantType.String
                    If Len(objWSheet) > 0 Then
                        blnWSheet = True
                    Else
                        blnWSheet = False
                    End If
                Case VariantType.Integer
                    If objWSheet > 0 Then
                        blnWSheet = True
                    Else
                        blnWSheet = False
                    End If
                Case VariantType.Single, VariantType.Currency, VariantType.Date
                    blnWSheet = False
                Case Else
                    blnWSheet = False
            End Select

            If blnWSheet = True Then
                obWSheet = objWorkbook.Worksheets(objWSheet)
            Else
                obWSheet = objWorkbook.ActiveSheet
            End If

            Select Case intInsert
                Case InsertType.xloBefore
                    obWSheet.Copy(Before:=obWSheet)
                Case InsertType.xloAfter
                    obWSheet.Copy(After:=obWSheet)
                Case InsertType.xloEnd
                    ' The end position is taken from objWorkbook's sheet count at the moment of
                    ' the copy.
                    obWSheet.Copy(After:=objWorkbook.Worksheets(objWorkbook.Worksheets.Count))
                Case Else
                    obWSheet.Copy(Before:=obWSheet)
            End Select

            ' Len returns zero for an empty name, so the copy keeps the name Excel gave it.
            If Len(strWorksheet) Then objWorkbook.ActiveSheet.Name = strWorksheet
        End If

        ' Err.Number still holds any error raised since Resume Next was set, so this one check
        ' covers both branches.
        If Err.Number <> 0 Then
            CopyWorksheet = -3
            Exit Function
        Else
            ' On success, later calls work on the copy, wherever it landed.
            objWorksheet = objExcel.ActiveSheet
            CopyWorksheet = 1
            Exit Function
        End If

    End Function

End Class
