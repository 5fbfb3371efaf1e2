Option Strict Off
Option Explicit On

Public Class frmDataGrid2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Use the GardeVel Excel OCX's ExcelToDataGrid function to load data from an Excel 
        ' workbook into a data grid. 

        'Open an Excel workbook for use with the ADO.NET provider for Microsoft Excel.
        'The provider only works with the Jet Engine versions 4.0 or higher: specify the
        'Extended Properties parameter to the Excel version of the workbook. Our demo workbook
        'is standard Microsoft Excel 97-2003, so we're asking for Jet 4+.
        Dim cn As OleDb.OleDbConnection
        ' The range [Sheet2$A18:C20] covers columns A to C of rows 18 to 20. With Jet's
        ' default HDR=Yes, row 18 supplies the column names.
        Dim sSQLstring As String
        Dim sConnectionString As String

        ' Excel 8.0 is the 97-2003 .xls format. The Jet 4.0 provider loads only in 32-bit
        ' processes.
        sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & AppPath & "\sample2.xls;" & _
            "Extended Properties=Excel 8.0;"

        ' Open the database.
        cn = New OleDb.OleDbConnection(sConnectionString)
        ' An exception from Open leaves the handler before any timing or grid load.
        cn.Open()

        ' Use a SQL string to load data into the data grid.
        ' This shows using string literals for configuration. Your application can use variables 
        ' instead. For example, you might want to find out what data type is on column F for each
        ' row before deciding which other column you want to load descriptions from. You 
        ' can also execute a prior SQL statement against unknown data to determine 
        ' what column has a specific value in a particular row.


        sSQLstring = "SELECT * FROM [Sheet2$A18:C20]"

        'Load the data grid using Sheet2 and our prepared SQL string.
        startTime = Now
        i = oExcel.ExcelToDataGrid(cn, sSQLstring, DataGrid1)
        ' The elapsed time excludes opening and closing the connection.
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        'Close the workbook.
        cn.Close()
        cn = Nothing

    End Sub

    Private Sub frmDataGrid2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Populate the data grid from the portfolio.xml file.
        startTime = Now
        ' This reads the XML file directly and needs no connection or open workbook.
        i = oExcel.XMLFileToDataGrid(AppPath & "\portfolio.xml", DataGrid1)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub
End Class
