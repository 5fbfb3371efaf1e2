' Searches every sheet of the active workbook for a piece of text in cell values, formulas or
' comments, rewrites each match, shades the matched cells and reports where changes were made. For
' each sheet, Excel's Find locates the first hit and FindNext walks the rest until it returns
' Nothing or wraps back to the first address. Comment searches instead scan every commented cell
' once per sheet. Each found address is appended to the caller's ByRef array as a Sheet!Address
' string and counted. The code relies on the class fields objWorkbook and objRange and on the
' helpers IsExcelUp and GetCommentCells.
Option Compare Text
Option Explicit On
Imports System
Imports System.Runtime.InteropServices

Partial Public Class Excel
    ''' <summary>
    ''' Returns the number of hits. It returns -1 when IsExcelUp fails, -2 when the workbook cannot
    ''' be activated, -3 for a wrongly typed objCells or when nothing matched, and -4 for any later
    ''' runtime error. With blnReplaceAll, the whole value, formula or comment is overwritten by
    ''' strReplaceWithText; otherwise only the matched substrings are replaced.
    ''' </summary>
    Public Function FindInWorkbookAndReplace(ByVal strTextToFind As String, ByVal strReplaceWithText As String, ByRef objCells As Object, Optional ByVal blnCaseSensitive As Boolean = False, Optional ByVal intCellData As CellDataType = CellDataType.xloValues, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, Optional ByVal blnReplaceAll As Boolean = False, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone) As Integer
        ' Errors are suppressed until the type check so that a failed Activate can be caught
        ' through Err.Number.
        On Error Resume Next
        Dim blnFirstRun As Boolean
        Dim strCellAddress As String
        Dim strOldFormula As String
        Dim strNewFormula As String
        Dim objSheet As Object
        Dim intCount As Integer
        Dim objTempCells As Object
        Dim objCell As Object
        If Not IsExcelUp() Then Return -1
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        ' The VarType name "Object" covers a single object or Nothing. 8201 is VariantType.Array
        ' Or VariantType.Object, which is an Object() array. Any other type returns -3 before any
        ' cell is touched.
        Select Case VarType(objCells).ToString
            Case Is = "Object", "8201"
            Case Else
                Return -3
        End Select
        ' From here on, any runtime error abandons the search and returns -4, and cells already
        ' changed stay changed.
        On Error GoTo OtherError
        blnFirstRun = True
        intCount = 0
        For Each objSheet In objWorkbook.Sheets
            ' The hit is stored in the class field objRange, which the loop below advances with
            ' FindNext.
            objRange = objSheet.UsedRange.Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)
            If objRange Is Nothing = False Then
                strCellAddress = objRange.Address
                ' Kept so the FindNext loop can tell when Excel has wrapped around to the first
                ' hit.
                Dim strFirstAddress As String = strCellAddress
                Select Case intCellData
                    Case CellDataType.xloFormulas
                        If blnReplaceAll Then
                            objSheet.range(strCellAddress).Formula = strReplaceWithText
                        Else
                            ' The compare mode follows blnCaseSensitive, so by default "FOO" in a
                            ' formula is replaced when searching for "foo".
                            objSheet.range(strCellAddress).Formula = Replace(objSheet.range(strCellAddress).Formula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                        End If
                    Case CellDataType.xloValues
                        If blnReplaceAll Then
                            objSheet.range(strCellAddress).Value = strReplaceWithText
                        Else
                            objSheet.range(strCellAddress).Value = Replace(objSheet.range(strCellAddress).Value, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                        End If
                    ' For comments, the Find hit only shows that the sheet contains a match. Every
                    ' commented cell is then checked with InStr and rewritten, separately from the
                    ' FindNext loop.
                    Case CellDataType.xloComments
                        If blnReplaceAll Then
                            If objSheet.Comments.Count <> 0 Then
                                objTempCells = GetCommentCells(objSheet)
                                For Each objCell In objTempCells
                                    strOldFormula = objCell.Comment.Text
                                    ' InStr returns the match position, and any nonzero position
                                    ' counts as a hit.
                                    If InStr(1, strOldFormula, strTextToFind, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                                        objCell.Comment.Text(strReplaceWithText)
                                        ' Clears bold formatting on the whole rewritten comment
                                        ' text.
                                        objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False
                                        If blnFirstRun Then
                                            ' Grows the caller's array by one slot per hit, so
                                            ' after two hits it holds indexes 0 and 1, each an
                                            ' entry like "Sheet1!$A$1".
                                            ReDim Preserve objCells(intCount)
                                            objCells(intCount) = objSheet.Name & "!" & objCell.Address
                                        End If
                                        intCount = intCount + 1
                                    End If
                                Next
                            End If
                        Else
                            If objSheet.Comments.Count <> 0 Then
                                objTempCells = GetCommentCells(objSheet)
                                For Each objCell In objTempCells
                                    strOldFormula = objCell.Comment.Text
                                    If InStr(1, strOldFormula, strTextToFind, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                                        strNewFormula = Replace(strOldFormula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                                        objCell.Comment.Text(strNewFormula)
                                        objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False
                                        If blnFirstRun Then
                                            ReDim Preserve objCells(intCount)
                                            objCells(intCount) = objSheet.Name & "!" & objCell.Address
                                        End If
                                        intCount = intCount + 1
                                    End If
                                Next
                            End If
                        End If
                End Select
                ' Comment hits were already counted inside the comment scan, so only value and
                ' formula hits are recorded here.
                If intCellData = CellDataType.xloFormulas Or intCellData = CellDataType.xloValues Then
                    If blnFirstRun Then
                        ReDim Preserve objCells(intCount)
                        objCells(intCount) = objSheet.Name & "!" & strCellAddress
                    End If
                    intCount = intCount + 1
                End If
                Do
                    ' Applies the requested fill pattern to the current hit before moving on, so
                    ' every found cell, including the first, is shaded.
                    objRange.Interior.Pattern = intPattern
                    objRange = objSheet.UsedRange.FindNext(objRange)
                    ' FindNext cycles through the used range, so the loop stops when it returns
                    ' Nothing or comes back to the first hit's address.
                    If objRange Is Nothing OrElse objRange.Address = strFirstAddress Then Exit Do
                    strCellAddress = objRange.Address
                    ' There is no comment branch here because comment cells were handled above;
                    ' for comment searches this loop only applies the pattern.
                    Select Case intCellData
                        Case CellDataType.xloFormulas
                            If blnReplaceAll Then
                                objSheet.range(strCellAddress).Formula = strReplaceWithText
                            Else
                                objSheet.range(strCellAddress).Formula = Replace(objSheet.range(strCellAddress).Formula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                            End If
                        Case CellDataType.xloValues
                            If blnReplaceAll Then
                                objSheet.range(strCellAddress).Value = strReplaceWithText
                            Else
                                objSheet.range(strCellAddress).Value = Replace(objSheet.range(strCellAddress).Value, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                            End If
                    End Select
                    If intCellData = CellDataType.xloFormulas Or intCellData = CellDataType.xloValues Then
                        If blnFirstRun Then
                            ReDim Preserve objCells(intCount)
                            objCells(intCount) = objSheet.Name & "!" & strCellAddress
                        End If
                        intCount = intCount + 1
                    End If
                Loop
            End If
        Next
        objRange = Nothing
        objSheet = Nothing
        ' Any nonzero count is returned; for example, hits in Sheet1!$A$1 and Sheet2!$C$4 return
        ' 2. Zero matches falls through to -3, the same code used for a wrongly typed objCells.
        If intCount Then
            FindInWorkbookAndReplace = intCount
            Exit Function
        End If
        FindInWorkbookAndReplace = -3
        Exit Function
OtherError:
        ' The references to Excel objects are released on the error path as well.
        objRange = Nothing
        objSheet = Nothing
        FindInWorkbookAndReplace = -4
        Exit Function
    End Function
End Class
