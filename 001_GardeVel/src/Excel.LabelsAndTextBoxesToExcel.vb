' Copies text from form controls and delimited strings into cells of the worksheet held in
' objWorksheet, and also sorts ranges, autofits columns, splits the window and brings Excel to the
' front. Every routine except the array splitter first calls IsExcelUp, which re-attaches objExcel
' to the running Excel instance. It then activates objWorkbook, so objWorkbook and objWorksheet
' must already refer to the target workbook and sheet. Results are Short codes: 1 means success,
' and each negative value names the stage that failed. The multi-cell writers record the extent
' they covered in m_lngRows and m_lngCols. Text comparison mode makes every character test here
' case-insensitive.
Option Compare Text

Imports System.Text

Partial Public Class Excel

#Region " Commom equates "
#End Region

#Region " Transfer functions "

    ''' <summary>
    ''' Returns -1 when Excel is not running, -2 when the workbook cannot be activated, -3 when the
    ''' sort raises an error, and 1 otherwise.
    ''' </summary>
    Public Function SortRange(ByVal strRange As String, _
    ByVal objField1 As Object, _
    Optional ByVal intSortOrder1 As SortOrderType = SortOrderType.xloAscending, _
    Optional ByVal objField2 As Object = Nothing, _
    Optional ByVal intSortOrder2 As SortOrderType = SortOrderType.xloAscending, _
    Optional ByVal objField3 As Object = Nothing, _
    Optional ByVal intSortOrder3 As SortOrderType = SortOrderType.xloAscending _
    ) As Short

        On Error Resume Next

        If Not IsExcelUp() Then SortRange = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then SortRange = -2 : Exit Function
        End With

        ' The number of sort keys follows which optional fields were supplied, so objField3 is
        ' ignored whenever objField2 is Nothing.
        If (objField2 Is Nothing) Then
            ' Each SortOrderType value is shifted up by one before it is passed as Excel's Order
            ' argument.
            objWorksheet.Range(strRange).Sort(Key1:=objField1, Order1:=intSortOrder1 + 1)
        ElseIf (objField3 Is Nothing) Then
            objWorksheet.Range(strRange).Sort(Key1:=objField1, Order1:=intSortOrder1 + 1, Key2:=objField2, Order2:=intSortOrder2 + 1)
        Else
            objWorksheet.Range(strRange).Sort(Key1:=objField1, Order1:=intSortOrder1 + 1, Key2:=objField2, Order2:=intSortOrder2 + 1, Key3:=objField3, Order3:=intSortOrder3 + 1)
        End If

        If Err.Number Then SortRange = -3 : Exit Function

        SortRange = 1
    End Function
#End Region

#Region " Excel windows operations "

    ''' <summary>
    ''' Splits the first window of objWorkbook at the given row and column after the same range
    ''' check the cell writers use, returning -3 when the position is out of bounds.
    ''' </summary>
    Public Function SplitWindow(ByVal intRow As Integer, ByVal intCol As ColType) As Short

        On Error Resume Next

        If Not IsExcelUp() Then SplitWindow = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then SplitWindow = -2 : Exit Function
        End With

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
        SplitWindow = -3 : Exit Function

        ' The split position is set before Split is switched on so the panes open at the requested
        ' cell.
        objWorkbook.Windows(1).SplitRow = intRow
        objWorkbook.Windows(1).SplitColumn = intCol
        objWorkbook.Windows(1).Split = True

        ' Under Resume Next, a failure in any of the three assignments above ends up in this
        ' single -4.
        If Err.Number Then SplitWindow = -4 : Exit Function

        SplitWindow = 1
    End Function

    ''' <summary>
    ''' Brings the Excel main window to the foreground by matching its caption, returning -2 when no
    ''' window can be activated that way.
    ''' </summary>
    Public Function SwitchToExcel() As Short

        On Error Resume Next

        If Not IsExcelUp() Then SwitchToExcel = -1 : Exit Function

        AppActivate(objExcel.Caption)
        If Err.Number Then SwitchToExcel = -2 : Exit Function

        SwitchToExcel = 1
    End Function
#End Region

#Region " Miscellaneous functions "
    'Detects if Excel is running
    Public Function IsExcelUp() As Boolean

        ' GetObject with no path and a class name attaches to an already running Excel and raises
        ' when none exists, so the Catch covers the not-running case; objExcel is replaced on
        ' every call.
        Try
            objExcel = GetObject(, "Excel.Application")
            If objExcel Is Nothing Then
                IsExcelUp = False
            Else
                IsExcelUp = True
            End If

        Catch ex As Exception
            IsExcelUp = False
        End Try

    End Function

#End Region

