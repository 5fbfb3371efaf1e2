' Each construction counts one use in a plain-text counter file in the system directory and offers
' an ordering prompt, marking the instance expired once the stored count passes 60. It then
' briefly starts Excel through COM automation only to read its major version into excelVersion,
' and quits that instance right away. Dispose drops the held workbook, worksheet, range and
' application references by setting them to Nothing. Option Compare Text makes every string
' comparison in the file case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports ADODB

Partial Public Class Excel

    'Private Variables
    Private excelVersion As Integer             '/*Version of Excel used*/
    Private objExcel As Object
    Private objWorkbook As Object               '/*Current workbook holder*/
    Private objWorksheet As Object              '/*Current worksheet holder*/
    Private objRange As Object                  '/*Current range holder*/
    Private intIndentLevel As Short
    Private lRow As Integer                     '/*Current row number*/
    Private lCol As Integer                     '/*Current col number*/
    Private m_lngRows As Integer
    Private m_lngCols As Integer
    Private blnExcelUp As Boolean               '/*Is Excel already running*/
    Private blnExpired As Boolean               '/*Is trial expired*/
    ''' <summary>
    ''' Opened with the default shell handler whenever the user answers Yes to an ordering prompt.
    ''' </summary>
    Private URL As String = "https://www.regnow.com/softsell/nph-softsell.cgi?item=4459-33"

    Private Const WM_CLOSE As Long = &H10           '/*Windows-generated message*/
    Private Const WM_DESTROY As Long = &H2          '/*Windows-generated message*/
    ''' <summary>
    ''' These limits match the older .xls sheet format: 65536 rows by 256 columns.
    ''' </summary>
    Private Const MAX_ROWS As Integer = 65536       '/*Max rows in an Excel Sheet*/
    Private Const MAX_COLS As Short = 256           '/*Max columns in an Excel Sheet*/

    ' windows-API
    ' 取得 系統資料夾
    Private Declare Function SHGetSpecialFolderPath Lib "shell32.dll" Alias "SHGetSpecialFolderPathA" (ByVal hwnd As Int32, ByVal lpszPath As String, ByVal nFolder As Int16, ByVal fCreate As Boolean) As Boolean
    ' 關閉檔案用
    Private Declare Auto Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Auto Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Private Declare Auto Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Auto Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
#Region "--------------------- Initialize/Dispose -----------------------"

    Public Sub New()
        MoMoney()
        Dim i As Integer = FreeFile()
        Dim j As Integer
        Dim obj As Object
        Dim sDllPath As String = System.Environment.SystemDirectory + "\xlcl.dll"

        Try

            ' With no counter file the file is created holding 1; otherwise the stored number is
            ' read and raised by one.
            If FileExists(sDllPath) Then
                FileOpen(i, sDllPath, OpenMode.Input)

                ' A non-numeric first line makes CInt throw, which lands in the Catch below and
                ' shows only the error text.
                j = CInt(LineInput(i))

                ' The check runs before the increment, so a stored 60 still passes, is rewritten
                ' as 61 with 0 uses reported left, and the next construction reads 61 and expires.
                If j > 60 Then
                    blnExpired = True
                    If MessageBox.Show("The trial version has expired." & Chr(13) & Chr(10) & " Do you want to order the registered" & _
                    " version now?", "Order GardeVel Software's Excel Class .NET", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button1) _
                    = Windows.Forms.DialogResult.Yes Then
                        System.Diagnostics.Process.Start(URL)
                    End If
                    ' Leaves the block before the file is reopened for output, so an expired count
                    ' is never rewritten; the Finally still closes the handle.
                    Exit Try
                Else
                    j += 1
                End If
                FileClose(i)
                FileOpen(i, sDllPath, OpenMode.Output)
                Print(i, j)
                ' The prompt subtracts the new count from 61: a stored 5 becomes 6 and reports 55
                ' uses left.
                If MessageBox.Show("You have " & 61 - j & " more trial uses left." & _
                Chr(13) & Chr(10) & " Do you want to order the registered version now?", _
                "Order GardeVel Software's Excel Class .NET", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1) _
                = Windows.Forms.DialogResult.Yes Then
                    System.Diagnostics.Process.Start(URL)
                End If
            Else
                FileOpen(i, sDllPath, OpenMode.Output)
                Print(i, "1")
                If MessageBox.Show("You have 60 more trial uses left." & _
                Chr(13) & Chr(10) & " Do you want to order the registered version now?", _
                "Order GardeVel Software's Excel Class .NET", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1) _
                = Windows.Forms.DialogResult.Yes Then
                    System.Diagnostics.Process.Start(URL)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        Finally
            ' Runs on every path, including the early Exit Try and after a caught error.
            FileClose(i)
        End Try

        obj = Nothing
        Try
            '/*
            '	Open Excel and get version
            '*/

            obj = CreateObject("Excel.Application")
            ' The Version string is converted to an integer and kept; the Excel instance itself is
            ' not kept.
            excelVersion = CInt(obj.Version)
        Catch ex As Exception
            ' Any automation failure surfaces as this generic exception, so the constructor fails
            ' and no object is produced.
            Throw New Exception("Error opening Excel. Excel must be installed to use Excel Class .NET")
        Finally
            If Not obj Is Nothing Then
                obj.Quit()
                obj = Nothing
                ' Forcing collection and waiting for finalizers lets the COM wrapper release Excel
                ' so its process can end after Quit.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only clears references; the Excel instance is not told to quit here.
    ''' </summary>
    Public Sub Dispose()
        '/*
        '	Unload
        '*/

        objRange = Nothing
        objWorksheet = Nothing
        objWorkbook = Nothing
        objExcel = Nothing
    End Sub

#End Region


End Class
