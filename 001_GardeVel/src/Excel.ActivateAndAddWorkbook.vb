' Wraps a running Excel instance so callers can pick, create and activate a workbook and
' worksheet, and read their names and path. Each method first checks IsExcelUp, then works on the
' shared objWorkbook and objWorksheet fields. ActivateWorkbook or AddWorkbook fills those fields,
' and the other methods reuse them. Errors are suppressed with On Error Resume Next and reported
' through Err.Number: a Short status code or an empty string.
Option Compare Text
Imports ADODB
Imports System.IO
Partial Public Class Excel



    ''' <summary>
    ''' Returns 1 on success, -1 when Excel is not running, -2 when the workbook cannot be found and
    ''' -3 when the worksheet cannot be found.
    ''' </summary>
    Public Function ActivateWorkbook( _
        Optional ByVal objWBook As Object = Nothing, _
        Optional ByVal objWSheet As Object = Nothing, _
        Optional ByVal blnSwitchToExcel As Boolean = False) As Short

        Dim blnWSheet As Boolean
        Dim blnWBook As Boolean

        On Error Resume Next

        ' Both branches show the ordering prompt, and only the expired branch stops afterwards.
        If blnExpired Then
            If MessageBox.Show("The trial version has expired." & vbCrLf & _
                                " Do you want to order the registered version now?", _
            "Order GardeVel Software's Excel Class .NET", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Question, _
            MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                System.Diagnostics.Process.Start(URL)
            End If
            ' The return value is never assigned here, so an expired trial returns the Short
            ' default of 0.
            Exit Function
        Else

            If MessageBox.Show("You are running the trial version of GardeVel Software's Excel Class .NET." & vbCrLf & _
                                " Do you want to order the registered version now?", _
            "Order GardeVel Software's Excel Class .NET", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Question, _
            MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                System.Diagnostics.Process.Start(URL)
            End If

        End If

        If Not IsExcelUp() Then
            ActivateWorkbook = -1
            Exit Function
        End If

        ' Only a non-empty String or a positive Int32 counts as an explicit choice. For example,
        ' "Book1" or 2 selects that workbook, while "", 0, Nothing or a Short value falls back to
        ' ActiveWorkbook.
        Select Case VarType(objWBook)
            Case vbString
                blnWBook = CBool(Len(objWBook))
            Case vbInteger
                blnWBook = CBool(objWBook > 0)
            Case Else
                blnWBook = False
        End Select

        If blnWBook Then
            'Set the Workbook object
            Me.objWorkbook = objExcel.Workbooks(objWBook)
        Else
            'Use the active Workbook object
            Me.objWorkbook = objExcel.ActiveWorkbook
        End If

        ' Because errors resume, a bad name or index only shows up here in Err.Number, before the
        ' worksheet step can use the field.
        If Err.Number Then
            ActivateWorkbook = -2
            Exit Function
        End If

        ' The worksheet is chosen by the same rule as the workbook, but it is looked up inside the
        ' workbook just stored rather than across Excel.
        Select Case VarType(objWSheet)
            Case vbString
                blnWSheet = CBool(Len(objWSheet))
            Case vbInteger
                blnWSheet = CBool(objWSheet > 0)
            Case Else
                blnWSheet = False
        End Select

        If blnWSheet Then
            'Set the Worksheet object
            Me.objWorksheet = Me.objWorkbook.Worksheets(objWSheet)
        Else
            'Use the active Worksheet object
            Me.objWorksheet = Me.objWorkbook.ActiveSheet
        End If

        If Err.Number Then
            ActivateWorkbook = -3
            Exit Function
        End If

        'Activate the workbook and worksheet
        Me.objWorkbook.Activate()
        Me.objWorksheet.Activate()

        ' AppActivate matches the Excel window by its caption, bringing Excel to the foreground.
        If blnSwitchToExcel Then
            AppActivate(objExcel.Caption)
        End If

        ActivateWorkbook = 1

    End Function

    ''' <summary>
    ''' Depends on objWorkbook having been set by ActivateWorkbook or AddWorkbook; if it is Nothing,
    ''' the Activate call errors and -2 is returned.
    ''' </summary>
    Public Function ActivateWorksheet( _
        ByVal objWSheet As Object, _
        Optional ByVal blnSwitchToExcel As Boolean = False) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            ActivateWorksheet = -1
            Exit Function
        End If

        'Activate the workbook
        Me.objWorkbook.Activate()

        If Err.Number Then
            ActivateWorksheet = -2
            Exit Function
        End If
        'Get the required worksheet
        Me.objWorksheet = Me.objWorkbook.Worksheets(objWSheet)
        If Err.Number Then
            ActivateWorksheet = -3
            Exit Function
        End If

        Me.objWorksheet.Activate()

        If blnSwitchToExcel Then
            AppActivate(objExcel.Caption)
        End If

        ActivateWorksheet = 1

    End Function

    ''' <summary>
    ''' Reports the name of the stored objWorkbook after activating it, which is not necessarily
    ''' Excel's own active workbook. An empty string covers both Excel not running and a failed
    ''' activation.
    ''' </summary>
    Public Function ActiveWorkbookName() As String

        On Error Resume Next

        If Not IsExcelUp() Then
            ActiveWorkbookName = ""
            Exit Function
        End If

        'Activate the workbook
        Me.objWorkbook.Activate()

        If Err.Number Then
            ActiveWorkbookName = ""
            Exit Function
        End If
        'Get the Workbook name
        ActiveWorkbookName = Me.objWorkbook.Name

    End Function

    Public Function ActiveWorkbookPath() As String

        On Error Resume Next

        If Not IsExcelUp() Then
            ActiveWorkbookPath = ""
            Exit Function
        End If

        'Activate the workbook
        Me.objWorkbook.Activate()

        If Err.Number Then
            ActiveWorkbookPath = ""
            Exit Function
        End If
        'Get the Workbook path
        ActiveWorkbookPath = Me.objWorkbook.Path

    End Function

    ''' <summary>
    ''' Both stored objects must be usable; a failure at either activation gives an empty string.
    ''' </summary>
    Public Function ActiveWorksheetName() As String

        On Error Resume Next

        If Not IsExcelUp() Then
            ActiveWorksheetName = ""
            Exit Function
        End If

        'Activate the workbook
        Me.objWorkbook.Activate()

        If Err.Number Then
            ActiveWorksheetName = ""
            Exit Function
        End If
        'Activate the worksheet
        Me.objWorksheet.Activate()
        If Err.Number Then
            ActiveWorksheetName = ""
            Exit Function
        End If
        'Get the Worksheet name
        ActiveWorksheetName = Me.objWorksheet.Name

    End Function

    ''' <summary>
    ''' A single Err check covers Add and both field assignments, because Err.Number keeps the first
    ''' error until the check.
    ''' </summary>
    Public Function AddWorkbook( _
        Optional ByVal objTemplate As Object = Nothing) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            AddWorkbook = -1
            Exit Function
        End If

        'Add a new workbook
        objExcel.Workbooks.Add(objTemplate)

        'The new workbook (the last one added) is the active one
        'Get the Workbooks object
        Me.objWorkbook = objExcel.ActiveWorkbook
        'Get the Worksheets object
        Me.objWorksheet = Me.objWorkbook.ActiveSheet

        ' A -2 result can leave the fields pointing at whatever workbook Excel had active.
        If Err.Number Then
            AddWorkbook = -2
            Exit Function
        End If

        AddWorkbook = 1

    End Function
End Class
