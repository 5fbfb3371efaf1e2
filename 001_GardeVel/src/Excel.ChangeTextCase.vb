' Changes text case, flips number signs, closes top-level Excel windows and copies comment
' formatting, all through the workbook, worksheet and application objects this class holds in
' objWorkbook, objWorksheet and objExcel. The public functions share one pattern: they return -1
' when IsExcelUp fails and -2 when activating the workbook raises an error. After that, an error
' handler returns -3, while success returns 1 or a count. ChangeTextCase relies on the private
' ToggleCase and SentenceCase helpers. CloseExcelHiddenInstances loops on FindWindow until no
' XLMAIN window is left and then calls CloseExcel.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Partial Public Class Excel

#Region " Class variables "
#End Region

    ''' <summary>
    ''' Resolves strRange against objWorksheet rather than the active sheet and rewrites each cell's
    ''' Value in place, empty and numeric cells included.
    ''' </summary>
    Public Function ChangeTextCase(ByVal strRange As String, Optional ByVal intCase As TextCaseType = TextCaseType.xloProper) As Short
        'PURPOSE: Changes a range of text to the specified case
        'RETURNS: errors
        'EXAMPLE: objExcel.ChangeTextCase Selection.Range.Address, xloToggle

        Dim c As Object
        Dim objCells As Object

        ' Resume Next lets a failed Activate be read from Err.Number instead of jumping to the
        ' handler.
        On Error Resume Next

        If Not IsExcelUp() Then
            ChangeTextCase = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            ChangeTextCase = -2
            Exit Function
        End If

        ' Any intCase outside 1 to 4 is reset to proper case before the loop.
        If intCase < 1 Or intCase > 4 Then intCase = TextCaseType.xloProper

        ' From here any error ends the loop with -3, and cells already converted keep their new
        ' text.
        On Error GoTo Error_Section

        objCells = objWorksheet.range(strRange)
        For Each c In objCells
            Select Case intCase
                Case TextCaseType.xloProper
                    ' Proper case capitalises each word, so "jOHN smith" becomes "John Smith".
                    c.Value = StrConv(c.Value, vbProperCase)
                Case TextCaseType.xloUpper
                    c.Value = UCase(c.Value)
                Case TextCaseType.xloLower
                    c.Value = LCase(c.Value)
                Case TextCaseType.xloSentence
                    ' For example "hello. world" becomes "Hello. World".
                    c.Value = SentenceCase(c.Value)
                Case TextCaseType.xloToggle
                    ' For example "Ab1" becomes "aB1".
                    c.Value = ToggleCase(c.Value)
            End Select
        Next c

        ChangeTextCase = 1
        Exit Function
Error_Section:
        ChangeTextCase = -3
    End Function

    Public Function ChangeValueSign(ByVal strRange As String, Optional ByVal intValueSignOperation As ValueSignType = ValueSignType.xloFixTrailingNegativeSigns) As Short
        'PURPOSE: Change the sign(s) of a value
        'RETURNS: errors
        'EXAMPLE: objExcel.ChangeValueSign Selection.Range.Address, xlNegativeToPositive (Negative to Positive)
        ' objExcel.ChangeValueSign Selection.Range.Address, xlPositiveToNegative (Positive to Negative)
        ' objExcel.ChangeValueSign Selection.Range.Address, xlFixTrailingNegativeSigns (Fix trailing negative sign)

        Dim c As Object
        Dim i As Integer
        Dim objCells As Object
        Dim cnt As Integer
        Dim vntValue As Object

        On Error Resume Next

        If Not IsExcelUp() Then
            ChangeValueSign = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            ChangeValueSign = -2
            Exit Function
        End If

        ' Unlike ChangeTextCase, the handler is set before the operation is validated; an
        ' operation outside 0 to 3 falls back to fixing trailing signs.
        On Error GoTo Error_Section

        'If specified operation not supported, default to xlFixTrailingNegativeSigns functionality
        If intValueSignOperation < 0 Or intValueSignOperation > 3 Then intValueSignOperation = ValueSignType.xloFixTrailingNegativeSigns

        objCells = objWorksheet.range(strRange)
        i = 0
        If intValueSignOperation = ValueSignType.xloFixTrailingNegativeSigns Then 'Default is xlFixTrailingNegativeSigns
            cnt = objCells.Count
            For Each c In objCells
                ' "12-" becomes "-12" and is written back only when it parses as numeric, so
                ' "abc-" stays as it is; an empty cell has no trailing "-" and is skipped before
                ' Len - 1 could go negative.
                If Right(c.Value, 1) = "-" Then
                    vntValue = "-" & Left(c.Value, Len(c.Value) - 1)
                    If IsNumeric(vntValue) Then
                        c.Value = vntValue
                    End If
                End If
            Next c
        ElseIf intValueSignOperation = ValueSignType.xloNegativeToPositive Then
            cnt = objCells.Count
            For Each c In objCells
                ' AndAlso short-circuits, so text cells never reach the numeric comparison.
                If IsNumeric(c.Value) AndAlso c.Value < 0 Then
                    c.Value = c.Value * -1
                End If
            Next c
        ElseIf intValueSignOperation = ValueSignType.xloPositiveToNegative Then
            cnt = objCells.Count
            For Each c In objCells
                If IsNumeric(c.Value) AndAlso c.Value > 0 Then
                    c.Value = c.Value * -1
                End If
            Next c
        Else
            cnt = objCells.Count
            For Each c In objCells
                ' The remaining operation negates every numeric cell, so 5 becomes -5 and -3
                ' becomes 3.
                If IsNumeric(c.Value) Then
                    c.Value = c.Value * -1
                End If
            Next c
        End If

        ChangeValueSign = 1
        Exit Function
