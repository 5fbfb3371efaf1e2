''' <summary>
''' Shares globals across all forms: timing fields, the sample-file folder (replaced by any
''' command-line text) and one oExcel object, released once the main dialog closes.
''' </summary>
Module Module1

    Public i, Row, Col As Short
    Public sampleText As String
    Public startTime As Date
    Public AppPath As String = "C:\Program Files\GardeVel Software Inc\Excel Class .NET"
    Public oExcel As New GardeVel.Excel

    Public Sub Main()

        Dim oForm As frmMain

        If Command() <> "" Then AppPath = Command()
        oForm = New frmMain
        oForm.ShowDialog()
        oExcel = Nothing
    End Sub
End Module
