Imports System.IO
Imports System.Reflection

' Drives Form1 as the program does: writes SodeJetwaySound.ini beside the program, then creates and
' shows the form. The jobs share that ini and Report.csv, so they stay in this one class.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The folder holding Form1's assembly. Starten writes SodeJetwaySound.ini here, and the report
    ''' test reads Report.csv from here. Both files outlive each test, because Dispose removes only
    ''' Sode.
    ''' </summary>
    Private ReadOnly Programm As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    ''' <summary>
    ''' Each test instance gets its own random folder under the temp path. The constructor fills it,
    ''' and Dispose deletes it with everything below it.
    ''' </summary>
    Private ReadOnly Sode As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private Fenster As Form1

    ' EDDF has all three; EDDM has none ([Sound] only with Loop); KJFK has an empty Sound folder.
    ' EDDF's static jetway.cfg is never listed.
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Sode, "EDDF", "Sound"))
        Directory.CreateDirectory(Path.Combine(Sode, "EDDF", "Jetways"))
        Directory.CreateDirectory(Path.Combine(Sode, "EDDF", "static"))
        Directory.CreateDirectory(Path.Combine(Sode, "EDDM", "Jetways"))
        Directory.CreateDirectory(Path.Combine(Sode, "KJFK", "Sound"))
        File.WriteAllText(Path.Combine(Sode, "EDDF", "Sound", "jetway.wav"), "EDDF")
        ' EDDF's cfg lies in a Jetways subfolder, so its row is listed as EDDF\Jetways\jetway.cfg.
        File.WriteAllText(Path.Combine(Sode, "EDDF", "Jetways", "jetway.cfg"), "[Sound]" & vbLf & "filename=jetway.wav" & vbLf)
        File.WriteAllText(Path.Combine(Sode, "EDDF", "static", "jetway.cfg"), "")
        File.WriteAllText(Path.Combine(Sode, "EDDM", "Jetways", "jetway.cfg"), "[Sound]" & vbLf & "Loop=False" & vbLf)
        ' KJFK's cfg sits directly in the airport folder, so its row path has no Jetways part. Its
        ' Sound folder exists but holds no wav, which gives the expected Yes;No;Yes row.
        File.WriteAllText(Path.Combine(Sode, "KJFK", "jetway.cfg"), "[Sound]" & vbLf & "filename=jetway.wav" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Fenster stays Nothing in tests that never call Starten, such as the SplitString test.
        If Fenster IsNot Nothing Then Fenster.Dispose()
        Directory.Delete(Sode, True)
    End Sub

    Private Sub Starten(SodePath As String)
        ' The ini is rewritten on every start. With an empty SodePath the line becomes a bare
        ' "SodePath=".
        File.WriteAllText(Path.Combine(Programm, "SodeJetwaySound.ini"), "[Settings]" & vbLf & "SodePath=" & SodePath & vbLf)
        Fenster = New Form1()
        Fenster.Show()
        ' Handles the window messages queued by showing the form before the test inspects its
        ' controls.
        Application.DoEvents()
    End Sub

    Private Function Liste() As ListView
        ' Single throws unless the form has exactly one ListView among its direct controls.
        Return Fenster.Controls.OfType(Of ListView)().Single()
    End Function

    Private Function Zeilen() As String()
        ' Each row becomes its first four cell texts joined by ';', for example
        ' "EDDF\Jetways\jetway.cfg;Yes;Yes;Yes". Any further subitems are ignored.
        Return Liste().Items.Cast(Of ListViewItem)().Select(Function(Zeile) String.Join(";", Zeile.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(4).Select(Function(Zelle) Zelle.Text))).ToArray()
    End Function

    Private Function Status() As String
        ' The item texts are joined with no separator, so the " | " parts of the expected status
        ' must come from the items' own texts.
        Return String.Concat(Fenster.Controls.OfType(Of StatusStrip)().Single().Items.Cast(Of ToolStripItem)().Select(Function(Eintrag) Eintrag.Text))
    End Function

    Private Sub Klicken(Menuepunkt As String)
        ' Matches the context-menu item by its exact text; Single throws if none or several match.
        ' PerformClick runs the item's Click handlers before returning.
        Liste().ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(Eintrag) Eintrag.Text = Menuepunkt).PerformClick()
    End Sub

    ' The form's controls and theirs, all the way down.
    Private Shared Function Steuerelemente(Eltern As Control) As IEnumerable(Of Control)
        Return Eltern.Controls.Cast(Of Control)().SelectMany(Function(Kind) {Kind}.Concat(Steuerelemente(Kind)))
    End Function

    ' Runs Ausloeser and, once a form titled Titel opens (a modal dialog), hands it to Antwort.
    Private Sub Antworten(Titel As String, Antwort As Action(Of Form), Ausloeser As Action)
        ' While Ausloeser blocks in a modal dialog, the dialog's message loop still delivers this
        ' timer's ticks. That is how the dialog can be found and answered.
        Dim Uhr As New Timer With {.Interval = 100}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.Text = Titel)
                                 If Dialog Is Nothing Then Return
                                 ' Stopped before Antwort runs, so a later tick cannot hand the
                                 ' same dialog over a second time.
                                 Uhr.Stop()
                                 Antwort(Dialog)
                             End Sub
        Uhr.Start()
        Ausloeser()
        Uhr.Dispose()
    End Sub

    <Fact>
    Public Sub Start_MissingOrEmptyFolder_ShowsMessageAndCloses()
        ' A folder that does not exist and an empty SodePath must both end in the same error
        ' message.
        For Each SodePath As String In {Path.Combine(Sode, "missing"), ""}
            Dim Meldung As String = Nothing
            Antworten("ERROR", Sub(Dialog)
                                   ' Reads the dialog's non-public instance field msgbox_text
                                   ' through reflection to get the text it shows.
                                   Meldung = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)
                                   Dialog.Close()
                               End Sub, Sub() Starten(SodePath))
            Assert.Equal("Set 'SODE\SIMOBJECTS' Path first in SodeJetwaySound.ini!", Meldung)
            Assert.Equal("Sode Jetway Sound v1.0", Fenster.Text)
            ' The form has set its title and then disposed itself once the error dialog was
            ' closed.
            Assert.True(Fenster.IsDisposed)
        Next
    End Sub

    <Fact>
    Public Sub Scan_ListsEveryJetwayWithItsSoundState()
        Starten(Sode)
        Assert.Equal({Path.Combine("EDDF", "Jetways", "jetway.cfg") & ";Yes;Yes;Yes",
                      Path.Combine("EDDM", "Jetways", "jetway.cfg") & ";No;No;No",
                      Path.Combine("KJFK", "jetway.cfg") & ";Yes;No;Yes"}, Zeilen())
        ' The two red rows are the two with No in the Sound File column, which matches the count
        ' of 2 in the status.
        Assert.Equal({False, True, True}, Liste().Items.Cast(Of ListViewItem)().Select(Function(Zeile) Zeile.BackColor = Color.Red))
        Assert.Equal("Ready | Total Jetways: 3 | Jetways with missing sound: 2", Status())
    End Sub

    <Fact>
    Public Sub Filter_ShowsOnlyMissingThenAllFromDisk()
        Starten(Sode)
        Dim Filter As CheckBox = Fenster.Controls.OfType(Of CheckBox)().Single()
        ' The wav is written after the scan, so the rows shown at this point no longer match the
        ' disk.
        File.WriteAllText(Path.Combine(Sode, "KJFK", "Sound", "gate.wav"), "")
        Filter.Checked = True
        ' Only EDDM is listed; KJFK, which now has a wav on disk, is not shown.
        Assert.Equal({Path.Combine("EDDM", "Jetways", "jetway.cfg") & ";No;No;No"}, Zeilen())
        Filter.Checked = False
        Assert.Equal(3, Zeilen().Length)
        ' Unchecking must read the disk again, so KJFK's Sound File turns from No to Yes.
        Assert.Equal(Path.Combine("KJFK", "jetway.cfg") & ";Yes;Yes;Yes", Zeilen()(2))
    End Sub

    <Fact>
    Public Sub AddSound_CreatesFolderCopiesWavAndWritesCfg()
        Dim Quelle As String = Path.Combine(Sode, "gate.wav")
        File.WriteAllText(Quelle, "neu")
        Starten(Sode)
        ' Row 1 is EDDM, the jetway with no Sound folder.
        Liste().Items(1).Selected = True
        Antworten("Jetway Sound", Sub(Dialog)
                                      ' In the file dialog, the name box is the ComboBox whose
                                      ' text is "*.wav". A full path is typed there and then Open
                                      ' is clicked.
                                      Steuerelemente(Dialog).OfType(Of ComboBox)().First(Function(Feld) Feld.Text = "*.wav").Text = Quelle
                                      Steuerelemente(Dialog).OfType(Of Button)().First(Function(Knopf) Knopf.Text = "Open").PerformClick()
                                  End Sub, Sub() Klicken("Add Sound"))
        ' The Sound folder is created, and the file is copied under its own name.
        Assert.Equal("neu", File.ReadAllText(Path.Combine(Sode, "EDDM", "Sound", "gate.wav")))
        ' Loop=False is overwritten in place, and the new keys follow it in this order.
        Assert.Equal({"[Sound]", "Loop=True", "filename=gate.wav", "min_distance=0", "max_distance=300"},
                     File.ReadAllLines(Path.Combine(Sode, "EDDM", "Jetways", "jetway.cfg")))
        Assert.Equal(Path.Combine("EDDM", "Jetways", "jetway.cfg") & ";Yes;Yes;Yes", Zeilen()(1))
        ' The copy goes only to the selected jetway's airport.
        Assert.False(File.Exists(Path.Combine(Sode, "KJFK", "Sound", "gate.wav")))
        ' The missing count drops from 2 to 1.
        Assert.Equal("Ready | Total Jetways: 3 | Jetways with missing sound: 1", Status())
    End Sub

    <Fact>
    Public Sub GenerateReport_ReplacesReportCsvWithListedRows()
        ' The stale content must be replaced, not appended to.
        File.WriteAllText(Path.Combine(Programm, "Report.csv"), "old")
        Starten(Sode)
        Klicken("Generate report")
        ' Unlike the list rows, each report line ends with ';' and CRLF, and a header line comes
        ' first.
        Assert.Equal("Jetway;Sound Folder;Sound File;CFG Sektion" & vbCrLf &
                     Path.Combine("EDDF", "Jetways", "jetway.cfg") & ";Yes;Yes;Yes;" & vbCrLf &
                     Path.Combine("EDDM", "Jetways", "jetway.cfg") & ";No;No;No;" & vbCrLf &
                     Path.Combine("KJFK", "jetway.cfg") & ";Yes;No;Yes;" & vbCrLf,
                     File.ReadAllText(Path.Combine(Programm, "Report.csv")))
    End Sub

    <Fact>
    Public Sub Resize_ListAndCheckBoxFollowTheWindow()
        Starten(Sode)
        Fenster.Size = New Size(900, 600)
        ' The list keeps a 50 by 150 margin: 900 - 50 = 850 wide and 600 - 150 = 450 high.
        Assert.Equal(New Size(850, 450), Liste().Size)
        ' The checkbox keeps x = 22, and its y = 600 - 108 = 492 follows the bottom edge.
        Assert.Equal(New Point(22, 492), Fenster.Controls.OfType(Of CheckBox)().Single().Location)
    End Sub

    <Fact>
    Public Sub SplitString_CutsAtTheFirstDirectorySeparator()
        ' The form is only constructed, never shown, so no ini is needed.
        Dim Formular As New Form1()
        Assert.Equal("EDDF", Formular.SplitString(" EDDF " & Path.DirectorySeparatorChar & "Jetways" & Path.DirectorySeparatorChar & "jetway.cfg"))
        ' The input is trimmed, and text without a separator comes back whole.
        Assert.Equal("jetway.cfg", Formular.SplitString(" jetway.cfg "))
        Formular.Dispose()
    End Sub
End Class
