Option Compare Text
Option Explicit On

Imports ADODB
Partial Public Class Excel

    ''' <summary>
    ''' This function reads some attributes from a cell or cell range, including:
    ''' value, text, font name, font color, font size, font underline, cell pattern, cell color and number format.
    ''' These values are stored in the 2nd parameter, which receives a 2D array with
    ''' 9 rows and 2 columns. If the GetCellProperties() method is successful, the properties are read
    ''' into this array. Column 0 holds the name of the property, column 1 its value:
    '''
    ''' (0,x)     Value
    ''' (1,x)     Text
    ''' (2,x)     Font
    ''' (3,x)     FontColor
    ''' (4,x)     FontSize
    ''' (5,x)     FontUnderline
    ''' (6,x)     Pattern
    ''' (7,x)     Color
    ''' (8,x)     NumberFormat
    ''' </summary>
    ''' <param name="strRange">Cell range to read (<- IN)</param>
    ''' <param name="objArray">Array to receive attributes (<- OUT)</param>
    ''' <returns>Returns 1 if successful, negative if error</returns>
    Public Function GetCellProperties(ByVal strRange As String, ByRef objArray As Object) As Short

        ' Errors are suppressed here so that a failed Activate can be detected through Err.Number
        ' and returned as -2 instead of being raised.
        On Error Resume Next

        ' Make sure Excel is up
        If IsExcelUp() = False Then
            ' Return codes: -1 means Excel is not up, -2 means the workbook could not be
            ' activated, -3 means the array variable has the wrong type, -4 means a property read
            ' failed.
            GetCellProperties = -1
            Exit Function
        End If

        ' Make sure workbook and worksheet are active
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            GetCellProperties = -2
            Exit Function
        End If

        ' Every property read after this point jumps to the handler on failure. By then objArray
        ' has already been replaced, so the caller may receive a partly filled array along with
        ' -4.
        On Error GoTo ErrorHandler

        ' CHECK THE TYPE OF THE PASSED ARRAY VARIABLE -------------------------------
        If VarType(objArray).ToString <> "Object" Then
            GetCellProperties = -3
            Exit Function
        End If

        ' ALLOCATE ARRAY MEMORY ------------------------------------------------------
        objArray = New Object(8, 1) {}

        objArray(0, 0) = "Value"
        objArray(0, 1) = objWorksheet.Range(strRange).Value()

        objArray(1, 0) = "Text"
        objArray(1, 1) = objWorksheet.Range(strRange).Text()

        objArray(2, 0) = "Font"
        objArray(2, 1) = objWorksheet.Range(strRange).Font.Name()

        objArray(3, 0) = "FontColor"
        objArray(3, 1) = objWorksheet.Range(strRange).Font.Color()

        objArray(4, 0) = "FontSize"
        objArray(4, 1) = objWorksheet.Range(strRange).Font.Size

        objArray(5, 0) = "FontUnderline"
        objArray(5, 1) = objWorksheet.Range(strRange).Font.Underline()

        objArray(6, 0) = "Pattern"
        objArray(6, 1) = objWorksheet.Range(strRange).Interior.Pattern()

        objArray(7, 0) = "Color"
        objArray(7, 1) = objWorksheet.Range(strRange).Interior.Color()

        objArray(8, 0) = "NumberFormat"
        objArray(8, 1) = objWorksheet.Range(strRange).NumberFormat()

        ' Returns 1 only after all nine reads have succeeded.
        GetCellProperties = 1
        Exit Function

