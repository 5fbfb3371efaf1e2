' Puts data into an Excel worksheet and sends, zooms and edits it through the object fields
' objExcel, objWorkbook and objWorksheet. Each public function returns the same status codes: 1
' for success, -1 if IsExcelUp reports no Excel, -2 if the workbook cannot be activated, -3 for an
' argument out of range (or no MAPI when emailing), and -4 if the operation itself fails. Every
' function begins under On Error Resume Next so these checks can read Err.Number instead of
' jumping. DictionaryToExcel records what it wrote in m_lngRows and m_lngCols, and when keys are
' included it hands off to TwoDArrayToExcel.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class Excel

#Region " Excel "

    ''' <summary>
    ''' Writes each value of dt one cell at a time, starting at (intRow, intCol). Because intRow and
    ''' intCol are ByVal, advancing them never changes the caller's arguments.
    ''' </summary>
    Public Function DictionaryToExcel(ByVal dt As Object, _
                                      ByVal intRow As Integer, _
                                      ByVal intCol As ColType, _
                                      Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, _
                                      Optional ByVal blnIncludeKeys As Boolean = False) As Short

        On Error Resume Next
        If Not IsExcelUp() Then
            DictionaryToExcel = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            DictionaryToExcel = -2
            Exit Function
        End If

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            DictionaryToExcel = -3
            Exit Function
        End If

        ' A display type outside 0..1 is quietly treated as xloNormal rather than rejected.
        If intDisplay < 0 Or intDisplay > 1 Then intDisplay = DisplayType.xloNormal

        ' From here on, any runtime error jumps to errhandler and returns -4.
        On Error GoTo errhandler

        Dim obj As Object
        Dim objKey As Object
        Dim i As Integer

        'Put keys in array if present
        Dim arrKeyValue(,) As Object
        If blnIncludeKeys = True Then

            ' The array has one row per entry: keys go in column 0 and values in column 1. Keys
            ' and values are paired only by the order in which dt enumerates them.
            ReDim arrKeyValue(dt.Count - 1, 1)

            i = 0
            For Each objKey In dt.Keys
                arrKeyValue(i, 0) = objKey
                i = i + 1
            Next

        Else
            ' The row and column counters are reset only on the direct-write path, because that is
            ' the only path that updates them below.
            m_lngRows = 0
            m_lngCols = 0

        End If

        'Put values in the column
        i = 0
        ' For example, three values with intRow 2 and intCol 1 fill A2:A4 in normal mode
        ' (m_lngRows 3, m_lngCols 1). In transpose mode they fill A2:C2 (m_lngRows 1, m_lngCols
        ' 3).
        For Each obj In dt.Values
            If blnIncludeKeys = True Then
                arrKeyValue(i, 1) = obj
                i = i + 1
            Else
                objWorksheet.Cells(intRow, intCol).Value = obj

                Select Case intDisplay
                    Case DisplayType.xloNormal
                        intRow = intRow + 1
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                    Case DisplayType.xloTranspose
                        intCol = intCol + 1
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                End Select
            End If
        Next

        If blnIncludeKeys = True Then
            'Put the key array into the worksheet
            Dim lngRetval As Integer
            ' On this path intRow and intCol still hold the original start cell, since only the
            ' direct-write branch advances them.
            lngRetval = TwoDArrayToExcel(arrKeyValue, intRow, intCol, _
                                         intDisplay, False)
            If lngRetval = 1 Then DictionaryToExcel = 1 Else DictionaryToExcel = -4

        Else
            DictionaryToExcel = 1
        End If

        Exit Function
errhandler:
        DictionaryToExcel = -4
    End Function

    ''' <summary>
    ''' Sends the active workbook to objRecipients and logs off the mail session afterwards.
    ''' </summary>
    Public Function EmailWorkbook(ByVal strUsername As String, _
                                  ByVal strPassword As String, _
                                  ByVal objRecipients As Object, _
                                  Optional ByVal strSubject As String = "", _
                                  Optional ByVal blnReturnReceipt As Boolean = False) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            EmailWorkbook = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            EmailWorkbook = -2
            Exit Function
        End If

        On Error GoTo errhandler

        'Check for presence of MAPI
        If objExcel.MailSystem <> 1 Then
            EmailWorkbook = -3
            Exit Function
        End If

        'Login if not already
        If IsDBNull(objExcel.MailSession) OrElse objExcel.MailSession Is Nothing Then
            objExcel.MailLogon(strUsername, strPassword, False)
        End If

        objWorkbook.SendMail(objRecipients, strSubject)
        ' Logoff runs after every successful send, even when the session was already open before
        ' this call.
        objExcel.MailLogoff()

        EmailWorkbook = 1

        Exit Function
errhandler:
        EmailWorkbook = -4
    End Function

    Public Function ZoomWorksheet(ByVal intZoomPercent As Integer) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            ZoomWorksheet = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            ZoomWorksheet = -2
            Exit Function
        End If

        ' Zoom percentages outside 10..400 are rejected with -3 before the window is touched.
        If intZoomPercent < 10 Or intZoomPercent > 400 Then
            ZoomWorksheet = -3
            Exit Function
        End If

        ' Uses the workbook's own window, looked up by the workbook's name.
        objWorkbook.Windows(objWorkbook.Name).Zoom = intZoomPercent
        If Err.Number Then
            ZoomWorksheet = -4
            Exit Function
        End If

        ZoomWorksheet = 1
    End Function

    ''' <summary>
    ''' Deletes a whole worksheet row after the same availability and range checks used elsewhere.
    ''' </summary>
    Public Function DeleteRow(ByVal intRow As Integer) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            DeleteRow = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            DeleteRow = -2
            Exit Function
        End If

        If intRow < 1 Or intRow > MAX_ROWS Then
            DeleteRow = -3
            Exit Function
        End If

        objWorksheet.Rows(intRow).Delete()
        If Err.Number Then
            DeleteRow = -4
            Exit Function
        End If

        DeleteRow = 1

    End Function

    ''' <summary>
    ''' Deletes a whole column; intCol is checked against 1..MAX_COLS before it is used as the
    ''' column index.
    ''' </summary>
    Public Function DeleteColumn(ByVal intCol As ColType) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            DeleteColumn = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number Then
            DeleteColumn = -2
            Exit Function
        End If

        If intCol < 1 Or intCol > MAX_COLS Then
            DeleteColumn = -3
            Exit Function
        End If

        objWorksheet.Columns(intCol).Delete()
        If Err.Number Then
            DeleteColumn = -4
            Exit Function
        End If

        DeleteColumn = 1
    End Function

#End Region

End Class
