' Packages a phone theme together with a Flash menu file into a zip. The Create button starts
' CreateIt on a background thread, which checks the chosen .thm tar and .swf and rebuilds a
' working tree under Tempdir. It then extracts the theme, edits its XML to reference the SWF,
' re-tars the theme into the output folder and copies the SWF beside it. Finally it shows a save
' dialog whose FileOk handler zips that output folder. Progress goes to lstLog, which ShowHideLog
' slides open at the start of a run and closed at its end.
Imports System.Threading
Imports System.IO
Imports ICSharpCode.SharpZipLib.Tar
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class frmMain

#Region "Init Func"
    ''' <summary>
    ''' Root of the working tree shared by CreateIt and dlgSavezip_FileOk: thm holds the extracted
    ''' theme and output holds everything that ends up in the zip. It is deleted and recreated on
    ''' each run.
    ''' </summary>
    Dim Tempdir As String = Path.GetTempPath & "\efm"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Turns off the cross-thread check, so CreateIt and Log can set Enabled, Height and list
        ' items directly from the worker thread.
        CheckForIllegalCrossThreadCalls = False
    End Sub
#End Region

#Region "Log Stuff"
    Private Sub ShowHideLog()
        ' Height 210 marks the collapsed form, so every call toggles it. Each exit path of
        ' CreateIt calls this once more to undo the expand made at its start.
        ' The slides set Height from the worker thread; waiting on the form's own thread first lets
        ' Height show the last slide where that thread applies it later (as Mono does).
        Me.Invoke(New Action(AddressOf Me.Update))
        If Me.Height = 210 Then
            ' Clearing on expand means the log file written on collapse holds only the current
            ' run.
            lstLog.Items.Clear()
            Dim i As Int32
            For i = 210 To 420
                Me.Height = i
            Next
        Else
            ' Keeps the final log lines on screen for three seconds before the collapse.
            Thread.Sleep(3000)
            Dim i As Int32
            ' Steps of 2 run from 420 down to exactly 210 (106 heights), because the span is even.
            ' The next call's test for 210 therefore sees a collapsed form again.
            For i = 420 To 210 Step -2
                Me.Height = i
            Next

            Dim varlog As String = ""
            For i = 0 To (lstLog.Items.Count - 1)
                varlog &= lstLog.Items.Item(i) & vbNewLine
            Next
            ' A failed write is ignored, so the button below is re-enabled either way.
            Try
                File.WriteAllText("C:\Easy-Flashmenu.log", varlog)
            Catch
            End Try
            ' Only the collapse branch re-enables the button, so a second run cannot start while
            ' one is in progress.
            cmdCreate.Enabled = True
        End If
    End Sub

    Private Sub Log(ByVal msg As String)
        lstLog.Items.Add(msg)
    End Sub
#End Region

#Region "Create It Stuff"
    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
        Dim worker As Thread
        ' Running the work on its own thread lets the form keep painting the log slide and new
        ' entries.
        worker = New Thread(AddressOf CreateIt)
        worker.IsBackground = True
        ' The save dialog at the end of CreateIt needs a single-threaded apartment.
        worker.SetApartmentState(ApartmentState.STA)
        worker.Priority = ThreadPriority.Lowest
        worker.Start()

    End Sub

    Private Sub CreateIt()
        ' Stays disabled until the collapse in ShowHideLog at any of CreateIt's exits.
        cmdCreate.Enabled = False
        ShowHideLog()

        Log("Started Creating Process ...")

#Region "Check Path and Stuff"
        Log("Checking Theme ...")
        If File.Exists(txtTheme.Text) = False Then
            Log("ERROR: Can´t find the Theme!")
            ShowHideLog()
            Exit Sub
        End If

        ' ToUpper makes the extension test case-insensitive, so "a.Thm" passes; the .SWF test
        ' below works the same way.
        If txtTheme.Text.ToUpper.EndsWith(".THM") = False Then
            Log("ERROR: Theme isn´t valid!")
            ShowHideLog()
            Exit Sub
        End If

        Log("Checking Flashmenu...")
        If File.Exists(txtFlashmenu.Text) = False Then
            Log("ERROR: Can´t find the Flashmenu!")
            ShowHideLog()
            Exit Sub
        End If

        If txtFlashmenu.Text.ToUpper.EndsWith(".SWF") = False Then
            Log("ERROR: Flashmenu isn´t valid")
            ShowHideLog()
            Exit Sub
        End If

        Log("Checking Tempdir...")
        If Directory.Exists(Tempdir) = True Then
            Log("... Temp directory exists!")
            Try
                ' A delete failure is swallowed and caught by the existence check that follows.
                ' Clearing the folder stops files from an earlier theme leaking into the new
                ' archive or zip.
                Directory.Delete(Tempdir, True)
            Catch
            End Try

            If Directory.Exists(Tempdir) = True Then
                Log("ERROR: Can´t delete temp directory!")
                ShowHideLog()
                Exit Sub
            Else
                Log("... ... Temp directory deleted!")
            End If
        End If

        Log("Creating Temp-Tree")
        If Directory.CreateDirectory(Tempdir).Exists = True Then
            Log("... \ is created")
        Else
            Log("ERROR: Can´t create \")
            ShowHideLog()
            Exit Sub
        End If

        If Directory.CreateDirectory(Tempdir & "\thm").Exists = True Then
            Log("... \thm\ is created")
        Else
            Log("ERROR: Can´t create \thm\")
            ShowHideLog()
            Exit Sub
        End If

        If Directory.CreateDirectory(Tempdir & "\output").Exists = True Then
            Log("... \output\ is created")
        Else
            Log("ERROR: Can´t create \output\")
            ShowHideLog()
            Exit Sub
        End If

        ' The text box value is used as a relative subfolder of output, and it becomes a folder
        ' inside the final zip.
        If Directory.CreateDirectory(Tempdir & "\output\" & txtPathToTheme.Text).Exists = True Then
            Log("... \output\" & txtPathToTheme.Text & " is created")
        Else
            Log("ERROR: Can´t create \output\ " & txtPathToTheme.Text)
            ShowHideLog()
            Exit Sub
        End If

        If Directory.CreateDirectory(Tempdir & "\output\" & txtPathToMnu.Text).Exists = True Then
            Log("... \output\" & txtPathToMnu.Text & " is created")
        Else
            Log("ERROR: Can´t create \output\ " & txtPathToMnu.Text)
            ShowHideLog()
            Exit Sub
        End If
#End Region

#Region "Exctract Theme"
        Log("Extracting Theme...")

        Try
            ' Using closes the file even when extraction throws, and any exception is reported as
            ' a corrupt theme.
            Using myStream As System.IO.Stream = New FileStream(txtTheme.Text, FileMode.Open, FileAccess.Read)
                Dim myTar As TarArchive = TarArchive.CreateInputTarArchive(myStream)
                myTar.ExtractContents(Tempdir & "\thm")
                myTar.Close()
            End Using
        Catch
            Log("ERROR: Theme is corrupt! Can´t extract it!")
            ShowHideLog()
            Exit Sub
        End Try
#End Region

#Region "Insert RAW-Tag and look it up"
        Dim myXML As String = ""

        ' Only top-level files are scanned and the suffix test is case-sensitive. If several .xml
        ' files exist, the last one listed wins.
        For Each f As String In Directory.GetFiles(Tempdir & "\thm")
            Log("... Found: " & Path.GetFileName(f))
            If f.EndsWith(".xml") Then
                myXML = Path.GetFileName(f)
            End If
        Next

        If myXML = "" Then
            Log("ERROR: Theme is corrupt! Can´t find any XML File!")
            ShowHideLog()
            Exit Sub
        End If

        Log("Found XML File: " & myXML)

        Dim sr As New StreamReader(Tempdir & "\thm\" & myXML)
        Dim rawstring As String = sr.ReadToEnd
        sr.Close()

        ' The root-tag check is case-insensitive, but the tag must appear somewhere in the text.
        If rawstring.ToUpper.Contains("<SONY_ERICSSON_THEME") = False Then
            Log("ERROR: " & myXML & " is corrupt! Can´t find ""<sony_ericsson_theme""")
            ShowHideLog()
            Exit Sub
        End If


        Dim i As Integer = 0
        Dim addIt As Boolean = True
        Dim newXML As String = ""

        For Each myline As String In File.ReadAllLines(Tempdir & "\thm\" & myXML)
            ' ReadAllLines strips line endings, so each line is prefixed with a CR. Lines "a","b"
            ' rebuild as CR a CR b, with a leading CR.
            myline = vbCr & myline
            i = i + 1

            If myline.ToUpper.Contains("<DESKTOP_STYLE") Then
                Log("... There is already a ""desktop_style""-Tag on Line " & i.ToString)

                ' The prompt appears once per matching line; answering Yes drops that line from
                ' the rebuilt XML.
                If MsgBox("There is already a Flashmenu-Tag on Line " & i.ToString & "! Remove it?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    newXML &= myline
                End If
            ElseIf myline.ToUpper.Contains("<DESKTOP_T") And addIt = True Then
                ' The new tag goes on its own line before the matching line. It names only the SWF
                ' file, which is copied under txtPathToMnu further down.
                newXML &= vbCr & "  <Desktop_style Type=""File"" Source=""" & Path.GetFileName(txtFlashmenu.Text) & """/>" & myline

                Log("... Added the Flash-Menu Tag on Line " & i.ToString & "!")

                addIt = False
            Else
                newXML &= myline
            End If
        Next
        ' Overwriting the extracted XML makes the re-tar below pick up the edited version.
        File.WriteAllText(Tempdir & "\thm\" & myXML, newXML)
#End Region

#Region "Create Tar"
        Log("Tar´ing Theme...")
        ' The rebuilt archive keeps the input theme's file name, inside the txtPathToTheme
        ' subfolder.
        Dim MyTar2 As TarArchive = TarArchive.CreateOutputTarArchive(New FileStream(Tempdir & "\output\" & txtPathToTheme.Text & "\" & Path.GetFileName(txtTheme.Text), FileMode.OpenOrCreate))
        For Each f2 As String In Directory.GetFiles(Tempdir & "\thm")
            Dim entry As TarEntry = TarEntry.CreateEntryFromFile(f2)
            ' Reducing the name to the bare file keeps archive entries flat, without the temp
            ' path.
            entry.Name = Path.GetFileName(f2)

            ' No recursion, matching the top-level-only GetFiles above.
            MyTar2.WriteEntry(entry, False)

            Log("... " & entry.Name & " added")
        Next
        MyTar2.Close()

        My.Computer.FileSystem.CopyFile(txtFlashmenu.Text, Tempdir & "\output\" & txtPathToMnu.Text & "\" & Path.GetFileName(txtFlashmenu.Text))
#End Region

        Log("Save dialog Shown")
        ' This collapse writes the log file and re-enables the button before the zip exists. The
        ' "Zip is written" and "Done" lines therefore only reach the list, not that file.
        ShowHideLog()
        ' Cancelling leaves the output tree unzipped until the next run deletes it.
        dlgSavezip.ShowDialog()

    End Sub

    Private Sub dlgSelectThm_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgSelectThm.FileOk
        txtTheme.Text = dlgSelectThm.FileName
    End Sub

    Private Sub dlgSelectSWF_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgSelectSWF.FileOk
        txtFlashmenu.Text = dlgSelectSWF.FileName
    End Sub

    Private Sub cmdSelectTheme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectTheme.Click
        dlgSelectThm.ShowDialog()
    End Sub

    Private Sub cmdSelectFlashmenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFlashmenu.Click
        dlgSelectSWF.ShowDialog()
    End Sub

    Private Sub dlgSavezip_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgSavezip.FileOk
        Dim myFZ As New FastZip
        ' Recursive, so the theme and menu subfolders appear as folders in the zip, relative to
        ' output.
        myFZ.CreateZip(dlgSavezip.FileName, Tempdir & "\output\", True, "")

        Log("... The Zip is written!")
        Log("Done")
    End Sub
#End Region

#Region "Close"
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region
End Class
