Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Reflection


Partial Public Class Excel

#Region "Excel Method TwoDArrayToText"
    Public Function TwoDArrayToText(ByVal objArray As Object, ByRef strText As String, ByVal strDelimiter As String, ByRef strEndOfRowChar As String, Optional ByVal blnQuotes As Boolean = False) As Short

        'Purpose  : Copies an existing array to the text parameter. Each item in the text is separated by a delimiter.
        '           If quotes are used, then each item in the array is enclosed in quotes

        'Inputs   : Pointer to Array, delimiter, end of row characters
        'Outputs  : Pointer to text (passed ByRef)
        'Returns  : 1 on success, a negative code on failure

        On Error GoTo ErrorHandler

        ' A non-array returns -1 and leaves strText unchanged.
        If Not (IsArray(objArray)) Then Return -1

        Dim intRow, intCol, intUBoundRow, intUBoundCol, intLBoundCol As Integer
        Dim objNewText As New System.Text.StringBuilder

        intLBoundCol = LBound(objArray, 2)
        intUBoundCol = UBound(objArray, 2)
        ' This holds the upper column bound, so the end-of-row text goes after the last column of
        ' every row, including the last row. For a 2x3 array with delimiter "," the result is
        ' a,b,c<CRLF>d,e,f<CRLF>.
        intUBoundRow = intUBoundCol

        ' A delimiter made only of spaces also counts as blank, so a single space becomes a tab.
        If Len(Trim(strDelimiter)) = 0 Then strDelimiter = vbTab
        ' strEndOfRowChar is ByRef, so when it is blank the caller's variable is also set to CRLF.
        If Len(Trim(strEndOfRowChar)) = 0 Then strEndOfRowChar = vbCrLf

        'Copy to text
        For intRow = LBound(objArray, 1) To UBound(objArray, 1)
            For intCol = intLBoundCol To intUBoundCol
                objNewText.Append(IIf(blnQuotes = True, Chr(34), ""))
                objNewText.Append(CStr(objArray(intRow, intCol)))
                objNewText.Append(IIf(blnQuotes = True, Chr(34), ""))
                objNewText.Append(IIf(intCol = intUBoundRow, strEndOfRowChar, strDelimiter))
            Next intCol
        Next intRow

        strText = objNewText.ToString()
        objNewText = Nothing
        Return 1


' Any conversion or indexing error returns -2, and strText keeps its previous value.
ErrorHandler:
        objNewText = Nothing
        Return -2
    End Function
#End Region

#Region "Excel Method TwoDArrayToListView"
    Public Function TwoDArrayToListView(ByVal objArray As Object, ByVal lv As Object, Optional ByVal objSelectItems As Object = Nothing) As Short

        'Purpose  : Populates a listview control from a two dimensional array. The first column of each
        '           row becomes the item text and the remaining columns become its subitems. The items
        '           named in the selection parameter are then selected

        'Inputs   : Pointer to TwoDArray, control name, item text or array of item texts to select
        'Outputs  : Pointer to listview control object filled with the array data
        'Returns  : 1 on success, a negative code on failure

        On Error GoTo ErrorHandler

        Dim objItem As Object
        Dim intRows, intCols As Integer

        If Not (IsArray(objArray)) Then Return -1

        'Populate rows from the array
        For intRows = LBound(objArray, 1) To UBound(objArray, 1)
            ' The item text is read from the first column, whatever the array's lower bound. Rows
            ' are appended to any items already in the list.
            objItem = lv.Items.Add(objArray(intRows, LBound(objArray, 2)))

            'Loop through columns in the array and populate listview columns
            For intCols = LBound(objArray, 2) + 1 To UBound(objArray, 2) Step 1
                ' Subitems start one past the lower column bound, so column 0 is never repeated as
                ' a subitem.
                objItem.SubItems.Add(objArray(intRows, intCols))
            Next intCols
        Next intRows

        'Now, refocus the listview
        lv.Focus()

        'Select 'selected' items in listview
        If IsArray(objSelectItems) Then 'an array of items, String or Object
            ' Every item already in the list is searched, not only the added rows. Only the first
            ' item whose text matches each entry is selected.
            For intRows = 0 To UBound(objSelectItems)
                For intCols = 0 To lv.Items.Count() - 1
                    If StrComp(objSelectItems(intRows), lv.Items(intCols).Text) = 0 Then
                        lv.Items(intCols).Selected = True
                        Exit For
                    End If
                Next intCols
            Next intRows
        Else
            ' An empty text selects nothing.
            If Len(objSelectItems) Then
                For intRows = 0 To (lv.Items.Count() - 1)
                    If StrComp(objSelectItems, lv.Items(intRows).Text) = 0 Then
                        lv.Items(intRows).Selected = True
                        Exit For
                    End If
                Next intRows
            End If
        End If

        'Done
        Return 1

