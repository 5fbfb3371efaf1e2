' Opens a sample workbook when the form loads and lets the user visit its worksheets in turn,
' shading A1:A5 red on each. Sheets are reached either by name, from the list the library returns,
' or by 1-based position. The track bar and up-down control are bounded in the load handler to 1
' through the worksheet count, so every value they report maps to a sheet; with three sheets both
' run from 1 to 3.
Option Strict Off
Option Explicit On
Imports GardeVel.Excel
Partial Public Class frmIteration
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmIteration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This must run before the bounds below are set, because WorksheetCount is read only after
        ' the workbook is open.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "", False, "", "", False)
        TrackBar1.Minimum = 1
        TrackBar1.Maximum = oExcel.WorksheetCount
        NumericUpDown1.Minimum = 1
        NumericUpDown1.Maximum = oExcel.WorksheetCount

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' A failing call, or LBound on a result that is not an array, does not stop the handler.
        ' Execution resumes at the next line, so some sheets may be skipped silently.
        On Error Resume Next
        Dim sArray As Object
        Dim sSheetName As String
        Dim iRet As Int16
        i = oExcel.GetWorksheetNames(sArray)
        For i = LBound(sArray) To UBound(sArray)
            sSheetName = sArray(i)
            iRet = oExcel.ActivateWorksheet(sSheetName, False)
            MsgBox(oExcel.ActiveWorksheetName, MsgBoxStyle.OkOnly, "Worksheet Name")
            iRet = oExcel.SetPattern("A1:A5", PatternType.Red)
        Next i

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim lRet As Int16
        ' Sheets are addressed here by 1-based position rather than by name, the same numbering
        ' the track bar and up-down control use.
        For i = 1 To oExcel.WorksheetCount
            lRet = oExcel.ActivateWorksheet(i, False)
            MsgBox(oExcel.ActiveWorksheetName, MsgBoxStyle.OkOnly, "Worksheet Name")
            lRet = oExcel.SetPattern("A1:A5", PatternType.Red)
        Next i

    End Sub
    Private Sub frmIteration_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' The argument is False on every Excel call that closes or activates in this form.
        oExcel.CloseExcel(False)

    End Sub
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        i = oExcel.ActivateWorksheet(TrackBar1.Value, False)

    End Sub
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged

        i = oExcel.ActivateWorksheet(NumericUpDown1.Value, False)

    End Sub
    Private Sub NumericUpDown1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumericUpDown1.KeyPress
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        i = oExcel.SingleLineTextToExcel("test data", 1, ColType.A)

    End Sub
End Class
