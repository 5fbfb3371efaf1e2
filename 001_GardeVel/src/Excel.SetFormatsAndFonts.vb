Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB
Partial Public Class Excel

    '   -------------------------------------------------------------------------------
    '   SetCalculation
    '   Handles Excel Calculation method
    '   -------------------------------------------------------------------------------
    Public Function SetCalculation(ByVal intCalculation As CalcType, Optional ByVal objWBook As Object = Nothing) As Short

        ' With Resume Next, a failing COM call does not stop the function. Err.Number is checked
        ' after each step so the first failing step decides which negative code is returned.
        On Error Resume Next

        Dim bWook As Boolean
        Dim iType As Short

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetCalculation = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        ' Every setter activates objWorkbook first, and a failure here is always reported as -2,
        ' before any formatting is attempted.
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetCalculation = -2
            Exit Function
        End If

        'Make sure we are setting an appropriate property for this
        'item type
        If intCalculation < 0 Or intCalculation > 3 Then
            ' An out-of-range mode is replaced with automatic calculation rather than returning an
            ' error.
            intCalculation = CalcType.xloAutomatic
        End If

        'If a name or number is sent then....
        If objWBook = Nothing Then
            bWook = False
        Else

            ' VarType 8 is a String and 3 is a 32-bit Integer. A Short or Double workbook index
            ' therefore falls to Case Else and the active workbook is used instead.
            iType = VarType(objWBook)

            Select Case iType
                Case 8 'String type
                    ' An empty name counts as no workbook, so the active workbook is used.
                    If Len(objWBook) > 0 Then
                        bWook = True
                    Else
                        bWook = False
                    End If

                Case 3 'Numeric type
                    ' Zero or negative indexes count as no workbook, so the active workbook is
                    ' used.
                    If objWBook > 0 Then
                        bWook = True
                    Else
                        bWook = False
                    End If

                Case Else 'All types NOT handled by above
                    bWook = False


            End Select

        End If
        'Set objects as needed
        Dim objBook As Object
        If bWook Then
            ' Workbooks() looks the book up by name or by 1-based index. An unknown name or an
            ' index past the open count raises an error, which ends up as -3 below.
            objBook = objExcel.Workbooks(objWBook)
            ' Calculation belongs to the Application object, so the mode applies to the whole
            ' Excel instance, not just the named workbook.
            objBook.Application.Calculation = intCalculation
        Else
            objWorkbook.Application.Calculation = intCalculation
        End If
        ' -3 covers both a workbook that could not be found and a mode that Excel refused.
        If Err.Number <> 0 Then
            '-3: Error trying to set new Calculation setting
            SetCalculation = -3
            Exit Function
        End If

        'Success
        SetCalculation = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetCellFormats
    '   Handles excel Cell Format property (e.g. other than General, scientific, etc.)
    '   -------------------------------------------------------------------------------
    Public Function SetCellFormats(ByVal strRange As String, ByVal strFormat As String) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetCellFormats = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetCellFormats = -2
            Exit Function
        End If

        ' strFormat is an Excel number format code such as "0.00" or "#,##0". A code Excel refuses
        ' returns -3.
        objWorksheet.Range(strRange).NumberFormat = strFormat
        If Err.Number <> 0 Then
            '-3: Failed to change the Cell Format for the selected range
            SetCellFormats = -3
            Exit Function
        End If

        'Success
        SetCellFormats = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetColor
    '   Handles Excel cells background color
    '   -------------------------------------------------------------------------------
    Public Function SetColor(ByVal strRange As String, ByVal intColor As Integer) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetColor = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetColor = -2
            Exit Function
        End If

        ' Excel colours are packed as red + green*256 + blue*65536. For example, pure red is 255
        ' and pure blue is 16711680.
        objWorksheet.Range(strRange).Interior.Color = intColor
        If Err.Number <> 0 Then
            '-3: Failed to change the background color for the selected range
            SetColor = -3
            Exit Function
        End If

        'Success
        SetColor = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetColumnPageBreak
    '   Handles excel column PageBreak (xlAuto, xlManual)
    '   -------------------------------------------------------------------------------
    Public Function SetColumnPageBreak(ByVal intCol As ColType, ByVal intPageBreak As PageBreakType) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetColumnPageBreak = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetColumnPageBreak = -2
            Exit Function
        End If
        ' Only the range 0 to 256 is screened here. Any index Excel itself refuses is reported as
        ' -4 after the call.
        If intCol < 0 Or intCol > MAX_COLS Then
            'ERROR: Invalid column ID passed
            SetColumnPageBreak = -3
            Exit Function
        End If

        ' A numeric index selects the column by its 1-based position, where 1 is column A.
        objWorksheet.Columns(intCol).PageBreak() = intPageBreak
        If Err.Number <> 0 Then
            '-4: Failed to set the requested column PageBreak setting
            SetColumnPageBreak = -4
            Exit Function
        End If

        'Success
        SetColumnPageBreak = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetColumnWidth
    '   Handles excel Column Width property (0 - 255)
    '   -------------------------------------------------------------------------------
    Public Function SetColumnWidth(ByVal intCol As ColType, ByVal intWidth As Integer) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetColumnWidth = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetColumnWidth = -2
            Exit Function
        End If
        ' Only the column index is screened here. The width is passed through unchecked, and a
        ' width Excel refuses is reported as -4.
        If intCol < 0 Or intCol > MAX_COLS Then
            'ERROR: Invalid column ID passed
            SetColumnWidth = -3
            Exit Function
        End If

        objWorksheet.Columns(intCol).ColumnWidth() = intWidth
        If Err.Number <> 0 Then
            '-4: Failed to set the requested column width
            SetColumnWidth = -4
            Exit Function
        End If

        'Success
        SetColumnWidth = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFont
    '   Handles Excel font to be used
    '   -------------------------------------------------------------------------------
    Public Function SetFont(ByVal strRange As String, ByVal strFontName As String) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFont = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFont = -2
            Exit Function
        End If

        objWorksheet.Range(strRange).Font.Name = strFontName
        If Err.Number <> 0 Then
            '-3: Failed to change the font for the selected range
            SetFont = -3
            Exit Function
        End If

        'Success
        SetFont = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFontColor
    '   Handles Excel font color
    '   -------------------------------------------------------------------------------
    Public Function SetFontColor(ByVal strRange As String, ByVal intColor As Integer) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFontColor = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFontColor = -2
            Exit Function
        End If

        ' The colour uses the same packing as the background: red + green*256 + blue*65536.
        objWorksheet.Range(strRange).Font.Color = intColor
        If Err.Number <> 0 Then
            '-3: Failed to change the font color for the selected range
            SetFontColor = -3
            Exit Function
        End If

        'Success
        SetFontColor = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFontSize
    '   Handles Font size in Excel
    '   -------------------------------------------------------------------------------
    Public Function SetFontSize(ByVal strRange As String, ByVal intFontSize As Integer) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFontSize = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFontSize = -2
            Exit Function
        End If
        If intFontSize < 8 Or intFontSize > 72 Then
            ' Out-of-range sizes are reset to 8 rather than clamped. For example, 100 becomes 8,
            ' not 72.
            intFontSize = 8
        End If

        objWorksheet.Range(strRange).Font.Size = intFontSize
        If Err.Number <> 0 Then
            '-3: Failed to change the font size for the selected range
            SetFontSize = -3
            Exit Function
        End If

        'Success
        SetFontSize = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFontSpecial
    '   Handles Font special categories in Excel
    '   -------------------------------------------------------------------------------
    Public Function SetFontSpecial(ByVal strRange As String, ByVal intFontSpecial As FontSpecialType, ByVal blnSetting As Boolean) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFontSpecial = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFontSpecial = -2
            Exit Function
        End If

        'Change the effect if needed
        If intFontSpecial < 0 Or intFontSpecial > 2 Then
            ' An invalid effect falls back to strikethrough. An out-of-range value with blnSetting
            ' True therefore switches strikethrough on or off.
            intFontSpecial = FontSpecialType.xloStrikethrough
        End If

        'Set the appropriate
        Select Case intFontSpecial

            Case FontSpecialType.xloStrikethrough

                objWorksheet.Range(strRange).Font.Strikethrough = blnSetting

            Case FontSpecialType.xloSubscript

                objWorksheet.Range(strRange).Font.Subscript = blnSetting

            Case FontSpecialType.xloSuperscript

                objWorksheet.Range(strRange).Font.Superscript = blnSetting

        End Select

        ' A single check follows whichever effect was set, so any failure in the Select returns
        ' -3.
        If Err.Number <> 0 Then
            '-3: Failed to change the font special setting for the selected range
            SetFontSpecial = -3
            Exit Function
        End If

        'Success
        SetFontSpecial = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFontStyle
    '   Handles bolding, Italics, etc. Font Style for Excel
    '   -------------------------------------------------------------------------------
    Public Function SetFontStyle(ByVal strRange As String, ByVal intFontStyle As FontType) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFontStyle = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFontStyle = -2
            Exit Function
        End If

        'Change Font Style here
        If intFontStyle < 0 Or intFontStyle > 3 Then
            ' An invalid style is treated as Regular, which clears both bold and italic.
            intFontStyle = FontType.xloRegular
        End If

        Select Case intFontStyle

            Case FontType.xloRegular

                ' Only Regular clears anything. Bold leaves Italic as it was, and Italic leaves
                ' Bold as it was, so calling Italic and then Bold gives bold italic.
                objWorksheet.Range(strRange).Font.Bold = False
                objWorksheet.Range(strRange).Font.Italic = False

            Case FontType.xloBold

                objWorksheet.Range(strRange).Font.Bold = True

            Case FontType.xloItalic

                objWorksheet.Range(strRange).Font.Italic = True

            Case FontType.xloBoldItalic

                objWorksheet.Range(strRange).Font.Bold = True
                objWorksheet.Range(strRange).Font.Italic = True

        End Select

        ' Bold and BoldItalic make two calls each. If either call fails, the result is -3, even
        ' though the other change may already have been applied.
        If Err.Number <> 0 Then
            '-3: Failed to change the font style for the selected range
            SetFontStyle = -3
            Exit Function
        End If

        'Success
        SetFontStyle = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFontUnderline
    '   Handles Font Underline feature in Excel
    '   -------------------------------------------------------------------------------
    Public Function SetFontUnderline(ByVal strRange As String, ByVal intFontUnderline As UnderlineType) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFontUnderline = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFontUnderline = -2
            Exit Function
        End If

        ' The underline value is not range-checked here. A value Excel refuses is reported as -3.
        objWorksheet.Range(strRange).Font.Underline = intFontUnderline
        If Err.Number <> 0 Then
            '-3: Failed to change the font underline setting for the selected range
            SetFontUnderline = -3
            Exit Function
        End If

        'Success
        SetFontUnderline = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetFooter
    '   Handles excel print Footer
    '   -------------------------------------------------------------------------------
    Public Function SetFooter(ByVal strFooter As String, ByVal intFooter As FooterType) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetFooter = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetFooter = -2
            Exit Function
        End If
        ' Unlike the font and calculation setters, an invalid footer position is rejected here
        ' with -3 instead of being replaced by a default.
        If intFooter < 0 Or intFooter > 2 Then
            'ERROR invalid footer position
            SetFooter = -3
            Exit Function
        End If

        'Set Footer appropriately
        Select Case intFooter

            Case FooterType.xloFooterLeft
                ' The footer text is passed as is, so Excel header and footer codes in strFooter
                ' are interpreted by Excel.
                objWorksheet.PageSetup.LeftFooter = strFooter

            Case FooterType.xloFooterCenter
                objWorksheet.PageSetup.CenterFooter = strFooter

            Case FooterType.xloFooterRight
                objWorksheet.PageSetup.RightFooter = strFooter

        End Select

        If Err.Number <> 0 Then
            '-4: Failed to set the excel print footer to the sheet
            SetFooter = -4
            Exit Function
        End If

        'Success
        SetFooter = 1

    End Function
    '   -------------------------------------------------------------------------------
    '   SetGridLines
    '   Handles excel GridLine setting
    '   -------------------------------------------------------------------------------
    Public Function SetGridLines(ByVal blnGridLines As Boolean) As Short

        On Error Resume Next

        'Make Sure Excel is up and running
        If Not IsExcelUp() Then
            '-1: Excel not up and running
            SetGridLines = -1
            Exit Function
        End If

        'Return focus to Excel
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            '-2: Failed to return focus to spreadsheet
            SetGridLines = -2
            Exit Function
        End If

        ' A failure here returns -4. This function never returns -3.
        objWorksheet.PageSetup.PrintGridlines = blnGridLines
        If Err.Number <> 0 Then
            '-4: Failed to set the excel print gridlines setting for the sheet
            SetGridLines = -4
            Exit Function
        End If

        'Success
        SetGridLines = 1

    End Function
End Class