ErrorHandler:
        Return -2
    End Function
#End Region

#Region "Excel Method TreeViewToExcel"
    Public Function TreeViewToExcel(ByVal tv As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal blnSuppressRows As Boolean = False) As Short

        'Purpose  : Copies the treeview Control from the specified intRow and intCol of excel spreadsheet
        'Inputs   : Pointer to treeview control, first row and column to which the data is to be populated
        'Outputs  : None
        'Returns  : 1 on success, a negative code on failure

        Dim objNode As System.Windows.Forms.TreeNode

        ' Resume Next lets a failed Activate be seen through Err.Number and returned as -2.
        On Error Resume Next
        If Not (IsExcelUp()) Then Return -1
        'Activate current Workbook in case the user has clicked on the toolbar after
        'the focus moved elsewhere
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        ' Valid positions are rows 1 to MAX_ROWS and columns 1 to 256. Anything outside returns -3
        ' before any cell is written.
        If (intRow < 1 Or intCol < 1) Or (intRow > MAX_ROWS) Or (intCol > MAX_COLS) Then
            Return -3
        End If

        ' From here on, an error inside the recursion jumps to the handler and returns -4.
        On Error GoTo ErrorHandler

        'Loop through each node at 0 index and recurively add its children
        For Each objNode In tv.Nodes
            PrintRecursive(objNode, intRow, intCol, blnSuppressRows)
        Next objNode
        intIndentLevel = 0 'reset level so that 2nd, 3rd time and so on things are well

        Return 1
ErrorHandler:
        intIndentLevel = 0 'reset level
        Return -4
    End Function
#End Region

