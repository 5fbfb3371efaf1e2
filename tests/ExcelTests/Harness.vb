Imports System.Reflection
Imports System.Threading

''' <summary>
''' What every test shares: one UI thread (STA) that runs the forms and the library's calls, a
''' watcher that answers the message boxes the code shows (No where it asks, else OK) and keeps
''' their texts, a scratch folder holding a copy of the samples, and the program's own one
''' GardeVel.Excel (Module1.oExcel), made once per run behind the trial check.
''' </summary>
Public Module Harness
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "exceltests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>The program's samples folder as AppPath; files in it are named AppPath & "\name".</summary>
    Public ReadOnly Samples As String = Path.Combine(Scratch, "samples")
    Private m_ui As Form
    Private m_program As Type
    Private m_excel As GardeVel.Excel

    Sub New()
        Directory.CreateDirectory(Scratch)
        Environment.CurrentDirectory = Scratch
        Dim ready As New ManualResetEvent(False)
        Dim frm As Form = Nothing
        ' The thread must not touch this module's fields while this constructor runs.
        Dim ui As New Thread(Sub()
                                 frm = New Form With {.ShowInTaskbar = False}
                                 Dim h = frm.Handle
                                 ready.Set()
                                 Application.Run()
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
        m_ui = frm
        Dim watcher As New Thread(AddressOf Answer) With {.IsBackground = True}
        watcher.Start()
        Dim here = Path.GetDirectoryName(GetType(Harness).Assembly.Location)
        For Each f In Directory.GetFiles(Path.Combine(here, "samples"))
            File.Copy(f, SampleFile(Path.GetFileName(f)))
        Next
        m_program = Assembly.LoadFrom(Path.Combine(here, "ExcelOCX.exe")).GetType("ExcelOCX.Module1")
    End Sub

    ''' <summary>The file the code opens as AppPath & "\" & name: without path mapping the backslash stays in the name.</summary>
    Public Function SampleFile(ByVal strName As String) As String
        Return Samples & "\" & strName
    End Function

    ''' <summary>Module1.oExcel, the samples copy as its AppPath: the first use of Module1 runs New Excel, its trial count and message.</summary>
    Public ReadOnly Property XL As GardeVel.Excel
        Get
            If m_excel Is Nothing Then
                m_excel = OnUi(Function() m_program.GetField("oExcel").GetValue(Nothing))
                m_program.GetField("AppPath").SetValue(Nothing, Samples)
            End If
            Return m_excel
        End Get
    End Property

    ''' <summary>A form of the UI thread, for calls that take the calling form.</summary>
    Public ReadOnly Property UiForm As Form
        Get
            Return m_ui
        End Get
    End Property

    Public ReadOnly Property Program As Type
        Get
            Return m_program
        End Get
    End Property

    ''' <summary>Runs f on the UI thread and hands back its result.</summary>
    Public Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return CType(m_ui.Invoke(f), T)
    End Function

    Public Sub OnUi(ByVal a As Action)
        m_ui.Invoke(a)
    End Sub

    ''' <summary>A fresh copy of a sample (or of any file) under a new name in the scratch folder.</summary>
    Public Function FreshCopy(ByVal strName As String) As String
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & Path.GetExtension(strName))
        File.Copy(If(File.Exists(strName), strName, SampleFile(strName)), f)
        Return f
    End Function

    ''' <summary>Opens a fresh copy of a sample workbook (hidden) as the library's current one; "" adds a new workbook.</summary>
    Public Function OpenBook(Optional ByVal strName As String = "", Optional ByVal objSheet As Object = "Sheet1", Optional ByVal strPassword As String = "") As String
        Dim f = If(strName = "", "", FreshCopy(strName))
        Assert.Equal(1S, OnUi(Function() XL.OpenWorkbook(UiForm, f, objSheet, False, strPassword, strPassword, True)))
        Return f
    End Function

    ''' <summary>The current workbook as the Excel stand-in saves it (a copy; the workbook stays open).</summary>
    Public Function SavedBook() As String
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".xls")
        OnUi(Sub()
                 Dim wb As Object = Nothing
                 XL.GetWorkbookObject(wb)
                 wb.SaveCopyAs(f)
             End Sub)
        Return File.ReadAllText(f)
    End Function

    ''' <summary>A control and everything inside it.</summary>
    Public Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Messages shown since the mark.</summary>
    Public Function MessagesSince(ByVal intMark As Integer) As String
        SyncLock Messages
            Return String.Join(vbLf, Messages.Skip(intMark))
        End SyncLock
    End Function

    Private Sub Answer()
        Dim fld = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Do
            Thread.Sleep(50)
            Dim forms As Form()
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch
                Continue Do
            End Try
            For Each f In forms
                If f.GetType().Name <> "MessageBoxForm" OrElse f.Tag IsNot Nothing OrElse Not f.Visible Then Continue For
                f.Tag = "answered"
                SyncLock Messages
                    Messages.Add(f.Text & ": " & CStr(fld.GetValue(f)))
                End SyncLock
                Dim buttons = f.Controls.OfType(Of Button)().ToList()
                Dim b = If(buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = "No"), buttons.FirstOrDefault())
                f.BeginInvoke(New Action(Sub() If b Is Nothing Then f.Close() Else b.PerformClick()))
            Next
        Loop
    End Sub
End Module
