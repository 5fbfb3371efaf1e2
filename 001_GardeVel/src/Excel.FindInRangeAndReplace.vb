' Performs find-and-replace over an Excel worksheet range through late-bound automation objects
' (objWorkbook, objWorksheet, objRange) held by the partial class. FindInRangeAndReplace checks
' that Excel is running and the workbook activates, then walks the matches with Find and FindNext.
' For each match it rewrites the cell's formula or value, shades it with the chosen pattern and
' appends its address to the caller's objCells array. Comment searches take a separate pass over
' the whole sheet. FindInRangeAndReplace2 hands the whole job to Range.Replace in one call, and
' both functions report failure with negative return codes.
Option Compare Text

Partial Public Class Excel

    '---- Найти и заместить по диапазону ----
    Function FindInRangeAndReplace(ByVal strRange As String, ByVal strTextToFind As String, ByVal strReplaceWithText As String, _
                        ByRef objCells As Object, Optional ByVal blnCaseSensitive As Boolean = False, _
                        Optional ByVal intCellData As CellDataType = CellDataType.xloValues, _
                        Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                        Optional ByVal blnReplaceAll As Boolean = False, _
                        Optional ByVal intPattern As PatternType = PatternType.xloPatternNone) As Integer
        ' During the readiness checks, errors are read from Err instead of jumping away, so each
        ' check can return its own code.
        On Error Resume Next

        Dim blnSelect As Boolean
        If Not IsExcelUp() Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If

        ' Only a VarType named "Object" or one that prints as 8201 passes; anything else returns
        ' -3 before the sheet is touched.
        Select Case VarType(objCells).ToString
            Case "Object", "8201"
            Case Else
                Return -3
        End Select

        ' From here any error returns -4, and cells already rewritten stay rewritten.
        On Error GoTo ErrH

        blnSelect = True

        Dim strAddress As String

        Dim intIndexCells As Long = 0


        Dim ObjFind As Object = objWorksheet.range(strRange)

        ' The match is stored in the class field objRange, and the loop below advances it.
        objRange = ObjFind.Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

        If objRange Is Nothing Then GoTo FinishNoCopy

        strAddress = objRange.Address
        Dim strFirstAddress As String = strAddress

        Select Case intCellData
            Case CellDataType.xloFormulas

                ' Replace-all overwrites the whole formula; otherwise every occurrence is swapped,
                ' e.g. "=A1+A10" with find "A1" and replacement "B2" becomes "=B2+B20".
                If blnReplaceAll Then
                    objWorksheet.range(strAddress).Formula = strReplaceWithText
                Else
                    objWorksheet.range(strAddress).Formula = Replace(objWorksheet.range(strAddress).Formula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                End If

            Case CellDataType.xloValues

                If blnReplaceAll Then
                    objWorksheet.range(strAddress).Value = strReplaceWithText
                Else
                    objWorksheet.range(strAddress).Value = Replace(objWorksheet.range(strAddress).Value, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                End If

            ' This branch works on every commented cell of the worksheet from GetCommentCells, not
            ' on strRange. It runs only when the first Find found a match, and it returns
            ' directly, skipping shading and FindNext.
            Case CellDataType.xloComments

                If blnReplaceAll Then
                    Dim objCells2 As Object

                    If objWorksheet.Comments.Count <> 0 Then

                        objCells2 = GetCommentCells(objWorksheet)

                        For Each objCell As Object In objCells2
                            Dim strComment As String

                            strComment = objCell.Comment.Text
                            ' In replace-all mode, only comments containing the text are replaced
                            ' wholesale and recorded.
                            If InStr(1, strComment, strTextToFind, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                                objCell.Comment.Text(strReplaceWithText)

                                ' Growing the array by one per hit keeps its upper bound at count
                                ' minus one.
                                ReDim Preserve objCells(intIndexCells)
                                objCells(intIndexCells) = objCell.Address
                                intIndexCells = intIndexCells + 1
                            End If

                        Next
                    End If

                Else

                    If objWorksheet.Comments.Count <> 0 Then
                        Dim objCells2 As Object

                        objCells2 = GetCommentCells(objWorksheet)

                        ' Every commented cell is rewritten and recorded here, even when its
                        ' comment does not contain the text.
                        For Each objCell As Object In objCells2
                            Dim strComment As String
                            Dim strNewComment As String

                            strComment = objCell.Comment.Text
                            strNewComment = Replace(strComment, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))

                            objCell.Comment.Text(strNewComment)

                            ReDim Preserve objCells(intIndexCells)
                            objCells(intIndexCells) = objCell.Address
                            intIndexCells = intIndexCells + 1

                        Next
                    End If

                End If

                objRange = Nothing
                Return intIndexCells

        End Select

        ' blnSelect is always True at this point, so each match's address is recorded.
        If blnSelect Then
            ReDim Preserve objCells(intIndexCells)
            objCells(intIndexCells) = strAddress
        End If
        intIndexCells = intIndexCells + 1

LoopToFindNext:
        ' Shading happens at the top of the loop, so every match, the first and the last included,
        ' is patterned before FindNext moves on.
        With objRange.Interior
            .Pattern = intPattern
        End With
        objRange = ObjFind.FindNext(objRange)

        ' The loop ends when FindNext returns Nothing or wraps back to the first match.
        If objRange Is Nothing OrElse objRange.Address = strFirstAddress Then GoTo FinishNoCopy

        strAddress = objRange.Address

        Select Case intCellData

            Case CellDataType.xloFormulas

                If blnReplaceAll Then
                    objWorksheet.range(strAddress).Formula = strReplaceWithText
                Else
                    objWorksheet.range(strAddress).Formula = Replace(objWorksheet.range(strAddress).Formula, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                End If


            Case CellDataType.xloValues

                If blnReplaceAll Then
                    objWorksheet.range(strAddress).Value = strReplaceWithText
                Else
                    objWorksheet.range(strAddress).Value = Replace(objWorksheet.range(strAddress).Value, strTextToFind, strReplaceWithText, Compare:=IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))
                End If

        End Select

        ' Example: with matches at A1 and A3, objCells ends as {"$A$1","$A$3"} and the function
        ' returns 2.
        If blnSelect Then
            ReDim Preserve objCells(intIndexCells)
            objCells(intIndexCells) = strAddress
        End If
        intIndexCells = intIndexCells + 1
        GoTo LoopToFindNext
FinishNoCopy:

        ObjFind = Nothing

        Return intIndexCells
ErrH:
        Return -4

    End Function

    ''' <summary>
    ''' Returns 1 whenever the readiness checks pass; because Resume Next is still in force, a
    ''' failure inside Range.Replace is not reported.
    ''' </summary>
    Function FindInRangeAndReplace2(ByVal strRange As String, ByVal strTextToFind As String, ByVal strReplaceWithText As String, _
                        Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
                        Optional ByVal blnCaseSensitive As Boolean = False) As Short
        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If

        Dim blnResult As Boolean

        ' Arguments are positional: search text, replacement, LookAt, SearchOrder and MatchCase.
        blnResult = objWorksheet.range(strRange).Replace(strTextToFind, strReplaceWithText, intCellPart, 1, blnCaseSensitive)

        Return 1

    End Function

End Class