#Region "Excel Method PrintPreview"
    Public Function PrintPreviewRange(ByVal strRange As String, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short

        'Purpose  : Selects a range and print previews it. It also makes sure that the focus reverts to the previous form.
        'Inputs   : Named range, switch to excel flag, caption of the calling form
        'Outputs  : Print preview range
        'Returns  : 1 on success, a negative code on failure

        On Error Resume Next
        'Make sure that excel is up and running before we do anything
        If Not (IsExcelUp()) Then Return -1

        'Activate current Workbook in case the user has clicked on the toolbar
        'after the focus moved elsewhere
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'remember where the focus is....if Excel just got started, the caption will bring up the default caption
        'this is important, remember!
        AppActivate(objExcel.Caption)

        'select the range and print preview it
        objWorksheet.Range(strRange).PrintPreview()

        ' Switching to Excel takes precedence over the form caption. With neither set, the focus
        ' stays wherever the preview left it.
        If blnSwitchToExcel Then 'switch the focus back to the excel application
            AppActivate(objExcel.Caption)
        ElseIf Len(strFormCaption) Then
            AppActivate(strFormCaption)
        End If

        ' Under Resume Next, execution continues past a failure. That includes an unknown range
        ' name or an AppActivate caption that matches no window. The leftover Err.Number is
        ' reported here as -3.
        If Err.Number Then
            Return -3
        End If

        Return 1
    End Function

    Public Function PrintPreviewWorkbook(Optional ByVal objWBook As Object = Nothing, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short

        'Purpose  : selects the xl workbook collection and print previews it. If an index or Name is sent, then we print preview
        '           that workbook. Otherwise we print preview the current workbook
        'Inputs   : An index/name of the workbook to print preview
        'Outputs  : Print preview workbook
        'Returns  : 1 on success, a negative code on failure

        Dim blnHasWB As Boolean
        Dim intVBType As Short

        On Error Resume Next
        'Make sure that excel is up and running before we do anything
        If Not (IsExcelUp()) Then Return -1

        'Activate current Workbook in case the user has clicked on the toolbar after
        'the focus moved elsewhere
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'First, select the requested workbook by index/name
        If objWBook = Nothing Then
            blnHasWB = False
        Else
            ' VarType 8 is String (a name) and 3 is Integer (an index). Any other type, such as
            ' Short or Double, falls back to the current workbook.
            intVBType = VarType(objWBook)
            Select Case intVBType
                Case 8
                    If Len(objWBook) > 0 Then
                        blnHasWB = True
                    Else
                        blnHasWB = False
                    End If
                Case 3
                    ' An index of zero or less previews the current workbook.
                    If objWBook > 0 Then
                        blnHasWB = True
                    Else
                        blnHasWB = False
                    End If
                Case Else
                    blnHasWB = False
            End Select
        End If

        'Select requested Workbook
        Dim objTempWorkbook As Object
        If blnHasWB Then
            ' If no workbook matches, Resume Next leaves objTempWorkbook unset. The calls that
            ' follow then fail and the function returns -3.
            objTempWorkbook = objExcel.Workbooks(objWBook)
            objTempWorkbook.Activate()
            'remember where the focus is....if Excel just got started, the caption will bring up the default caption
            'this is important, remember!
            AppActivate(objExcel.Caption)

            'print preview the new workbook
            objTempWorkbook.PrintPreview()
        Else
            'remember where the focus is....if Excel just got started, the caption will bring up the default caption
            'this is important, remember!
            AppActivate(objExcel.Caption)
            'print preview the current workbook
            objWorkbook.PrintPreview()
        End If

        'set focus to the calling form
        If blnSwitchToExcel Then 'switch the focus back to the excel application
            AppActivate(objExcel.Caption)
        ElseIf Len(strFormCaption) Then
            AppActivate(strFormCaption)
        End If

        ' This also catches errors raised by the preview or AppActivate calls above, because Err
        ' is never cleared after the activation check.
        If Err.Number Then
            Return -3
        End If

        Return 1
    End Function

    Public Function PrintPreviewWorksheet(Optional ByVal objWSheet As Object = Nothing, Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strFormCaption As String = "") As Short

        'Purpose  : selects the xl worksheet collection and print previews it. If an index or Name is sent, then we print preview
        '           that worksheet. Otherwise we print preview the current worksheet
        'Inputs   : An index/name of the worksheet to print preview
        'Outputs  : Print preview worksheet
        'Returns  : 1 on success, a negative code on failure

        Dim blnHasWS As Boolean
        Dim intVBType As Short

        On Error Resume Next
        'Make sure that excel is up and running before we do anything
        If Not (IsExcelUp()) Then Return -1

        'Activate current Workbook in case the user has clicked on the toolbar after
        'the focus moved elsewhere
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        'First, select the requested worksheet by index/name
        If objWSheet = Nothing Then
            blnHasWS = False
        Else
            ' The same type rules as PrintPreviewWorkbook apply: a non-empty String name or a
            ' positive Integer index. Anything else uses the current worksheet.
            intVBType = VarType(objWSheet)
            Select Case intVBType
                Case 8
                    If Len(objWSheet) > 0 Then
                        blnHasWS = True
                    Else
                        blnHasWS = False
                    End If
                Case 3
                    If objWSheet > 0 Then
                        blnHasWS = True
                    Else
                        blnHasWS = False
                    End If
                Case Else
                    blnHasWS = False
            End Select
        End If

        'Select requested worksheet
        Dim objTempWorksheet As Object
        If blnHasWS Then
            ' The name or index is looked up only within objWorkbook, not within whichever
            ' workbook Excel has active.
            objTempWorksheet = objWorkbook.Worksheets(objWSheet)
            objTempWorksheet.Activate()
            'remember where the focus is....if Excel just got started, the caption will bring up the default caption
            'this is important, remember!
            AppActivate(objExcel.Caption)

            'print preview the new worksheet
            objTempWorksheet.PrintPreview()
        Else
            'print preview the current worksheet
            objWorksheet.Activate()

            'remember where the focus is....if Excel just got started, the caption will bring up the default caption
            'this is important, remember!
            AppActivate(objExcel.Caption)

            ' objWorksheet is activated first so that the preview shows the sheet held by this
            ' class.
            objWorksheet.PrintPreview()
        End If

        'set focus to the calling form
        If blnSwitchToExcel Then 'switch the focus back to the excel application
            AppActivate(objExcel.Caption)
        ElseIf Len(strFormCaption) Then
            AppActivate(strFormCaption)
        End If

        If Err.Number Then
            Return -3
        End If

        Return 1
    End Function


#End Region
End Class
