Option Compare Text

Imports System.Text

Partial Public Class Excel

#Region " Data Transfer "
#Region " ADO to MS Word "
    Public Function ADORecordsetToWord( _
        ByVal objRecd As Object, _
        Optional ByVal blnIncludeHeadings As Boolean = False, _
        Optional ByVal strDocument As String = "", _
        Optional ByVal blnSave As Boolean = False, _
        Optional ByVal blnClose As Boolean = False, _
        Optional ByVal intTableType As TableType = TableType.xloTableFormatColorful1, _
        Optional ByVal blnBold As Boolean = False, _
        Optional ByVal strFont As String = "Times New Roman", _
        Optional ByVal intSize As Integer = 12, _
        Optional ByVal intSpaceAfter As Integer = 10, _
        Optional ByVal intParagraphAlign As ParagraphAlignType = ParagraphAlignType.xloAlignParagraphLeft, _
        Optional ByVal intColumnWidth As Integer = 0, _
        Optional ByVal blnBorders As Boolean = False, _
        Optional ByVal blnShading As Boolean = False, _
        Optional ByVal blnFont As Boolean = False, _
        Optional ByVal blnColor As Boolean = True, _
        Optional ByVal blnHeadingRows As Boolean = False, _
        Optional ByVal blnLastRow As Boolean = False, _
        Optional ByVal blnFirstColumn As Boolean = False, _
        Optional ByVal blnLastColumn As Boolean = False, _
        Optional ByVal blnAutoFit As Boolean = False, _
        Optional ByVal intPageOrientation As OrientationType = OrientationType.xloOrientationPortrait _
    ) As Int16
        ' Resume Next makes a failed GetObject leave objWord as Nothing instead of raising.
        On Error Resume Next
        ' Moves recordset to MS Word as text and converts to a table

        ' objRecd = the Recordset
        ' blnIncludeHeadings = Indicates if Field Names used as column titles
        ' strDocument = The document name (if blank then new document is created)
        ' blnSave = True if document to be saved
        ' blnClose = True if Word to be closed
        ' intTableType = One of the table format values if table to be formatted
        ' intColumnWidth = the new column width

        ' Returns: 1 if successful
        '         -1 if Word not running and can't be opened
        '         -2 if recordset move error

        Dim objWord As Object
        Dim strText As String
        Dim objDocument As Object
        Dim objParagraph As Object
        Dim objRange As Object
        Dim intAlignment As Integer
        Dim intBold As Boolean
        Dim strFontName As String
        Dim intFontSize As Integer
        Dim intSpaceAfterOld As Integer

        Dim strFieldNames As String

        objWord = GetObject(, "Word.Application")
        If objWord Is Nothing Then
            ' Clear so the check below reflects only CreateObject.
            Err.Clear()
            objWord = CreateObject("Word.Application")

            If Err.Number Then
                Return -1
            End If
        End If

        objWord.Visible = True

        ' From here any error, including a failed Documents.Open, returns -2, not only recordset
        ' errors.
        On Error GoTo ADORecordsetToWord_Err

        ' GetString with format 2 (adClipString) and -1 returns every remaining row, fields split
        ' by tabs and rows by the default carriage return. It leaves the recordset at EOF.
        strText = objRecd.GetString(2, -1, Chr(9))

        ' GetString consumed the rows, so rewind before reading field names.
        objRecd.MoveFirst()

        If blnIncludeHeadings Then
            Dim intFieldCount As Int16
            Dim jctr As Int16
            intFieldCount = objRecd.Fields.Count - 1
            strFieldNames = ""

            For jctr = 0 To intFieldCount
                ' Field names are tab-separated like the data, so ConvertToTable splits the
                ' heading row into the same columns.
                strFieldNames = strFieldNames & objRecd(jctr).Name & IIf(jctr = intFieldCount, vbCrLf, vbTab)
            Next jctr

            strText = strFieldNames & strText
        End If

        If Len(Trim(strDocument)) <> 0 Then
            objDocument = objWord.Documents.Open(strDocument)
        Else
            objDocument = objWord.Documents.Add
        End If

        ' Any value other than the two known orientations falls back to portrait.
        If intPageOrientation = OrientationType.xloOrientationPortrait Then
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationPortrait
        ElseIf intPageOrientation = OrientationType.xloOrientationLandscape Then
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationLandscape
        Else
            objDocument.PageSetup.Orientation = OrientationType.xloOrientationPortrait
        End If

        ' The predefined \endofdoc bookmark places the text after existing content, so an opened
        ' document is appended to.
        objRange = objDocument.Bookmarks("\endofdoc").Range
        ' This paragraph's alignment, font and spacing are saved below and restored after the
        ' table is built.
        objParagraph = objDocument.Content.Paragraphs.Add

        intAlignment = objParagraph.Alignment
        objParagraph.Alignment = intParagraphAlign

        intBold = objParagraph.Range.Font.Bold
        strFontName = objParagraph.Range.Font.Name
        intFontSize = objParagraph.Range.Font.Size
        intSpaceAfterOld = objParagraph.Format.SpaceAfter
        objParagraph.Format.SpaceAfter = 0

        objRange.Text = strText
        objRange.Font.Name = strFont
        objRange.Font.Size = intSize
        objRange.Font.Bold = blnBold
        objParagraph.Format.SpaceAfter = intSpaceAfter

        ' Row and column counts are omitted, so Word derives them from the tabs and line breaks.
        objRange.ConvertToTable(Chr(9), , , intColumnWidth, intTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

        objParagraph.Range.Font.Bold = intBold
        objParagraph.Range.Font.Name = strFontName
        objParagraph.Range.Font.Size = intFontSize
        objParagraph.Alignment = intAlignment
        objParagraph.Format.SpaceAfter = intSpaceAfterOld

        ' Documents.Save(True) saves every open document without prompting, not just this one.
        If blnSave Then objWord.Documents.Save(True)
        ' Quit(False) closes Word and discards unsaved changes in all open documents.
        If blnClose Then objWord.Quit(False)

        objParagraph = Nothing
        objRange = Nothing
        objDocument = Nothing
        objWord = Nothing

        ' Leave the recordset at its first record for the caller.
        objRecd.MoveFirst()
        Return 1
ADORecordsetToWord_Err:
        objParagraph = Nothing
        objRange = Nothing
        objDocument = Nothing
        objWord = Nothing

        If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
        Return -2
    End Function
#End Region
#Region " Excel Macro "
    ''' <summary>
    ''' Returns after the first failing step, so a negative code names the step that failed.
    ''' </summary>
    Public Function ResetPageBreaks() As Int16
        On Error Resume Next
        ' Automatically recalculates page breaks

        ' Returns: 1 if successful
        '         -1 if Excel not running
        '         -2 if Workbook can't be activated
        '         -3 if page breaks can't be reset

        If IsExcelUp() = False Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If
        objWorksheet.ResetAllPageBreaks()
        If Err.Number Then
            Return -3
        End If
        Return 1
    End Function
#End Region
#Region " Auto Macros "
    ''' <summary>
    ''' intMacro is passed to RunAutoMacros unchanged.
    ''' </summary>
    Public Function RunWorkbookAutoMacro(ByVal intMacro As MacroType) As Int16
        On Error Resume Next
        ' Runs the given auto macros in Workbook

        ' intMacro = xloAutoClose, xloAutoOpen

        ' Returns: 1 if successful
        '         -1 if Excel not running
        '         -2 if Workbook can't be activated
        '         -3 if Autos not executable

        If IsExcelUp() = False Then
            Return -1
        End If
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If
        objWorkbook.RunAutoMacros(intMacro)
        If Err.Number Then
            Return -3
        End If
        Return 1
    End Function
#End Region
#End Region

#Region " ADO to Text File "

    Public Function ADORecordsetToTextFile( _
      ByVal objRecd As Object, _
      ByVal strTextFile As String, _
      Optional ByVal blnIncludeHeadings As Boolean = False, _
      Optional ByVal strDelimiter As String = "", _
      Optional ByVal blnQuotes As Boolean = False _
    ) As Int16
        On Error GoTo ADORecordsetToText_Err
        ' Moves recordset to text file

        ' objRecd = the Recordset
        ' strTextFile = The text file name
        ' blnIncludeHeadings = Indicates if Field Names are to be used as the first row
        ' strDelimiter = the text written between fields
        ' blnQuotes = Indicates if values are to be surrounded by double-quotes

        ' Returns 1, -1

        Dim objCBuffer As StringBuilder
        Dim intFileNum As Integer
        Dim intCount As Integer
        Dim jctr As Integer
        Dim intFieldCount As Integer

        objCBuffer = New StringBuilder
        intFileNum = FreeFile()
        ' Output mode creates the file or overwrites an existing one.
        FileOpen(intFileNum, strTextFile, OpenMode.Output)

        ' Start from the first record whatever the caller's cursor position.
        objRecd.MoveFirst()

        If blnIncludeHeadings = True Then
            ' Count - 2 lets the loop write every field but the last with a trailing delimiter.
            ' After Next, jctr is one past the loop and indexes the last field. Example: 3 fields
            ' loop over 0..1, then jctr = 2. With 1 field the loop is skipped and jctr = 0.
            intFieldCount = objRecd.Fields.Count - 2

            For jctr = 0 To intFieldCount
                If blnQuotes Then
                    objCBuffer.Append(Chr(34))
                    objCBuffer.Append(objRecd(jctr).Name)
                    objCBuffer.Append(Chr(34))
                    objCBuffer.Append(strDelimiter)
                Else
                    objCBuffer.Append(objRecd(jctr).Name)
                    objCBuffer.Append(strDelimiter)
                End If
            Next jctr

            ' Last field never gets a delimiter
            If blnQuotes Then
                objCBuffer.Append(Chr(34))
                objCBuffer.Append(objRecd(jctr).Name)
                objCBuffer.Append(Chr(34))
            Else
                objCBuffer.Append(objRecd(jctr).Name)
            End If
            PrintLine(intFileNum, objCBuffer.ToString)
            ' Reset the buffer so the next line starts empty.
            objCBuffer.Length = 0
        End If

        Do While Not objRecd.EOF
            ' Get number of fields
            intFieldCount = objRecd.Fields.Count - 2

            For intCount = 0 To intFieldCount
                ' A Null field is written empty, and a quote inside a quoted value is doubled.
                If blnQuotes Then
                    objCBuffer.Append(Chr(34))
                    objCBuffer.Append(Replace(CStr(objRecd(intCount).Value & ""), Chr(34), Chr(34) & Chr(34)))
                    objCBuffer.Append(Chr(34))
                    objCBuffer.Append(strDelimiter)
                Else
                    objCBuffer.Append(CStr(objRecd(intCount).Value & ""))
                    objCBuffer.Append(strDelimiter)
                End If
            Next intCount

            ' The last field gets no delimiter, matching the heading row.
            If blnQuotes Then
                objCBuffer.Append(Chr(34))
                objCBuffer.Append(Replace(CStr(objRecd(intCount).Value & ""), Chr(34), Chr(34) & Chr(34)))
                objCBuffer.Append(Chr(34))
            Else
                objCBuffer.Append(CStr(objRecd(intCount).Value & ""))
            End If
            PrintLine(intFileNum, objCBuffer.ToString)
            objCBuffer.Length = 0

            ' Move to next record
            objRecd.MoveNext()
        Loop

        FileClose(intFileNum)
        ' Leave the recordset at its first record for the caller.
        objRecd.MoveFirst()
        objCBuffer = Nothing
        Return 1

ADORecordsetToText_Err:
        FileClose(intFileNum)
        objCBuffer = Nothing
        If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
        Return -1
    End Function

#End Region

End Class
