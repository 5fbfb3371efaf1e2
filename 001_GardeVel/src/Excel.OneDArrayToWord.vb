Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel
'===============================================================================
'(IN)  objArray     : Array to export
'(IN)  strDocument  : Word document to open (optional), if not specified opens a new file
'(IN)  blnSave      : True = Save document, False = Don't save the document
'(IN)  blnClose     : True = Close after export, False = Leave instance open to work
'(IN)  intTableType : (optional) Table formatting type
'(IN)  blnBold      : (optional) True = Make text bold
'(IN)  strFont      : (optional) Typeface
'(IN)  intSize      : (optional) Font point size
'(IN)  intSpaceAfter: (optional) Number of points to add under each paragraph in selection
'(IN)  intParagraphAlign: (optional) Alignment for the paragraphs in the selected text
'(IN)  intColumnWidth: (optional) Column width.  Specifying a number sets the column width equal to that value and 0 sets the column width equal to the available space.
'(IN)  blnBorders   : (optional) True = Adds borders to all cells in the table
'(IN)  blnShading   : (optional) True = Adds shading to heading rows
'(IN)  blnFont      : (optional) True = Applies font formatting to heading
'(IN)  blnColor     : (optional) True = Applies color to table
'(IN)  blnHeadingRows: (optional) True = Formats heading row
'(IN)  blnLastRow   : (optional) True = Formats last row
'(IN)  blnFirstColumn: (optional) True = Formats first column
'(IN)  blnLastColumn: (optional) True = Formats last column
'(IN)  blnAutoFit   : (optional) True = AutoFit cell sizing to contents
'(IN)  intPageOrientation: (optional) Orientation type (Portrait default)
'(RET) Short       : 1      - Success
'                      -1      - Can't start Word
'                      -2      - Array passed is not dimensioned
'                      -3      - Some other error
'
'Notes : - Function uses the Tab character as the column delimiter
'
    Public Function OneDArrayToWord(ByVal objArray As Object, Optional ByVal strDocument As String = "", Optional ByVal blnSave As Boolean = False, _
        Optional ByVal blnClose As Boolean = False, Optional ByVal intTableType As TableType = TableType.xloTableFormatColorful1, Optional ByVal blnBold As Boolean = False, _
        Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, _
        Optional ByVal intParagraphAlign As ParagraphAlignType = ParagraphAlignType.xloAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, _
        Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = True, Optional ByVal blnHeadingRows As Boolean = False, _
        Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False, _
        Optional ByVal intPageOrientation As OrientationType = OrientationType.xloOrientationPortrait) As Short

        On Error Resume Next
        Dim objWord As Object, objDoc As Object, objRange As Object, objPara As Object
        Dim i As Integer, intAlign As Integer, intFontSize As Integer, intSPA As Integer, intUBound As Integer
        Dim strBuffer As New System.Text.StringBuilder, strName As String
        Dim blnBoldText As Boolean

        ' GetObject with an empty path attaches to a running Word, and under Resume Next a failure
        ' just leaves objWord as Nothing, which is the cue to start a new instance.
        objWord = GetObject(vbNullString, "Word.Application")               ' Grab Word if open...
        If objWord Is Nothing Then                                          ' Word not already open then...
            Err.Clear()                                                         ' Clear error object
            objWord = CreateObject("Word.Application")                         ' ...start a new instance
            If Err.Number Then                                                  ' Error occured?  Probably no Word...
                Return -1
            End If
        End If

        ' From here any error returns -3 and leaves Word running and visible.
        On Error GoTo ExportErr

        ' The check comes after Word is started, so a non-array still returns -2 with Word open.
        If Not IsArray(objArray) Then Return -2                     ' Array passed is not arrayed...

        With strBuffer                                              ' Build Row buffer
            objWord.Visible = True                                      ' Make Word visible
            intUBound = UBound(objArray)
            ' Items are joined by tabs and the last one ends with CrLf, so the whole array becomes
            ' one table row. For example, {"a","b","c"} gives "a<Tab>b<Tab>c<CrLf>", which is one
            ' row of three cells. An item that contains a tab adds extra columns.
            For i = LBound(objArray) To intUBound                       ' Enumerate the row array
                .Append(CStr(objArray(i)))                              ' Get array row
                .Append(IIf(i = intUBound, vbCrLf, vbTab))
            Next
        End With

        ' A name that is blank or only spaces opens a new document.
        If Len(Trim(strDocument)) Then                              ' Specific document name requested...
            objDoc = objWord.Documents.Open(strDocument)                ' Open the document
        Else                                                        ' Else, then...
            objDoc = objWord.Documents.Add                              ' ... add a document
        End If

        ' Any value other than landscape gives portrait.
        If intPageOrientation = Excel.OrientationType.xloOrientationPortrait Then
            objDoc.PageSetup.Orientation = Excel.OrientationType.xloOrientationPortrait
        ElseIf intPageOrientation = Excel.OrientationType.xloOrientationLandscape Then
            objDoc.PageSetup.Orientation = Excel.OrientationType.xloOrientationLandscape
        Else
            objDoc.PageSetup.Orientation = Excel.OrientationType.xloOrientationPortrait
        End If
        ' The predefined \endofdoc bookmark puts the table after the existing content, so an
        ' opened document keeps its text.
        objRange = objDoc.Bookmarks("\endofdoc").Range              ' Set starting point for print (end of doc)

        objPara = objDoc.Content.Paragraphs.Add
        ' The paragraph's alignment, font and spacing are saved here and restored after the table
        ' is built, so later typing is not left with the table's settings.
        intAlign = objPara.Alignment
        blnBoldText = objPara.Range.Font.Bold
        strName = objPara.Range.Font.Name
        intFontSize = objPara.Range.Font.Size
        intSPA = objPara.Format.SpaceAfter
        objPara.Format.SpaceAfter = 0
        objPara.Alignment = intParagraphAlign
        objRange.Text = strBuffer.ToString
        objRange.Font.Name = strFont
        objRange.Font.Size = intSize
        objRange.Font.Bold = blnBold
        objPara.Format.SpaceAfter = intSpaceAfter

        ' Tab is the separator, and the row and column counts come from the text. A width of 0
        ' lets Word size the columns.
        objRange.ConvertToTable(vbTab, , , intColumnWidth, intTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

        objPara.Range.Font.Bold = blnBoldText
        objPara.Range.Font.Name = strName
        objPara.Range.Font.Size = intFontSize
        objPara.Alignment = intAlign
        objPara.Format.SpaceAfter = intSPA
        ' Documents.Save(True) saves every open document without prompting, not just this one.
        If blnSave Then objWord.Documents.Save(True)
        ' Quit(False) discards unsaved changes and closes Word even if it was already running
        ' before this call.
        If blnClose Then objWord.Quit(False)                        ' Close Word
        strBuffer = Nothing
        objPara = Nothing
        objRange = Nothing
        objDoc = Nothing
        objWord = Nothing
        Return 1

ExportErr:
        strBuffer = Nothing
        objPara = Nothing
        objRange = Nothing
        objDoc = Nothing
        objWord = Nothing
        Return -3                                                   ' Some other thing went wrong

    End Function
'===============================================================================
' PURPOSE  ArrayToExcel  - Export Array to Excel via automation.
'
'(IN)  objArray     : Array to export
'(IN)  strRange     : Range to place the top-left of the array
'(RET) Short       : 1      - Success
'                      -1       - Instance could not be started or found
'                      -2      - Excel could not activate the workbook
'                      -3       - Array passed is not dimensioned
'                      -4       - Some other error
'
'Notes : - If lower bounds are other than 0 they transfer to Excel in the same way
'        Excel enumerates the array
'
    Public Function ArrayToExcel(ByVal objArray As Object, ByVal strRange As String) As Short
        On Error Resume Next

        ' objWorkbook and objWorksheet are used as they stand after IsExcelUp, and False gives -1.
        If Not IsExcelUp() Then Return -1                                           ' Could not get an Excel instance

        ' Under Resume Next an activation failure becomes -2 instead of jumping.
        objWorkbook.Activate()                                                      ' Activate Workbook
        If Err.Number Then Return -2                                                ' Could not activate Workbook

        On Error GoTo ArrayToExcelErr

        If Not IsArray(objArray) Then Return -3                                     ' Array passed is not arrayed...

        Dim intRows As Integer                                                      ' Row size of array
        Dim intCols As Integer                                                      ' Column size of array

        ' Sizes count from each lower bound. For example, an array declared (2,3) writes 3 rows by
        ' 4 columns. A one-dimensional array fails on dimension 2 and returns -4.
        intRows = UBound(objArray, 1) - LBound(objArray, 1) + 1                     ' Get row size of array
        intCols = UBound(objArray, 2) - LBound(objArray, 2) + 1                     ' Get column size of array

        ' Resize makes the target exactly the array's shape, starting at the top-left cell of
        ' strRange.
        objWorksheet.Range(strRange).Resize(intRows, intCols).Value = objArray      ' Write to Sheet
        ' These are updated only after a successful write.
        m_lngRows = intRows                                                         ' Store for whole row/column calcs
        m_lngCols = intCols
        Return 1

ArrayToExcelErr:
        Return -4                                                                   ' Some other thing went wrong

    End Function
'===============================================================================
'(IN)  objArray     : Array to export
'(IN)  cl           : Collection to import to
'(RET) Short       : 1      - Success
'                      -1      - Array passed is not an array
'                      -2      - Collection is not a collection object
'                      -3      - Some other thing went wrong!!
'Notes:
'This function will import a 2-dimensional array to a collection object.  For each row the
'first column is added as the item and the second column is used as its key.
    Public Function TwoDArrayToCollection(ByVal objArray As Object, ByVal cl As Collection) As Short
        On Error GoTo ImportErr

        If Not IsArray(objArray) Then Return -1
        ' A Nothing collection fails this test and returns -2.
        If Not TypeOf (cl) Is Collection Then Return -2

        Dim intRows As Integer, intRow As Integer, intCol As Integer

        ' The lower bound of dimension 1 is used both as the first row and as the item column, and
        ' the key comes from the next column. The array's second dimension must therefore start at
        ' the same bound.
        intCol = LBound(objArray, 1)
        intRows = UBound(objArray, 1)

        For intRow = intCol To intRows
            ' A duplicate key raises an error and returns -3, and rows added before it stay in the
            ' collection.
            cl.Add(objArray(intRow, intCol), objArray(intRow, intCol + 1))
        Next

        Return 1

ImportErr:
        Return -3
    End Function

End Class
