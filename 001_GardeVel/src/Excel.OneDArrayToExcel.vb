' Writes a one-dimensional array out in one of three ways: to the Excel worksheet starting at a
' given cell, to a delimited string, or to a text file with one element per line. Each function
' reports its outcome as a Short status instead of raising errors: 1 means success and negative
' values identify the failing step. The Excel routine uses the workbook, worksheet and application
' objects held by the class, and records the size of the written block in m_lngRows and m_lngCols.
Option Compare Text

Imports ADODB
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Partial Public Class Excel

    ''  常量

    Public Function OneDArrayToExcel(ByVal objArray As Object, ByVal intRow As Integer, ByVal intCol As ColType, _
                                      Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnFixData As Boolean = False) As Short

        ' Errors are suppressed here so that a failing Activate can be detected through Err.Number
        ' and returned as -2.
        On Error Resume Next

        If IsExcelUp() = False Then OneDArrayToExcel = -1 : Exit Function

        objWorkbook.Activate()
        If Err.Number Then OneDArrayToExcel = -2 : Exit Function

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then OneDArrayToExcel = -3 : Exit Function
        ' Any display value other than 0 or 1 falls back to the vertical layout.
        If intDisplay < 0 Or intDisplay > 1 Then intDisplay = DisplayType.xloNormal


        On Error GoTo ErrLine

        If Not IsArray(objArray) Then OneDArrayToExcel = -4 : Exit Function

        Dim arrData(,) As Object
        Dim ii As Integer

        ' Dates are turned into strings through Format, and nested arrays are replaced by
        ' placeholder text, so that each cell receives a plain value.
        If blnFixData Then
            For ii = LBound(objArray) To UBound(objArray)
                If IsDate(objArray(ii)) Then
                    objArray(ii) = Format(objArray(ii), "")
                ElseIf IsArray(objArray(ii)) Then
                    objArray(ii) = "Array Field"
                End If
            Next ii
        End If


        If intDisplay = 0 Then
            'Defaul fast read

            On Error Resume Next

            ' The count assumes a zero lower bound, so an upper bound of 4 gives 5 rows.
            m_lngRows = UBound(objArray) + 1
            m_lngCols = 1

            With objWorksheet
                ' Transpose turns the array into a column. Starting at row 3 with an upper bound
                ' of 4, the write fills rows 3 to 7.
                .Range(.Cells(intRow + UBound(objArray), intCol), .Cells(intRow, intCol)).Value = _
                    objExcel.WorksheetFunction.Transpose(objArray)
                ' If the bulk write fails, each element is written to its own cell instead, one
                ' row at a time.
                If Err.Number Then

                    Err.Clear()
                    'Use the slow way

                    On Error GoTo ErrLine
                    Dim intRow2 As Integer = intRow
                    For ii = LBound(objArray) To UBound(objArray)
                        .Cells(intRow2, intCol).Value = objArray(ii)
                        intRow2 = intRow2 + 1
                    Next ii
                End If
            End With


        Else
            'Arrays will be displayed left to right

            m_lngRows = 1
            m_lngCols = UBound(objArray) + 1

            ' A 1-by-n two-dimensional array lets a single range assignment place each element in
            ' its own column.
            ReDim arrData(0, UBound(objArray))
            For ii = LBound(objArray) To UBound(objArray)
                arrData(0, ii) = objArray(ii)
            Next ii

            With objWorksheet
                .Range(.Cells(intRow, intCol), _
                             .Cells(intRow, intCol + UBound(objArray))).Value = arrData
            End With

        End If

        ' Once validation has passed, any error jumps to ErrLine, which returns -5.
        OneDArrayToExcel = 1 : Exit Function

        '' 处理异常
ErrLine:

        OneDArrayToExcel = -5

    End Function

    Public Function OneDArrayToText(ByVal objArray As Object, ByRef strText As String, ByRef strEndOfRowChar As String, _
                                    Optional ByVal strEndOfArrayChar As String = "", Optional ByVal blnQuotes As Boolean = False) As Short

        On Error GoTo ErrLine

        If Not IsArray(objArray) Then Return -1

        Dim blder As New System.Text.StringBuilder
        Dim i As Integer, intLast As Integer
        intLast = UBound(objArray)

        ' A blank or all-space separator is replaced by CRLF. Because the parameter is ByRef, the
        ' caller also sees the change.
        If Len(Trim(strEndOfRowChar)) = 0 Then
            strEndOfRowChar = vbCrLf
        End If

        For i = LBound(objArray) To intLast
            blder.Append(IIf(blnQuotes, Chr(34), ""))
            blder.Append(CStr(objArray(i)))
            blder.Append(IIf(blnQuotes, Chr(34), ""))
            ' The last element is followed by strEndOfArrayChar instead of the row separator, so
            ' {"a","b"} with "," and "" gives a,b.
            blder.Append(IIf(i = intLast, strEndOfArrayChar, strEndOfRowChar))
        Next i

        strText = blder.ToString()

        blder = Nothing

        Return 1

        '' 处理异常
ErrLine:

        blder = Nothing
        Return -2

    End Function

    Public Function OneDArrayToTextFile(ByVal objArray As Object, ByVal strTextFile As String, _
                                   Optional ByVal blnQuotes As Boolean = False) As Short

        On Error GoTo ErrLine

        If Not IsArray(objArray) Then Return -1

        Dim i As Integer
        Dim intFile As Integer

        ' FreeFile supplies an unused file number. Output mode replaces any existing file content.
        intFile = FreeFile()
        FileOpen(intFile, strTextFile, OpenMode.Output)

        For i = LBound(objArray) To UBound(objArray)
            If blnQuotes Then
                PrintLine(intFile, Chr(34) & objArray(i) & Chr(34))
            Else
                PrintLine(intFile, objArray(i))
            End If
        Next i

        FileClose(intFile)

        Return 1

        '' 处理异常
ErrLine:

        ' Any failure while opening or writing the file returns -2.
        Return -2

    End Function

End Class
