' Opens a sample workbook when the form loads, then each button copies worksheet data into a
' different target: a list box, combo box, text box, 1D, 2D or 3D array, the clipboard, a CSV file
' or a label. Every click handler follows one pattern: it sets the shared Row and Col, stamps
' startTime, makes one oExcel call, puts the elapsed time in the status bar and, when the call
' returned 1, shows the result. The handlers share i, Row, Col, startTime and sampleText, so each
' one resets what it uses before calling. Option Strict Off lets Object-typed results be indexed
' and passed to UBound through late binding.
Option Strict Off
Imports GardeVel

Public Class frmXLtoVB
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmXLtoVB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The buttons only work after this runs, because they all read from the workbook opened
        ' here.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "sheet1", False, "", "", False)
    End Sub

    Private Sub frmXLtoVB_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Runs on Closed rather than Closing, so Excel is released only after the form has gone.
        oExcel.CloseExcel(False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim itmArray(2) As String
        itmArray(0) = "pink floyd"
        itmArray(1) = "love"
        itmArray(2) = "cream"
        Row = 1
        Col = 1
        startTime = Now()
        ListBox1.Items.Clear() ' clear existing items
        ' The list is cleared first so repeated clicks replace the items instead of appending to
        ' them.
        i = oExcel.ExcelToListBox(ListBox1, Row, Col, 20, _
                                    0, False, True, itmArray, False)

        ' Subtracting gives a TimeSpan, whose ToString looks like "00:00:00.1250000", so the label
        ' reads as a clock value followed by "seconds".
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Row = 1
        Col = 1
        startTime = Now()
        ComboBox1.Items.Clear() 'clear existing items
        i = oExcel.ExcelToComboBox(ComboBox1, Row, Col, 20, _
                                    0, False, True, "Journey", False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Row = 1
        Col = 1
        startTime = Now()
        i = oExcel.ExcelToTextBox(TextBox1, Row, Col, 20, _
                                     0, False, True, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' If pvData does not come back as an array, UBound raises an error and the handler jumps
        ' silently to the end.
        On Error GoTo EndThisUpNow
        Dim pvData As Object
        Row = 1
        Col = 1
        startTime = Now()
        i = oExcel.ExcelToOneDArray(pvData, Row, Col, 20, _
                                    0, False, True, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The array is zero-based here, so an upper bound of 19 gives the header "Total Rows:
            ' 20".
            sampleText = "Total Rows: " & (UBound(pvData) + 1) & ControlChars.CrLf & ControlChars.CrLf
            ' i is reused as the loop counter, which is safe because its return-code value was
            ' already tested.
            For i = 0 To UBound(pvData)
                sampleText = sampleText & pvData(i) & ControlChars.CrLf
            Next i
            MsgBox(sampleText, , "1D array items")
        End If
EndThisUpNow:
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error GoTo EndThisUpNow
        Dim pvData As Object
        Dim J As Short
        Row = 1
        Col = 2
        startTime = Now()
        ' These are the same row 1, column 2, 10 and 4 arguments that Button7 and Button9 pass.
        i = oExcel.ExcelToTwoDArray(pvData, Row, Col, 10, 4, False, True, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            sampleText = "Total Rows: " & (UBound(pvData) + 1) & ControlChars.CrLf & ControlChars.CrLf
            For i = 0 To UBound(pvData)

                ' UBound with dimension 2 gives the last column index, so each pass builds one
                ' row, with cells separated by two spaces.
                For J = 0 To UBound(pvData, 2)

                    sampleText = sampleText & pvData(i, J) & "  "
                Next J
                sampleText = sampleText & ControlChars.CrLf
            Next i
            MsgBox(sampleText, , "2D Array Items")
        End If
EndThisUpNow:
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim pvData As Object
        Dim J As Short, k As Short, res As String
        startTime = Now()

        ' There is no error handler here, so a non-array result fails at LBound.
        i = oExcel.ExcelToThreeDArray(pvData, 22, 6, 26, 7, 3, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The outer loop runs over the third dimension, so the message shows one block of rows
            ' per layer, with a blank line between blocks.
            For k = LBound(pvData, 3) To UBound(pvData, 3)
                For i = LBound(pvData) To UBound(pvData)
                    For J = LBound(pvData, 2) To UBound(pvData, 2)

                        res = res & pvData(i, J, k) & "  "
                    Next J
                    res = res & ControlChars.CrLf
                Next i
                res = res & ControlChars.CrLf
            Next k
            MsgBox(res, , "3D Array Items")
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        startTime = Now()

        i = oExcel.ExcelToClipboardText(1, 2, 10, 4, ",", False, True, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
        If i = 1 Then MsgBox("Data copied to Clipboard.")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim strPass As String
        Row = 1
        Col = 5
        startTime = Now()

        i = oExcel.ExcelCellCommentsToText(strPass, Row, Col)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
        ' Under Option Strict Off a non-zero length counts as True, so an empty or Nothing comment
        ' shows no message.
        If Len(strPass) Then MsgBox(strPass)

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        startTime = Now()

        i = oExcel.ExcelToTextFile(AppPath & "\file.csv", 1, 2, 10, 4, "", False, True, False, 1, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The path is quoted so that a folder name with spaces reaches Notepad as one
            ' argument, and Notepad opens only when the export returned 1.
            Shell("notepad.exe """ & AppPath & "\file.csv""", AppWinStyle.NormalFocus, False, -1)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim paArray As Object, J As Short
        Row = 1
        Col = 2
        startTime = Now()
        i = oExcel.ExcelToArray(paArray, "B1:D6")

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' This header uses UBound without adding 1 and the loops start at 1, which matches a
            ' 1-based array; a 6-row range would read "Total Rows: 6".
            sampleText = "Total Rows: " & UBound(paArray) & ControlChars.CrLf & ControlChars.CrLf
            For i = 1 To UBound(paArray)
                For J = 1 To UBound(paArray, 2)

                    sampleText = sampleText & paArray(i, J) & "  "
                Next J
                sampleText = sampleText & ControlChars.CrLf
            Next i
            MsgBox(sampleText, , "2D Array Items")
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        startTime = Now()

        i = oExcel.ExcelToLabel(Label1, 1, 1, True)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub

End Class