Error_Section:
        ChangeValueSign = -3
    End Function

    ''' <summary>
    ''' Swaps case only for the ASCII letters by shifting the character code by 32, so "a" (97)
    ''' becomes "A" (65); any other character is appended again from its own code.
    ''' </summary>
    Private Function ToggleCase(ByVal s As Object) As String
        Dim iCode As Integer
        Dim strBuffer As String
        Dim i As Integer

        strBuffer = ""
        For i = 1 To Len(CStr(s))
            iCode = Asc(Mid(CStr(s), i, 1))
            If iCode >= 97 And iCode <= 122 Then
                strBuffer = strBuffer & Chr(iCode - 32)
            ElseIf iCode >= 65 And iCode <= 90 Then
                strBuffer = strBuffer & Chr(iCode + 32)
            Else
                strBuffer = strBuffer & Chr(iCode)
            End If
        Next i

        ToggleCase = strBuffer
    End Function

    ''' <summary>
    ''' Uppercases the first character and lowercases the rest, except for the first letter after
    ''' ".", "?" or "!", which is uppercased; an empty value yields an empty string because the loop
    ''' does not run.
    ''' </summary>
    Private Function SentenceCase(ByVal s As Object) As String
        Dim strBuffer As String
        Dim strChar As String
        Dim l As Integer
        Dim i As Integer
        Dim bolCapNext As Boolean

        strBuffer = ""
        l = Len(CStr(s))

        strBuffer = UCase(Left(CStr(s), 1))
        bolCapNext = False
        For i = 2 To l
            strChar = Mid(CStr(s), i, 1)
            If bolCapNext Then
                ' While a capital is pending, spaces and digits are lowercased and the flag stays
                ' set, so "a. 2b" becomes "A. 2B"; Option Compare Text makes this Like test
                ' case-insensitive.
                If strChar Like "[A-Z,a-z]" Then
                    strBuffer = strBuffer & UCase(strChar)
                    bolCapNext = False
                Else
                    strBuffer = strBuffer & LCase(strChar)
                End If
            Else
                If strChar = "." Or strChar = "?" Or strChar = "!" Then
                    bolCapNext = True
                    strBuffer = strBuffer & strChar
                Else
                    strBuffer = strBuffer & LCase(strChar)
                End If
            End If
        Next i

        SentenceCase = strBuffer
    End Function

    Public Sub CloseExcelHiddenInstances(Optional ByVal blnCloseBeforeDestroy As Boolean = False, Optional ByVal blnPromptBeforeClose As Boolean = False)
        'PURPOSE: Closes any hidden Excel Instances created in Autocad
        'NOTES: Relies on close CloseExcel function
        'EXAMPLE: objExcel.CloseExcelHiddenInstances 'Closes Hidden Instances
        ' objExcel.CloseExcelHiddenInstances True  'Closes Hidden Instances and also the current instance
        'NOTE: This sub deviates from all other code since InStr may not be loaded

        Dim hwndFindWindow As Integer
        Dim lngResult As Integer
        Dim strClassName As String 'Window's class name
        Dim strCaption As String
        Dim strText As String
        Dim bolClose As Boolean

        On Error Resume Next

        ' The only way out is FindWindow returning 0, so the loop keeps taking whichever XLMAIN
        ' window is found first.
        Do While True
            hwndFindWindow = FindWindow("XLMAIN", vbNullString)
            If hwndFindWindow <> 0 Then
                bolClose = False 'Don't just close
                If blnPromptBeforeClose Then
                    ' GetWindowText fills the 100-character buffer with a null-terminated caption,
                    ' and Left cuts it at the first null character.
                    strCaption = Space(100)
                    GetWindowText(hwndFindWindow, strCaption, 100)
                    strCaption = Left(strCaption, InStr(strCaption, vbNullChar) - 1)
                    If MsgBox("Close '" & strCaption & "'?", vbYesNo + vbQuestion, "Close Excel") = MsgBoxResult.Yes Then
                        bolClose = True 'Ok, found {Yes}
                    Else
                        'Do nothing
                    End If
                Else
                    bolClose = True 'Don't prompt or ask
                End If
                If bolClose Then
                    ' WM_CLOSE is sent only on request, but every window chosen for closing
                    ' receives WM_DESTROY, and the 100 ms sleep gives it time to go before the
                    ' next FindWindow.
                    If blnCloseBeforeDestroy Then
                        lngResult = SendMessage(hwndFindWindow, WM_CLOSE, 0, 0) 'Close
                    End If
                    lngResult = SendMessage(hwndFindWindow, WM_DESTROY, 0, 0) 'Destroy
                    Sleep(100)
                End If 'bOK
            Else
                Exit Do
            End If
        Loop

        CloseExcel(False)
    End Sub

    ''' <summary>
    ''' Returns the number of target comments reformatted and fills objCells ByRef with
    ''' "Sheet!Address" strings, growing the array by one for each copy.
    ''' </summary>
    Public Function CopyCommentFormat(ByVal strCell As String, ByVal arrSheets As Array, ByRef objCells As Object, Optional ByVal blnNonBoldFormatting As Boolean = False) As Short
        'PURPOSE: Copies the comment format to various sheets in the same workbook
        'RETURNS: Count of comments copied
        'EXAMPLE: objExcel.CopyCommentFormat "A1", Array("S1", "S2", "S3"), objCells
        ' objCells then would be: S1!A1, S2!A1, S3!A1

        Dim bolFirst As Boolean
        Dim objCellSource As Object
        Dim objCell As Object
        Dim objShape As Object
        Dim strText As String
        Dim objSourceComment As Object
        Dim lngPos As Integer
        Dim i As Integer
        Dim vntCellComments As Object
        Dim intCount As Integer
        Dim objSheet As Object

        On Error Resume Next

        If Not IsExcelUp() Then
            CopyCommentFormat = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            CopyCommentFormat = -2
            Exit Function
        End If

        On Error GoTo Error_Section

        bolFirst = True
        objCellSource = objWorksheet.range(strCell)
        ' When the source is missing, sits on a protected sheet or has no comment, control falls
        ' through to Error_Section, so the result is -3.
        If objCellSource Is Nothing Then
            'Do nothing
        ElseIf objCellSource.Parent.ProtectContents = True Then
            'Finished
        Else
            ' Only the top-left cell of a merged area carries the comment.
            objCellSource = objCellSource.MergeArea(1) 'Get top-left cell when this is part of a merged area
            If objCellSource.Comment Is Nothing Then
                'Done, finished
            Else

                For lngPos = LBound(arrSheets) To UBound(arrSheets)
                    objSheet = objWorkbook.Sheets(arrSheets(lngPos))
                    ' Sheets without comments, or for which GetCommentCells returns Nothing, are
                    ' skipped.
                    If objSheet.Comments.Count = 0 Then GoTo Prepare_Next
                    objSheet.Activate()
                    'Get Comments for Worksheet
                    vntCellComments = GetCommentCells(objSheet)
                    If vntCellComments Is Nothing Then GoTo Prepare_Next
                    For Each objCell In vntCellComments
                        ' The source cell is excluded by matching both its address and its sheet
                        ' name.
                        If Not (objCell.Address = objCellSource.Address And objCell.Parent.Name = objCellSource.Parent.Name) = True Then
                            ' The target text is saved first because pasting comments replaces the
                            ' whole comment; restoring it afterwards leaves only the source's
                            ' formatting changed.
                            strText = objCell.Comment.Text
                            If bolFirst Then
                                ReDim Preserve objCells(intCount)
                                objCells(intCount) = objSheet.Name & "!" & objCell.Address
                            End If
                            objCellSource.Copy() 'Copy comment object
                            objCell.PasteSpecial(Paste:=-4144) 'xlPasteComments
                            objCell.Comment.Text(strText)
                            intCount = intCount + 1
                        End If

                        ' This runs for every commented cell in the loop, the source cell
                        ' included.
                        If blnNonBoldFormatting Then objCell.Comment.Shape.TextFrame.Characters.Font.Bold = False
                    Next
Prepare_Next:
                Next

                ' Reactivates the source sheet and cell so the view returns to the start, then
                ' leaves copy mode.
                objCellSource.Parent.Activate()
                objCellSource.Select()

                objExcel.CutCopyMode = False 'Clear the Windows Clipboard

                CopyCommentFormat = intCount
                Exit Function

            End If 'objCellSource.Comments.Count
        End If 'Nothing
Error_Section:
        CopyCommentFormat = -3
    End Function

End Class
