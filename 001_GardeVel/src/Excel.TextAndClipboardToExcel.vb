Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text

Partial Public Class Excel

    ''' <summary>
    ''' Returns 1 on success, -1 if Word can neither be found running nor started, and -2 if any
    ''' later step fails. A blank or all-space strDocument adds a new document instead of opening
    ''' one.
    ''' </summary>
    Public Function TextToWord(ByVal strText As String, Optional ByVal strDocument As String = "", Optional ByVal blnSave As Boolean = False, Optional ByVal blnClose As Boolean = False, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal intParagraphAlign As ParagraphAlignType = ParagraphAlignType.xloAlignParagraphLeft, Optional ByVal intPageOrientation As OrientationType = OrientationType.xloOrientationPortrait) As Short

        On Error Resume Next

        'Try and see if MS Word is already active (open).
        Dim objApplication As Object = GetObject(, "Word.Application")

        ' GetObject fails when Word is not running; under Resume Next the variable stays Nothing,
        ' so a new instance is created.
        If objApplication Is Nothing Then
            'If there was an issue (application isn't open) then wipe any error out
            'and open a new instance of the Word application object
            Err.Clear()
            objApplication = CreateObject("Word.Application")
            If Err.Number Then
                'Return an error value
                Return -1
            End If
        End If

        'Set up error handling to clean up if there is an error.
        On Error GoTo ExitFunction

        'Make the Word object visible
        objApplication.Visible = True

        Dim objDocument As Object
        'Now either open the requested document or create a new one
        If Len(Trim(strDocument)) Then
            objDocument = objApplication.Documents.Open(strDocument)
        Else
            objDocument = objApplication.Documents.Add
        End If

        'Set our page orientation based on our input parameters.
        If intPageOrientation = OrientationType.xloOrientationPortrait Then
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationPortrait
        ElseIf intPageOrientation = OrientationType.xloOrientationLandscape Then
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationLandscape
        Else
            ' Any orientation value other than landscape falls back to portrait.
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationPortrait
        End If

        'Set the insert point to the end of the document.
        Dim objRange As Object = objDocument.Bookmarks("\endofdoc").Range

        'Add a new paragraph to the document.
        Dim objParagraph As Object = objDocument.Content.Paragraphs.Add

        'Save some of the current values before we screw with them.
        Dim intBefAlign As Integer = objParagraph.Alignment
        ' These are read before the text is assigned, so they hold the new paragraph's settings
        ' before any changes are made.
        Dim blnBefBold As Boolean = objParagraph.Range.Font.Bold
        Dim strBefFont As String = objParagraph.Range.Font.Name
        Dim intBefSize As Integer = objParagraph.Range.Font.Size
        Dim intBefSpcAft As Integer = objParagraph.Format.SpaceAfter

        'Assign our text to the new paragraph.
        objParagraph.Range.Text = strText

        'Set the paragraph alignment based on the passed type.
        objParagraph.Alignment = intParagraphAlign

        'Set some attributes for the new paragraph.
        objParagraph.Range.Font.Bold = blnBold
        objParagraph.Range.Font.Name = strFont
        objParagraph.Range.Font.Size = intSize
        objParagraph.Format.SpaceAfter = intSpaceAfter

        'Insert another paragraph to reset the attributes.
        objParagraph.Range.InsertParagraphAfter()
        objParagraph = objParagraph.Next

        'Reset the paragraph attributes to the default values that was 
        'saved before we made our changes.
        objParagraph.Range.Font.Bold = blnBefBold
        objParagraph.Range.Font.Name = strBefFont
        objParagraph.Range.Font.Size = intBefSize
        objParagraph.Alignment = intBefAlign
        objParagraph.Format.SpaceAfter = intBefSpcAft

        'Save the document if desired.
        If blnSave Then objApplication.Documents.Save(True)

        'Close the Word object if desired.
        If blnClose Then objApplication.Quit(False)

        'Clean up
        objRange = Nothing
        objParagraph = Nothing
        objDocument = Nothing
        objApplication = Nothing

        TextToWord = 1
        Exit Function

' Word is not quit on this path; it stays running and visible, and only the references are
' dropped.
ExitFunction:

        'There was an error.
        'Clean up the objects and return an error value.
        objRange = Nothing
        objParagraph = Nothing
        objDocument = Nothing
        objApplication = Nothing

        Return -2

    End Function

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if the workbook cannot be activated, -3 for
    ''' a row or column outside 1 to 65536 and 1 to 256, and -4 if adding the comment fails, which
    ''' includes a cell that already has one.
    ''' </summary>
    Public Function TextToExcelCellComments(ByVal strText As String, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal blnVisible As Boolean = False) As Short

        On Error Resume Next

        'Be sure Excel is still up.
        If Not IsExcelUp() Then
            Return -1
        End If

        'Make our workbook active.
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'Make sure row and col are valid.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If

        'Get a reference to the cell we're going to add the comment to
        'and add the comment to the cell.
        With objWorksheet.Cells(intRow, intCol).AddComment
            .Visible = blnVisible
            .Text(strText)
        End With

        If Err.Number Then
            Return -4
        End If

        Return 1

    End Function

    ''' <summary>
    ''' Returns 1 on success, -1 if the file cannot be opened, -2 if objArray is not an Object
    ''' variant, and -3 on a read error. The array grows by one element per line, starting at index
    ''' 0. An empty file leaves objArray unchanged.
    ''' </summary>
    Public Function TextFileToOneDArray(ByVal strTextFile As String, ByRef objArray As Object) As Short

        Dim lngCounter As Integer

        On Error Resume Next

        ' FreeFile gives an unused file number, so other open files are not disturbed.
        Dim intFileBuffer As Integer = FreeFile()

        'Open our text file for reading.
        FileOpen(intFileBuffer, strTextFile, OpenMode.Input)
        If Err.Number Then
            'There was an error opening the file.
            Return -1
        End If

        On Error GoTo losethecash

        'Be sure the array variable is of the expected type.
        If VarType(objArray).ToString() <> "Object" Then
            FileClose(intFileBuffer)
            Return -2
        End If

        'Read all the values in the file and place them in the array.
        Do While Not EOF(intFileBuffer)
            ' strTextFile is reused as the line buffer because the path is no longer needed once
            ' the file is open.
            strTextFile = LineInput(intFileBuffer)
            ReDim Preserve objArray(lngCounter)
            objArray(lngCounter) = strTextFile
            lngCounter += 1
        Loop

        'Close the text file (it is no longer needed).
        FileClose(intFileBuffer)

        Return 1

losethecash:

        'Close the text file (it is no longer needed).
        FileClose(intFileBuffer)

        'There was an error trying to put some of the file data in
        'the array.
        Return -3

    End Function

    ''' <summary>
    ''' Returns 1 even when the clipboard holds no text; nothing is written in that case. m_lngRows
    ''' and m_lngCols record the size of the block that was written.
    ''' </summary>
    Public Function ClipboardTextToExcel(ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal blnMultiLineText As Boolean = False, Optional ByVal intDirection As DirectionType = DirectionType.xloDown) As Short

        On Error Resume Next

        Dim lngCounter As Integer

        'Be sure Excel is still up.
        If Not IsExcelUp() Then
            Return -1
        End If

        'Make our workbook active.
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'Make sure row and col are valid.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If

        'If the passed direction is invalid then set it to move down.
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        Dim strData As String
        Dim strChar As String

        'Copy data from the clipboard to the active cell.
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) = True Then
            strData = Clipboard.GetDataObject().GetData(DataFormats.Text)
        Else
            Return 1
        End If

        If blnMultiLineText Then

            Dim sbText As StringBuilder = New StringBuilder

            m_lngRows = 0
            m_lngCols = 0

            'Step through our string and look for carriage returns or enter symbols
            '(crlf returns a carriage return and a line feed).
            For lngCounter = 1 To Len(strData)

                strChar = Mid(strData, lngCounter, 1)

                If strChar = vbLf Then

                    'Line feed found.
                    objWorksheet.Cells(intRow, intCol).Value = sbText.ToString
                    ' Moving up or left past row or column 1 makes the next write fail. The loop
                    ' ends and the Err check below returns -4.
                    If Err.Number Then Exit For

                    'Increment the location counter.
                    Select Case intDirection
                        ' With "a", LF, "b", LF pasted down from row 5, rows 5, 6 and 7 get "a",
                        ' "b" and an empty string, and m_lngRows ends at 3.
                        Case DirectionType.xloDown : m_lngCols = 1 : m_lngRows += 1 : intRow += 1
                        Case DirectionType.xloRight : m_lngRows = 1 : m_lngCols += 1 : intCol += 1
                        Case DirectionType.xloUp : m_lngCols = 1 : m_lngRows += 1 : intRow -= 1
                        Case DirectionType.xloLeft : m_lngRows = 1 : m_lngCols += 1 : intCol -= 1
                    End Select

                    'Get ready for our next line of text.
                    sbText.Length = 0

                ElseIf strChar = vbCr Then
                    'We got a carriage return (Chr(13)) character so we do nothing more.
                Else
                    'Add another character to our text.
                    sbText.Append(strChar)
                End If

            Next lngCounter

            'Increment our counter variable one last time so it has
            'a correct count of columns and rows in the paste region.
            Select Case intDirection
                ' This counts the last segment, which is written below even when it is empty.
                Case DirectionType.xloDown : m_lngCols = 1 : m_lngRows += 1
                Case DirectionType.xloRight : m_lngRows = 1 : m_lngCols += 1
                Case DirectionType.xloUp : m_lngCols = 1 : m_lngRows += 1
                Case DirectionType.xloLeft : m_lngRows = 1 : m_lngCols += 1
            End Select

            'Write the remaining characters in the line to the cell.
            objWorksheet.Cells(intRow, intCol).Value = sbText.ToString
            sbText = Nothing

        Else
            ' Without multi-line mode the whole text, line breaks included, goes into one cell.
            m_lngCols = 1
            m_lngRows = 1
            objWorksheet.Cells(intRow, intCol).Value = strData
        End If

        If Err.Number Then
            Return -4
        End If

        Return 1

    End Function

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if activation fails, and -3 if selecting or
    ''' pasting fails. The paste goes to strRange on the worksheet.
    ''' </summary>
    Public Function ClipboardToExcel(ByVal strRange As String) As Short

        On Error Resume Next

        'Be sure Excel is still up.
        If Not IsExcelUp() Then
            Return -1
        End If

        'Make our workbook active.
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'Copy our range from the clipboard to our worksheet.
        objWorksheet.Range(strRange).Select()
        objWorksheet.Paste()

        If Err.Number Then
            Return -3
        End If

        Return 1

    End Function

    ''' <summary>
    ''' tb is late-bound and only needs a Text property. Returns 1 on success, -1 if objArray is not
    ''' an Object variant, and -2 on any error.
    ''' </summary>
    Public Function TextBoxToOneDArray(ByVal tb As Object, ByRef objArray As Object) As Short

        On Error GoTo losethecash

        'Be sure the array variable is of the expected type.
        If VarType(objArray).ToString() <> "Object" Then
            Return -1
        End If

        'Loop through the text box and count the number of lines in it
        'and size the array to match.
        Dim strChar As String
        Dim lngCounter As Integer
        Dim lngLineCount As Integer
        Dim sbText As StringBuilder = New StringBuilder
        Dim strText As String = tb.Text

        'Add a trailing LF (if one doesn't already exist) so we'll put the last
        'line of the text box in the array.
        If VB.Right(strText, 1) <> vbLf Then strText = strText & vbLf

        'Find out how many times that we will have to redim our array.
        lngLineCount = 0
        For lngCounter = 1 To Len(strText)
            strChar = Mid(strText, lngCounter, 1)
            If strChar = Chr(10) Then lngLineCount += 1
        Next lngCounter

        'Redim our array based on the number of lines in the text box.
        ReDim objArray(lngLineCount - 1)

        'Write the text box data to the array.
        lngLineCount = 0

        'Loop through our text box text.
        For lngCounter = 1 To Len(strText)

            strChar = Mid(strText, lngCounter, 1)

            If strChar = vbLf Then
                'Assign array value to current line of text.
                objArray(lngLineCount) = sbText.ToString
                lngLineCount += 1
                sbText.Length = 0
            ElseIf strChar = vbCr Then
                'don't do anything.
            Else
                sbText.Append(strChar)
            End If

        Next lngCounter

        'Write the remaining characters to the array.
        If Len(sbText.ToString) Then objArray(lngLineCount) = sbText.ToString

        sbText = Nothing
        Return 1

losethecash:
        sbText = Nothing
        Return -2

    End Function

End Class
