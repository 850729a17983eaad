Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Tar
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit

Public Class frmMainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh class instance, so the constructor wipes and recreates this folder
    ''' before every test, and the files a test makes never carry over to the next.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "efm-tests")
    ''' <summary>
    ''' The tests read this file to check that the program writes the same lines to it as it shows
    ''' in lstLog.
    ''' </summary>
    Private ReadOnly LogFile As String = Path.Combine(Environment.CurrentDirectory, "C:", "Easy-Flashmenu.log")
    Private ReadOnly ThemeXml As String = "<?xml version=""1.0""?>" & vbCrLf & "<Sony_Ericsson_theme version=""4.5"">" & vbCrLf &
        "  <Background_color Color=""0x000000""/>" & vbCrLf & "  <Desktop_Text_Color Color=""0xFFFFFF""/>" & vbCrLf & "</Sony_Ericsson_theme>" & vbCrLf
    ''' <summary>
    ''' StartApp sets this field and the Form field, and Dispose uses both to shut the program down
    ''' after the test.
    ''' </summary>
    Private MainThread As Thread
    Private Form As frmMain

    Public Sub New()
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        Directory.CreateDirectory(Work)
        ' The log file's folder must exist before the program runs, or it has nowhere to write the
        ' log.
        Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The close has to run on the form's own UI thread, so it is sent with Invoke; a form that
        ' is already disposed, as after the Close test, is skipped.
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Invoke(New MethodInvoker(AddressOf Form.Close))
        ' The wait is capped at 10 seconds so a hung program cannot block teardown, and the thread
        ' being a background thread keeps it from holding the test process open.
        If MainThread IsNot Nothing Then MainThread.Join(10000)
    End Sub

    ' Runs the program's own start on a UI thread and waits for its main form.
    Private Sub StartApp()
        ' The lambda stores any exception from Main here, and the wait below rethrows it, so a
        ' crash at start fails at once instead of after the 30-second timeout.
        Dim failure As Exception = Nothing
        MainThread = New Thread(Sub()
                                    Try
                                        Global.Easy_Flashmenu.My.MyApplication.Main(New String() {})
                                    Catch ex As Exception
                                        failure = ex
                                    End Try
                                End Sub)
        ' WinForms and its common dialogs need a single-threaded apartment.
        MainThread.SetApartmentState(ApartmentState.STA)
        MainThread.IsBackground = True
        MainThread.Start()
        WaitFor(Function()
                    If failure IsNot Nothing Then Throw New Exception("start failed", failure)
                    Form = Application.OpenForms.OfType(Of frmMain).FirstOrDefault()
                    Return Form IsNot Nothing AndAlso Form.Visible
                End Function)
    End Sub

    ''' <summary>
    ''' Polls the condition every 20 ms for up to 30 seconds; the compiler fills line with the
    ''' caller's line number, so a timeout message names the wait that failed; a condition already
    ''' true returns without sleeping.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), <Runtime.CompilerServices.CallerLineNumber> Optional ByVal line As Integer = 0)
        Dim until As Date = Now.AddSeconds(30)
        Do Until condition()
            Assert.True(Now < until, "timed out at line " & line)
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Invoke returns only after the action has run on the UI thread; clicks that open a modal
    ''' dialog on that thread are sent with BeginInvoke instead, because Invoke would not return
    ''' while the dialog is open.
    ''' </summary>
    Private Sub OnForm(ByVal action As Action)
        Form.Invoke(New MethodInvoker(Sub() action()))
    End Sub

    ' Answers the dialog or message box that shows a button with this text, typing fileName first if given.
    Private Shared Sub Answer(ByVal button As String, Optional ByVal fileName As String = Nothing)
        ' These are declared outside the lambda so the matching form and button are still known
        ' after the wait ends.
        Dim dlg As Form = Nothing
        Dim ok As Button = Nothing
        WaitFor(Function()
                    ' The list is copied with ToArray because forms can open or close while it is
                    ' being searched; the button must match the text exactly, such as "Open",
                    ' "Save", "Yes" or "Cancel".
                    For Each dlg In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToArray()
                        ok = dlg.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = button)
                        If ok IsNot Nothing Then Return True
                    Next
                    Return False
                End Function)
        Thread.Sleep(300) ' lets the dialog's modal loop start before it is answered
        dlg.BeginInvoke(New MethodInvoker(Sub()
                                              ' The name box is the first control whose type is
                                              ' exactly ComboBox with DropDown style; it is filled
                                              ' and the button pressed in the same UI call, so the
                                              ' dialog reads the name when it closes.
                                              If fileName IsNot Nothing Then dlg.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = fileName
                                              ok.PerformClick()
                                          End Sub))
        ' Waiting until the dialog is hidden lets the next step start only after the answer has
        ' taken effect.
        WaitFor(Function() Not dlg.Visible)
    End Sub

    ' Presses "Create it!" and waits until the run's log panel has opened and closed again.
    Private Sub Create()
        ' Once the height has been 420 this stays true, so the wait ends only after 210, 420 and
        ' 210 again, not on the collapsed height seen before the run starts.
        Dim opened As Boolean = False
        OnForm(Sub() Form.cmdCreate.PerformClick())
        WaitFor(Function()
                    opened = opened OrElse Form.Height = 420
                    Return opened AndAlso Form.Height = 210
                End Function)
    End Sub

    Private Function LogLines() As String()
        ' Every item must be a String, or the cast throws.
        Return Form.lstLog.Items.Cast(Of String).ToArray()
    End Function

    Private Function MakeFile(ByVal name As String, ByVal content As String) As String
        Dim p As String = Path.Combine(Work, name)
        File.WriteAllText(p, content)
        Return p
    End Function

    ''' <summary>
    ''' Each call overwrites Theme.xml and pic.png in the work folder and packs them under their
    ''' bare names, so both sit at the archive root.
    ''' </summary>
    Private Function MakeTheme(ByVal name As String, ByVal xml As String) As String
        MakeFile("Theme.xml", xml)
        MakeFile("pic.png", "PNG")
        Dim thm As String = Path.Combine(Work, name)
        Using tar As TarArchive = TarArchive.CreateOutputTarArchive(File.Create(thm))
            For Each f As String In {"Theme.xml", "pic.png"}
                Dim entry As TarEntry = TarEntry.CreateEntryFromFile(Path.Combine(Work, f))
                entry.Name = f
                tar.WriteEntry(entry, False)
            Next
        End Using
        Return thm
    End Function

    Private Shared Function Untar(ByVal thm As String, ByVal folder As String) As String()
        Using s As Stream = File.OpenRead(thm), tar As TarArchive = TarArchive.CreateInputTarArchive(s, Text.Encoding.UTF8)
            tar.ExtractContents(folder)
        End Using
        ' Ordinal sorting puts "Theme.xml" before "pic.png", because 'T' (0x54) is less than 'p'
        ' (0x70), and the tests compare against that order.
        Return Directory.GetFileSystemEntries(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub Start_OpensFrmMainCollapsedWithItsDefaultPaths()
        StartApp()
        Assert.Equal(210, Form.Height)
        Assert.Equal(New Drawing.Size(420, 183), Form.ClientSize)
        Assert.Equal("tpa\preset\system\desktop\flash", Form.txtPathToMnu.Text)
        Assert.Equal("tpa\user\theme", Form.txtPathToTheme.Text)
    End Sub

    <Fact>
    Public Sub SelectButtons_PutTheChosenFilesIntoThemeAndFlashmenu()
        StartApp()
        Dim thm As String = MakeFile("my.thm", "x")
        Dim swf As String = MakeFile("menu.swf", "FWS")
        ' BeginInvoke is used because the click opens a modal open dialog, which Answer then fills
        ' in from this thread.
        Form.BeginInvoke(New MethodInvoker(Sub() Form.cmdSelectTheme.PerformClick()))
        Answer("Open", thm)
        WaitFor(Function() Form.txtTheme.Text = thm)
        Form.BeginInvoke(New MethodInvoker(Sub() Form.cmdSelectFlashmenu.PerformClick()))
        Answer("Open", swf)
        WaitFor(Function() Form.txtFlashmenu.Text = swf)
    End Sub

    <Fact>
    Public Sub CreateIt_GoodInput_LogsEachStepAndZipsTheRepackedThemeAndTheFlashmenu()
        StartApp()
        Dim thm As String = MakeTheme("my.thm", ThemeXml)
        Dim swf As String = MakeFile("menu.swf", "FWS")
        Dim zip As String = Path.Combine(Work, "out.zip")
        Dim apartment As ApartmentState = ApartmentState.Unknown
        ' This records the apartment of the thread that raises FileOk, which the check at the end
        ' compares with STA.
        AddHandler Form.dlgSavezip.FileOk, Sub() apartment = Thread.CurrentThread.GetApartmentState()
        OnForm(Sub()
                   Form.txtTheme.Text = thm
                   Form.txtFlashmenu.Text = swf
               End Sub)

        Create()
        Dim logged As String() = LogLines()
        Assert.Equal("Started Creating Process ...", logged.First())
        Assert.Contains("Found XML File: Theme.xml", logged)
        Assert.Contains("... Added the Flash-Menu Tag on Line 4!", logged)
        Assert.Contains("... pic.png added", logged)
        ' Before the zip is saved the run stops at the save dialog, so this is the last line so
        ' far.
        Assert.Equal("Save dialog Shown", logged.Last())

        Answer("Save", zip)
        WaitFor(Function() Form.cmdCreate.Enabled)
        ' The file must hold exactly the lines shown before the save, in the same order.
        Assert.Equal(logged, File.ReadAllLines(LogFile))
        Assert.Equal("Done", LogLines().Last())
        ' Index logged.Length is the first line added after the save dialog was answered.
        Assert.Equal("... The Zip is written!", LogLines()(logged.Length))
        Assert.Equal(ApartmentState.STA, apartment) ' as Windows' file dialogs need

        Dim unzipped As String = Path.Combine(Work, "unzipped")
        Call New FastZip().ExtractZip(zip, unzipped, "")
        ' The folders inside the zip follow the default txtPathToMnu and txtPathToTheme values
        ' checked in the start test.
        Assert.Equal("FWS", File.ReadAllText(Path.Combine(unzipped, "tpa", "preset", "system", "desktop", "flash", "menu.swf")))
        Dim untarred As String = Path.Combine(Work, "untarred")
        Assert.Equal({"Theme.xml", "pic.png"}, Untar(Path.Combine(unzipped, "tpa", "user", "theme", "my.thm"), untarred))
        ' Joining with vbCr after a leading empty item means the file starts with a CR, separates
        ' lines with CR only and has no trailing line break.
        Assert.Equal(String.Join(vbCr, {"", "<?xml version=""1.0""?>", "<Sony_Ericsson_theme version=""4.5"">", "  <Background_color Color=""0x000000""/>",
                                        "  <Desktop_style Type=""File"" Source=""menu.swf""/>", "  <Desktop_Text_Color Color=""0xFFFFFF""/>", "</Sony_Ericsson_theme>"}),
                     File.ReadAllText(Path.Combine(untarred, "Theme.xml")))
    End Sub

    <Fact>
    Public Sub CreateIt_OldDesktopStyleLine_IsDroppedOnYesAndKeptOnNo()
        StartApp()
        Dim old As String = "  <Desktop_style Type=""File"" Source=""old.swf""/>"
        Dim thm As String = MakeTheme("old.thm", ThemeXml.Replace("  <Background", old & vbCrLf & "  <Background"))
        Dim swf As String = MakeFile("menu.swf", "FWS")
        ' The repacked theme is read from the temp output folder, because the save dialog is
        ' cancelled and no zip is written.
        Dim repacked As String = Path.Combine(Path.GetTempPath(), "efm", "output", "tpa", "user", "theme", "old.thm")
        OnForm(Sub()
                   Form.txtTheme.Text = thm
                   Form.txtFlashmenu.Text = swf
               End Sub)

        ' "Yes" must drop the old Desktop_style line and "No" must keep it; in both cases the new
        ' tag is still inserted before Desktop_Text_Color.
        For Each button As String In {"Yes", "No"}
            OnForm(Sub() Form.cmdCreate.PerformClick())
            Answer(button)
            Answer("Cancel")
            ' A count of 1 means only the main form is left open.
            WaitFor(Function() Form.cmdCreate.Enabled AndAlso Application.OpenForms.Count = 1)
            Assert.Contains("... There is already a ""desktop_style""-Tag on Line 3", LogLines())
            Untar(repacked, Path.Combine(Work, button))
            Dim xml As String = File.ReadAllText(Path.Combine(Work, button, "Theme.xml"))
            Assert.Equal(button = "No", xml.Contains(old))
            Assert.Contains("  <Desktop_style Type=""File"" Source=""menu.swf""/>" & vbCr & "  <Desktop_Text_Color", xml)
        Next
    End Sub

    <Fact>
    Public Sub CreateIt_EachFailedCheck_LogsItsErrorAndEndsTheRun()
        StartApp()
        Dim good As String = MakeTheme("good.thm", ThemeXml)
        Dim swf As String = MakeFile("menu.swf", "FWS")
        Dim empty As String = Path.Combine(Work, "empty.thm")
        ' This gives a valid tar archive with no entries, so extraction works but finds no XML.
        TarArchive.CreateOutputTarArchive(File.Create(empty)).Close()
        ' Each row holds a theme path, a flashmenu path and the error expected as the last log
        ' line; theme.tar fails a check that notar.thm, with similar junk content, passes,
        ' reaching extraction instead.
        Dim cases As String()() = {
            New String() {"", "", "ERROR: Can´t find the Theme!"},
            New String() {MakeFile("theme.tar", "x"), "", "ERROR: Theme isn´t valid!"},
            New String() {good, "", "ERROR: Can´t find the Flashmenu!"},
            New String() {good, MakeFile("menu.txt", "FWS"), "ERROR: Flashmenu isn´t valid"},
            New String() {MakeFile("notar.thm", "no tar here"), swf, "ERROR: Theme is corrupt! Can´t extract it!"},
            New String() {empty, swf, "ERROR: Theme is corrupt! Can´t find any XML File!"},
            New String() {MakeTheme("noroot.thm", "<theme/>"), swf, "ERROR: Theme.xml is corrupt! Can´t find ""<sony_ericsson_theme"""}}

        For Each c As String() In cases
            OnForm(Sub()
                       Form.txtTheme.Text = c(0)
                       Form.txtFlashmenu.Text = c(1)
                   End Sub)
            Create()
            WaitFor(Function() Form.cmdCreate.Enabled)
            Assert.Equal(c(2), LogLines().Last())
            Assert.Equal(c(2), File.ReadAllLines(LogFile).Last())
        Next
    End Sub

    <Fact>
    Public Sub Close_EndsTheProgram()
        StartApp()
        OnForm(Sub() Form.cmdClose.PerformClick())
        ' Join returning true shows that Main returned within 10 seconds after the close.
        Assert.True(MainThread.Join(10000))
        Assert.True(Form.IsDisposed)
    End Sub
End Class