#Region " Windows's Label -> Cells functions "

    ''' <summary>
    ''' Writes the control's Text into one cell, returning -3 for a position outside 1..MAX_ROWS and
    ''' 1..MAX_COLS and -4 when the write fails.
    ''' </summary>
    Public Function LabelToExcel(ByVal lbl As Object, ByVal intRow As Integer, ByVal intCol As ColType) As Short

        On Error Resume Next

        If Not IsExcelUp() Then LabelToExcel = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then LabelToExcel = -2 : Exit Function
        End With

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
        LabelToExcel = -3 : Exit Function

        ' The late-bound Text access accepts any object with a Text property; one without it sets
        ' Err and yields -4.
        objWorksheet.Cells(intRow, intCol).Value = lbl.Text

        If Err.Number Then LabelToExcel = -4 : Exit Function

        LabelToExcel = 1
    End Function

    ''' <summary>
    ''' Behaves exactly like LabelToExcel, including the same return codes.
    ''' </summary>
    Public Function LinkLabelToExcel(ByVal lbl As Object, ByVal intRow As Integer, ByVal intCol As ColType) As Short

        On Error Resume Next

        If Not IsExcelUp() Then LinkLabelToExcel = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then LinkLabelToExcel = -2 : Exit Function
        End With

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
        LinkLabelToExcel = -3 : Exit Function

        objWorksheet.Cells(intRow, intCol).Value = lbl.Text

        If Err.Number Then LinkLabelToExcel = -4 : Exit Function

        LinkLabelToExcel = 1
    End Function

#End Region

#Region " Windows's TextBox -> Cells functions "

    ''' <summary>
    ''' Writes each line of a text box into its own cell, stepping from the start cell in the chosen
    ''' direction.
    ''' </summary>
    Public Function TextBoxToExcel(ByVal tb As Object, ByVal intRow As Integer, ByVal intCol As ColType, _
    Optional ByVal intDirection As DirectionType = DirectionType.xloDown) As Short
        On Error Resume Next

        If Not IsExcelUp() Then TextBoxToExcel = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then TextBoxToExcel = -2 : Exit Function
        End With

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
        TextBoxToExcel = -3 : Exit Function

        ' Only direction values 0 to 3 are accepted; anything else falls back to writing downward.
        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        ' From here any runtime error, including a write to row or column 0 after stepping up or
        ' left past the edge, jumps to WriteByIO and returns -4.
        On Error GoTo WriteByIO

        m_lngRows = 0
        m_lngCols = 0

        Dim sbBuffer As New StringBuilder
        Dim strText As String = tb.Text

        ' Text without CR or LF goes into the start cell unchanged.
        If InStr(strText, vbCr, vbTextCompare) OrElse InStr(strText, vbLf, vbTextCompare) Then

            Dim strLine As String
            Dim j As Integer

            For j = 1 To Len(strText)
                strLine = Mid(strText, j, 1)
                ' Each LF closes a line; for example "a" CRLF "b" CRLF "c" written down from row 5
                ' fills rows 5, 6 and 7, with m_lngRows = 2 because only line feeds are counted.
                If strLine = vbLf Then
                    objWorksheet.Cells(intRow, intCol).Value = sbBuffer.ToString
                    If Err.Number Then Exit For
                    Select Case intDirection
                        Case DirectionType.xloDown : m_lngCols = 1 : m_lngRows = m_lngRows + 1 : intRow += 1
                        Case DirectionType.xloRight : m_lngRows = 1 : m_lngCols = m_lngCols + 1 : intCol += 1
                        Case DirectionType.xloUp : m_lngCols = 1 : m_lngRows = m_lngRows + 1 : intRow -= 1
                        Case DirectionType.xloLeft : m_lngRows = 1 : m_lngCols = m_lngCols + 1 : intCol -= 1
                    End Select
                    sbBuffer.Length = 0

                ElseIf strLine = vbCr Then
                    ' CR is dropped so CRLF and bare LF both work; a lone CR separates nothing,
                    ' and the text on both sides lands in one cell.
                    Continue For
                Else
                    sbBuffer.Append(strLine)
                End If
            Next
            ' Text after the last LF is written only when it is not empty, so a trailing newline
            ' adds no extra cell.
            If Len(sbBuffer.ToString) Then objWorksheet.Cells(intRow, intCol).Value = sbBuffer.ToString
            sbBuffer = Nothing
        Else
            objWorksheet.Cells(intRow, intCol).Value = strText
        End If
        TextBoxToExcel = 1
        Exit Function

WriteByIO:
        sbBuffer = Nothing
        TextBoxToExcel = -4
        Exit Function
    End Function

    ''' <summary>
    ''' Autofits every column of the given range on objWorksheet, returning -3 when the range string
    ''' is rejected.
    ''' </summary>
    Public Function AdjustColumnWidths(ByVal strRange As String) As Short

        On Error Resume Next

        If Not IsExcelUp() Then AdjustColumnWidths = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then AdjustColumnWidths = -2 : Exit Function
        End With

        objWorksheet.Range(strRange).Columns.AutoFit()
        If Err.Number Then AdjustColumnWidths = -3 : Exit Function

        AdjustColumnWidths = 1

    End Function

    ''' <summary>
    ''' Splits strText on a single-character delimiter, a comma by default, and writes each field to
    ''' successive cells in the chosen direction.
    ''' </summary>
    Public Function MultiLineTextToExcel(ByVal strText As String, _
    ByVal intRow As Integer, ByVal intCol As ColType, _
    Optional ByVal strDelimiter As String = "", _
    Optional ByVal intDirection As DirectionType = DirectionType.xloDown) As Short
        On Error Resume Next

        If Not IsExcelUp() Then MultiLineTextToExcel = -1 : Exit Function
        With objWorkbook
            .Activate()
            If Err.Number Then MultiLineTextToExcel = -2 : Exit Function
        End With

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then _
        MultiLineTextToExcel = -3 : Exit Function

        If intDirection < 0 Or intDirection > 3 Then intDirection = DirectionType.xloDown

        If Len(strDelimiter) = 0 Then strDelimiter = ","

        Dim sbBuffer As New System.Text.StringBuilder
        Dim strChar As String
        Dim i As Integer
        ' Appending a closing delimiter makes the loop flush the last field; empty input becomes
        ' "," and writes one empty cell.
        If Right(strText, 1) <> strDelimiter Then strText = strText & strDelimiter

        m_lngRows = 0
        m_lngCols = 0
        For i = 1 To Len(strText)
            strChar = Mid(strText, i, 1)
            ' For example "a,b,,c" written down from row 2 fills rows 2 to 5 with row 4 empty,
            ' leaving m_lngRows = 4.
            If strChar = strDelimiter Then
                objWorksheet.Cells(intRow, intCol).Value = sbBuffer.ToString
                If Err.Number Then Exit For
                Select Case intDirection
                    Case DirectionType.xloDown : m_lngCols = 1 : m_lngRows = m_lngRows + 1 : intRow += 1
                    Case DirectionType.xloRight : m_lngRows = 1 : m_lngCols = m_lngCols + 1 : intCol += 1
                    Case DirectionType.xloUp : m_lngCols = 1 : m_lngRows = m_lngRows + 1 : intRow -= 1
                    Case DirectionType.xloLeft : m_lngRows = 1 : m_lngCols = m_lngCols + 1 : intCol -= 1
                End Select
                sbBuffer.Length = 0
            Else
                sbBuffer.Append(strChar)
            End If
        Next
        sbBuffer = Nothing

        If Err.Number Then MultiLineTextToExcel = -4 : Exit Function

        MultiLineTextToExcel = 1
    End Function

    ''' <summary>
    ''' Splits strText on a single-character delimiter into objArray without touching Excel,
    ''' returning -1 for an unsuitable variable and -2 on any runtime error.
    ''' </summary>
    Public Function MultiLineTextToOneDArray(ByVal strText As String, _
    ByRef objArray As Object, _
    Optional ByVal strDelimiter As String = "") As Short

        Dim i, j As Integer
        Dim strChar As String

        If Len(strDelimiter) = 0 Then strDelimiter = ","

        On Error GoTo Unexpected

        ' The caller's variable must report VarType Object; otherwise it is left unchanged.
        If VarType(objArray).ToString <> "Object" Then _
        MultiLineTextToOneDArray = -1 : Exit Function

        Dim sbBuffer As New System.Text.StringBuilder
        If Right(strText, 1) <> strDelimiter Then strText = strText & strDelimiter

        ' The first pass counts delimiters, including the appended one, to size the array before
        ' the second pass fills it.
        j = 0
        For i = 1 To Len(strText)
            strChar = Mid(strText, i, 1)
            If strChar = strDelimiter Then j += 1
        Next

        ' The upper bound equals the delimiter count; for "x,y" the count is 2 and the fields land
        ' at indexes 0 and 1.
        ReDim objArray(j)

        j = 0
        For i = 1 To Len(strText)
            strChar = Mid(strText, i, 1)
            If strChar = strDelimiter Then
                objArray(j) = sbBuffer.ToString
                j += 1
                sbBuffer.Length = 0
            Else
                sbBuffer.Append(strChar)
            End If
        Next
        sbBuffer = Nothing

        MultiLineTextToOneDArray = 1

        Exit Function
' Errors in sizing or filling the array end here with -2.
Unexpected:
        MultiLineTextToOneDArray = -2
        Exit Function
    End Function
#End Region

End Class
