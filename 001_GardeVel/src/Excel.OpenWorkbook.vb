Option Compare Text
Option Explicit On 

Partial Public Class Excel
#Region " Class Variables "

    'the workbook

    ' As of Excel 97, the maximum number of rows on a worksheet is 65,536
#End Region

#Region "Open Workbook"

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel cannot be started, -2 if the workbook cannot be opened and
    ''' -3 if the requested worksheet does not exist. An expired trial returns Nothing, which a
    ''' Short caller sees as 0.
    ''' </summary>
    Public Function OpenWorkbook(ByVal objForm As System.Windows.Forms.Form, Optional ByVal strWorkbook As String = "", Optional ByVal objWSheet As Object = "", Optional ByVal blnSwitchToExcel As Boolean = False, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "", Optional ByVal blnHideExcel As Boolean = False) As Short

        Dim sFolder As String
        Dim sFile As String
        Dim blnFound As Boolean
        Dim i As Short
        Dim blnExpSheetSpec As Boolean

        ' With Resume Next, a failing call does not stop the function. Err.Number stays set until
        ' Err.Clear, so each check below sees any error raised since the last clear.
        On Error Resume Next    'protect against problems when opening excel file

        'code for trial version only
        '---------------------------------------------------------------------------------------------------
        If blnExpired = True Then   'trial version expired
            If System.Windows.Forms.MessageBox.Show("The trial version has expired." & vbCrLf & _
                                                    " Do you want to order the registered version now?", _
                                                    "Order GardeVel Software's Excel Class .NET", _
                                                    System.Windows.Forms.MessageBoxButtons.YesNo, _
                                                    System.Windows.Forms.MessageBoxIcon.Question, _
                                                    System.Windows.Forms.MessageBoxDefaultButton.Button1) _
                                                    = System.Windows.Forms.DialogResult.Yes Then
                Diagnostics.Process.Start(URL)
            End If
            ' Nothing converts to 0 for Short, so no workbook or worksheet is set up in this case.
            Return Nothing
        Else    'normal first time launch
            If System.Windows.Forms.MessageBox.Show("You are running the trial version of GardeVel Software's Excel Class .NET." & vbCrLf & _
                                                    " Do you want to order the registered version now?", _
                                                    "Order GardeVel Software's Excel Class .NET", _
                                                    System.Windows.Forms.MessageBoxButtons.YesNo, _
                                                    System.Windows.Forms.MessageBoxIcon.Question, _
                                                    System.Windows.Forms.MessageBoxDefaultButton.Button1) = _
                                                    System.Windows.Forms.DialogResult.Yes Then
                Diagnostics.Process.Start(URL)
            End If
        End If
        '---------------------------------------------------------------------------------------------------

        'in case this object is being re-used (on a first call objExcel is Nothing and nothing is closed)
        If Not objExcel Is Nothing AndAlso (objExcel.Visible = False Or objExcel.Workbooks.Count = 0) Then
            ' CloseExcel closes every workbook in whatever Excel instance GetObject finds, not
            ' only those this object opened, and then quits it.
            Call CloseExcel(False)
        End If

        ' With no running instance this raises an error and objExcel stays Nothing.
        objExcel = GetObject(, "Excel.Application")   'gets a handle to an already active excel application

        If objExcel Is Nothing Then
            ' Clears the error left by GetObject so the check below reflects only CreateObject.
            Err.Clear()
            objExcel = CreateObject("Excel.Application")    'open the application in a new instance

            If Err.Number Then
                Return -1   'excel could not be opened
            End If

            If blnHideExcel = True Then : objExcel.Visible = False
            Else : objExcel.Visible = True
            End If

            'set a flag so that we know that we opened excel and therefore have to close it
            blnExcelUp = True
        End If

        'whether testing a new instance or using an existing excel application, either adds a new workbook or opens the given one
        If Len(strWorkbook) = 0 Then   'no file name given, so add a new workbook
            objWorkbook = objExcel.Workbooks.Add

            'if worksheet was given, use it, else assume default is the worksheet user wishes to work with

            Select Case VarType(objWSheet)

                Case vbString
                    ' Only a non-empty String or a positive Long (Int64) counts as an explicit
                    ' sheet. Any other type, including Integer, falls through to the active sheet.
                    If Len(objWSheet) > 0 Then blnExpSheetSpec = True Else blnExpSheetSpec = False

                Case vbLong
                    If objWSheet > 0 Then blnExpSheetSpec = True Else blnExpSheetSpec = False

                Case Else
                    blnExpSheetSpec = False
            End Select

            If blnExpSheetSpec = True Then
                ' A String selects the sheet by name and a Long selects it by 1-based index.
                objWorksheet = objWorkbook.Worksheets(objWSheet)

                If Err.Number Then      'the workseet given does not exists
                    objWorkbook.Close()
                    objWorkbook = Nothing
                    objExcel = Nothing
                    Return -3   'worksheet given does not exist
                End If

                objWorksheet.Activate()

            Else    'get the active worksheet at the time the user instance creates the workbook
                objWorksheet = objWorkbook.ActiveSheet
            End If

            If blnHideExcel = True Then : objExcel.Visible = False
            Else : objExcel.Visible = True
            End If
            If blnSwitchToExcel = True Then
            Else
                objForm.Activate()      'return focus to the calling form
                ' TopMost is left True after this returns.
                objForm.TopMost = True  'to protect against losing focus due to a popup window due to missing file, etc
            End If

            Return 1

        Else    'a filename was given

            If objExcel.Workbooks.Count Then    'is it open already (that is, is at least one workbook already open)?

                ' If reading the active workbook's path fails, the file is opened directly below.
                sFolder = LCase(objExcel.ActiveWorkbook.Path)  'path of current workbook

                If Err.Number Then
                    Err.Clear()
                    objWorkbook = objExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
                    If Err.Number Then
                        objExcel = Nothing
                        Return -2   'workbook could not be opened/created
                    End If

                Else

                    ' Splits the full path at the last backslash. For example, "c:\data\a.xls"
                    ' gives folder "c:\data" and file "a.xls", which are matched against each open
                    ' workbook's Path and Name.
                    sFolder = LCase(Left(strWorkbook, InStrRev(strWorkbook, "\") - 1))
                    sFile = LCase(Mid(strWorkbook, InStrRev(strWorkbook, "\") + 1))
                    Err.Clear()

                    'check if it's already in memory, if so, just activate it
                    For i = 1 To objExcel.Workbooks.Count
                        If sFolder = LCase(objExcel.Workbooks(i).Path) _
                            And sFile = LCase(objExcel.Workbooks(i).Name) Then  'it's already in memory, so just activate it
                            blnFound = True
                            Exit For
                        End If
                    Next i

                    If blnFound Then
                        ' After Exit For, i still holds the index of the matching workbook.
                        objExcel.Workbooks(i).Activate()
                        objWorkbook = objExcel.ActiveWorkbook
                    Else
                        objWorkbook = objExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
                        If Err.Number Then
                            objExcel = Nothing
                            Return -2   'workbook could not be opened/created
                        End If
                    End If

                End If

            Else    'just open workbook

                objWorkbook = objExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
                If Err.Number Then
                    objExcel = Nothing
                    Return -2   'workbook could not be opened/created
                End If

            End If

            Select Case VarType(objWSheet)

                Case vbString
                    If Len(objWSheet) > 0 Then blnExpSheetSpec = True Else blnExpSheetSpec = False

                Case vbLong
                    If objWSheet > 0 Then blnExpSheetSpec = True Else blnExpSheetSpec = False

                Case Else
                    blnExpSheetSpec = False
            End Select

            If blnExpSheetSpec = True Then

                objWorksheet = objWorkbook.Worksheets(objWSheet)

                If Err.Number Then
                    objWorkbook.Close()
                    objWorkbook = Nothing
                    objExcel = Nothing
                    Return -3
                End If

                objWorksheet.Activate()

            Else
                'get the active worksheet at the time the user instance creates the workbook
                objWorksheet = objWorkbook.ActiveSheet

            End If

            If blnHideExcel = True Then : objExcel.Visible = False
            Else : objExcel.Visible = True
            End If

            If blnSwitchToExcel = True Then
            Else
                objForm.Activate()      'bring calling form to focus
                objForm.TopMost = True  'to protect against losing focus due to a popup window due to missing file, etc
            End If
            Return 1

        End If

    End Function

#End Region

#Region "Close Excel"

    ''' <summary>
    ''' The running instance is found through GetObject, so workbooks the user opened in it are
    ''' closed too.
    ''' </summary>
    Public Sub CloseExcel(ByVal blnSave As Boolean)

        Dim i As Short

        On Error Resume Next

        'turn off the flag used for error checking
        blnExcelUp = False

        'first get a handle to the already active excel application
        Dim objXL As Object = GetObject(, "Excel.Application")

        If objXL Is Nothing Then
            'if the object didn't exist at the time of setting the property,
            'then GetObject would automatically open excel causing the error
            'we don't really need to do anything in this case
        Else
            ' Suppresses save prompts so that blnSave alone decides whether each workbook is
            ' saved.
            objXL.DisplayAlerts = False

            ' Counts down because closing a workbook removes it from the collection and shifts the
            ' later indexes.
            For i = objXL.Workbooks.Count To 1 Step -1
                objXL.Workbooks(i).Close(blnSave)
            Next i

            objXL.Quit()
            objXL = Nothing
        End If

        If objExcel Is Nothing Then
        Else
            objWorksheet = Nothing
            objWorkbook = Nothing
            objExcel = Nothing
        End If

        ' Forces release of the COM wrappers so the Excel process can exit after Quit.
        GC.Collect()
        GC.WaitForPendingFinalizers()  'to ensure no dangling COM objects in memory

    End Sub

#End Region

#Region " Add Single Line of Text To Excel "

    Public Function SingleLineTextToExcel(ByVal strText As String, ByVal intRow As Integer, _
                                            ByVal intCol As ColType) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If

        ' Fails if the workbook has since been closed, which returns -2.
        objWorkbook.Activate()
        If Err.Number Then
            Return -2
        End If

        ' Limits follow the Excel 97 grid of 65,536 rows by 256 columns. Out-of-range positions
        ' return -3 without writing.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS _
        Or intCol > MAX_COLS Then
            Return -3
        End If

        'set the public variables to pass back to app
        m_lngRows = 1
        ' Records that one row by one column was written.
        m_lngCols = 1

        'add the text to the worksheet
        objWorksheet.Cells(intRow, intCol).Value = strText

        If Err.Number Then
            Return -4
        Else
            Return 1
        End If

    End Function

#End Region

End Class