ErrorHandler:
        GetCellProperties = -4
        Exit Function

    End Function


    ''' <summary>
    '''   This function returns the text of a cell or cell range.
    '''   If a range is specified, only the text in the upper left
    '''   cell can be read. Numbers and dates are returned as strings,
    '''   i.e. as they appear in the cell.
    ''' </summary>
    ''' <param name="strRange">the cell to get values from</param>
    ''' <returns>Returns the text of the cell as a string</returns>
    Public Function GetCellText(ByVal strRange As String) As String

        On Error Resume Next

        ' MAKE SURE EXCEL IS UP 
        If (IsExcelUp() = False) Then
            ' Errors come back as strings beginning with "#ERR", so a cell whose text starts that
            ' way cannot be told apart from a failure.
            GetCellText = "#ERR - Excel not active."
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            GetCellText = "#ERR - No workbook."
            Exit Function
        End If

        'ERROR CHECK FOR OBJECTS
        If Err.Number <> 0 Then
            GetCellText = "#ERR - Unknown error."
            Exit Function
        End If
        'The line below that starts with "GetCellText" uses the object objWorksheet,
        'the "Range" method and the "Text" property.
        GetCellText = objWorksheet.Range(strRange).Text
    End Function


    ''' <summary>
    '''   This function returns the value of a cell or cell range.
    ''' </summary>
    Public Function GetCellValue(ByVal strRange As String) As Object

        On Error Resume Next

        ' Make sure Excel is up
        If IsExcelUp() = False Then
            GetCellValue = "#ERR - Excel not active."
            Exit Function
        End If

        ' Make sure workbook and worksheet are active
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            GetCellValue = "#ERR - No workbook."
            Exit Function
        End If

        'ERROR CHECK FOR OBJECTS
        If Err.Number <> 0 Then
            GetCellValue = "#ERR - Unknown error."
            Exit Function
        End If

        ' For a multi-cell range Excel returns a 2D array of values. Errors are suppressed on this
        ' line, so an invalid range returns Nothing instead of an "#ERR" string. Callers must
        ' check both the type and the "#ERR" prefix.
        GetCellValue = objWorksheet.Range(strRange).Value
    End Function

    ''' <summary>
    ''' This function creates a new workbook in its own Excel instance and saves it
    ''' under the given file name, with the optional passwords. The workbook is closed
    ''' and Excel is shut down afterwards.
    ''' </summary>
    Public Function CreateWorkbook(ByVal strWorkbook As String, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "") As Short

        'ERROR CHECK FOR OBJECTS
        On Error GoTo ErrorHandler
        ' These locals shadow the class fields, so this method runs its own Excel instance and
        ' never changes the workbook or worksheet that the other methods use.
        Dim objExcel, objWorkbook
        objExcel = CreateObject("Excel.Application")

        ' CREATE NEW WORKBOOK --------------------------------------------------------
        objWorkbook = objExcel.Workbooks.Add()

        ' CHANGE WORKBOOK TO PASSED FILENAME -----------------------------------------
        objWorkbook.SaveAs(fileName:=strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
        ' The file was just written by SaveAs, so closing without saving loses nothing.
        objWorkbook.Close(False)  'False closes workbook without saveing
        objExcel.Quit()

        ' Both references are dropped and then collected, and finalizers are awaited, so the COM
        ' wrappers are released and the Excel process started above can exit.
        objWorkbook = Nothing
        objExcel = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()

        CreateWorkbook = 1
        Exit Function

        ' HANDLE ERRORS --------------------------------------------------------------
ErrorHandler:

        ' Cleanup errors are ignored so that the caller always gets -1 and the cleanup steps after
        ' a failure still run.
        On Error Resume Next

        ' The handler can be reached before CreateObject or Workbooks.Add succeeded, so either
        ' reference may still be Nothing here.
        If objWorkbook IsNot Nothing Then
            objWorkbook.Close(False)

            objWorkbook = Nothing
        End If

        If objExcel IsNot Nothing Then
            objExcel.Quit()

            objExcel = Nothing
        End If

        GC.Collect()
        GC.WaitForPendingFinalizers()

        CreateWorkbook = -1
        Exit Function

    End Function

    ''' <summary>
    ''' This function saves the active workbook to a file. If a file already exists 
    ''' with the same name, a prompt appears regarding overwriting the file.
    ''' </summary>
    Public Function SaveWorkbook(Optional ByVal strWorkbook As String = "", Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "") As Short

        On Error Resume Next

        ' MAKE SURE EXCEL IS UP 
        If (IsExcelUp() = False) Then
            SaveWorkbook = -1
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SaveWorkbook = -2
            Exit Function
        End If

        ' CHECK TO SEE IF WORKBOOK HAS BEEN PASSED -----------------------------------

        If Len(strWorkbook) Then
            objWorkbook.SaveAs(fileName:=strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

            ' Refresh the references to the active workbook and worksheet -------------

            objWorkbook = objExcel.ActiveWorkbook()
            objWorksheet = objWorkbook.ActiveSheet()
        Else
            ' IF NOT SAVE WITH EXISTING WORKBOOK NAME ------------------------------------
            objWorkbook.Save()
        End If

        ' This check covers SaveAs, Save and the refresh of the references, because errors are
        ' only suppressed until here.
        If Err.Number <> 0 Then  ' ASSUME ERROR IS A SAVE ERROR 
            SaveWorkbook = -3
            Exit Function
        End If

        SaveWorkbook = 1
        Exit Function

    End Function

    ''' <summary>
    '''   This function sets a worksheet's background image. The background is simply the 
    '''   image or picture specified in the strFile parameter. Setting a background does
    '''   not change any information on the worksheet, it only sets the image that will
    '''   be used as the background.
    ''' </summary>
    ''' <param name="strFile">Filename and path of image to use as background</param>
    ''' <returns>Returns 1 if successful, negative if error</returns>
    Public Function SetBackgroundPicture(ByVal strFile As String) As Short

        On Error Resume Next

        ' MAKE SURE EXCEL IS UP 
        If IsExcelUp() = False Then
            SetBackgroundPicture = -1
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetBackgroundPicture = -2
            Exit Function
        End If

        On Error GoTo ErrorHandler

        ' Errors are no longer suppressed here, so a missing or unreadable image file returns -3.
        objWorksheet.SetBackgroundPicture(strFile)

        SetBackgroundPicture = 1
        Exit Function

ErrorHandler:
        SetBackgroundPicture = -3
        Exit Function

    End Function

    ''' <summary>
    ''' This function sets the worksheet to black and white mode. When
    ''' blnBlackAndWhite = True, printing in black and white (as opposed to color)
    ''' is enabled. That is, all colors are converted to black, white or gray.
    ''' </summary>
    Public Function SetBlackAndWhite(ByVal blnBlackAndWhite As Boolean) As Short

        On Error Resume Next

        'MAKE SURE EXCEL IS UP
        If (IsExcelUp() = False) Then
            SetBlackAndWhite = -1
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If (Err.Number <> 0) Then
            SetBlackAndWhite = -2
            Exit Function
        End If

        'ERROR CHECK FOR OBJECTS
        objWorksheet.PageSetup.BlackAndWhite = blnBlackAndWhite

        ' Assigning the property is the only step that can fail here, so -3 means the page setup
        ' rejected the value.
        If Err.Number <> 0 Then
            SetBlackAndWhite = -3
            Exit Function
        End If

        SetBlackAndWhite = 1
    End Function

    ''' <summary>
    '''  Sets the borders on the specified cell range.
    '''  Valid values for intBorderIndex are:
    '''
    '''  XValue      Represents
    '''
    '''  5           Diagonal border from top left to bottom right
    '''  6           Diagonal border from bottom left to top right
    '''  7           Left border of range
    '''  8           Right border of range
    '''  9           Top border of range
    '''  10          Bottom border of range
    '''  11          Interior vertical borders of the range (except outline borders)
    '''  12          Interior horizontal borders of the range (except outline borders)
    ''' </summary>
    ''' <returns>Returns 1 if successful, negative if error</returns>
    Public Function SetBorder(ByVal strRange As String, ByVal intBorderIndex As Excel.BorderType, Optional ByVal intColor As Integer = 0, Optional ByVal intLineStyle As Excel.LineStyleType = Excel.LineStyleType.xloContinuous, Optional ByVal intWeight As Excel.WeightType = Excel.WeightType.xloHairline) As Short

        On Error Resume Next

        ' MAKE SURE EXCEL IS UP 
        If IsExcelUp() = False Then
            SetBorder = -1
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetBorder = -2
            Exit Function
        End If

        ' BEGIN OBJECT-BASED CODE ====================================================

        If CInt(intBorderIndex) < 5 Or CInt(intBorderIndex) > 12 Then
            ' Any index outside 5 to 12 is replaced by xlDiagonalDown instead of being rejected,
            ' so such input still returns 1.
            intBorderIndex = Excel.BorderType.xloDiagonalDown
        End If


        ' Only the single edge chosen by intBorderIndex is changed. The other borders of the range
        ' keep their settings.
        With objWorksheet.Range(strRange).Borders(intBorderIndex)
            .LineStyle = intLineStyle
            .Weight = intWeight
            .Color = intColor
        End With

        ' HANDLE ERRORS --------------------------------------------------------------
        If Err.Number Then  ' ASSUME ERROR IS A SYNTAX ERROR 
            SetBorder = -3
            Exit Function
        End If

        SetBorder = 1
    End Function

    ''' <summary>
    '''   This function sets all borders of a cell range at once.
    ''' </summary>
    Public Function SetBorders(ByVal strRange As String, Optional ByVal intColor As Integer = 0, Optional ByVal intLineStyle As Excel.LineStyleType = Excel.LineStyleType.xloContinuous, Optional ByVal intWeight As Excel.WeightType = Excel.WeightType.xloHairline) As Short

        On Error Resume Next

        ' MAKE SURE EXCEL IS UP 
        If (IsExcelUp() = False) Then
            SetBorders = -1
            Exit Function
        End If

        ' MAKE SURE WORKBOOK AND WORKSHEET ARE ACTIVE
        objWorkbook.Activate()

        If Err.Number <> 0 Then
            SetBorders = -2
            Exit Function
        End If

        'ERROR CHECK FOR OBJECTS
        With objWorksheet.Range(strRange).Borders
            .LineStyle = intLineStyle
            .Weight = intWeight
            .Color = intColor
        End With

        ' HANDLE ERRORS --------------------------------------------------------------
        If Err.Number Then  ' ASSUME ERROR IS A SYNTAX ERROR 
            SetBorders = -3
            Exit Function
        End If

        SetBorders = 1
    End Function


End Class
