' Lists every jetway.cfg found under the SODE folder named in SodeJetwaySound.ini. For each one it
' shows whether its top-level folder has a Sound subfolder, whether that folder holds any .wav
' file, and whether the cfg names a sound filename. Rows that fail a check are painted red, and a
' checkbox narrows the list to those rows. The context menu's Add Sound fills in what the selected
' rows lack and then reruns Form1_Load, so the list reflects the disk again. The list setup is
' repeated in three places, and both Add Sound and the report read subitems by index 0 to 4, so a
' column change must be made everywhere.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' The ini sits beside the executable. ini must stay declared before SodePath because field
    ''' initializers run in declaration order and SodePath reads through ini.
    ''' </summary>
    Public Inipfad As String = My.Application.Info.DirectoryPath & "\SodeJetwaySound.ini"
    Public ini As New INIDatei(Inipfad)
    Public sPath As String
    ''' <summary>
    ''' Also serves as the For Each loop variable in every scan, so after a scan it holds the last
    ''' cfg path visited.
    ''' </summary>
    Public sFile As String
    Public JetwayLayer As String = Nothing
    ''' <summary>
    ''' Read once when the form is constructed. The raw value builds sound folder and cfg paths,
    ''' while Form1_Load copies it into sPath with a trailing backslash for cutting relative paths.
    ''' </summary>
    Public SodePath As Object = ini.WertLesen("Settings", "SodePath", "", 1024)
    ''' <summary>
    ''' MySoundFolder, MySoundFile and MyCFGSetting hold the Yes/No results for the row being built
    ''' and are overwritten on every loop pass; Add Sound declares its own local MySoundFile and
    ''' leaves this field alone.
    ''' </summary>
    Public MySoundFolder As String = ""
    Public MySoundFile As String = ""
    Public myCount As Integer = 0
    Public FullPath As String = ""
    Public MyCFGSetting As String = ""
    Public SoundFolderPath As String = ""
    ''' <summary>
    ''' Reset only in Form1_Load; CheckBox1_CheckedChanged keeps adding to whatever count is left.
    ''' </summary>
    Public MissingCount As Integer = 0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Sode Jetway Sound v1.0"
        ToolStripStatusLabel1.Text = "...reading Jetway's"
        Refresh()

        sPath = SodePath
        ' Letztes Zeichen prüfen
        If sPath <> "" AndAlso Not sPath.EndsWith("\") Then
            ' The trailing separator makes sFile.Substring(sPath.Length) start just after it, so a
            ' file under sPath at EDDF\Jetways\jetway.cfg yields the relative text
            ' "EDDF\Jetways\jetway.cfg".
            sPath &= "\"
        End If

        ' The designer's list is replaced by a freshly built one every time this runs, which also
        ' empties the rows when Add Sound calls this handler again.
        LvJetway.Dispose()
        LvJetway = New ListView With {
            .View = View.Details,
            .Width = Me.Width - 50,
            .Height = Me.Height - 150,
            .Location = New Point(12, 32),
            .AllowColumnReorder = False,
            .GridLines = False,
            .Sorting = Windows.Forms.SortOrder.Ascending,
            .FullRowSelect = True,
            .HideSelection = False
        }
        LvJetway.Columns.Add("Jetway", 460, HorizontalAlignment.Left)
        LvJetway.Columns.Add("Sound Folder", 85, HorizontalAlignment.Left)
        LvJetway.Columns.Add("Sound File", 85, HorizontalAlignment.Left)
        LvJetway.Columns.Add("CFG Setting", 85, HorizontalAlignment.Left)
        ' Zero width hides this column, which holds each row's sound folder path; Add Sound reads
        ' it as SubItems(4) to create the folder and copy the file.
        LvJetway.Columns.Add("Folder", 0, HorizontalAlignment.Left)
        LvJetway.ContextMenuStrip = ContextMenuStrip1
        Me.Controls.Add(LvJetway)
        ' The list's top is at 32, so this places the checkbox 10 pixels below the list's bottom
        ' edge.
        CheckBox1.Location = New Point(22, LvJetway.Height + 42)

        ' If the configured folder isn't there the form closes without scanning.
        If Not Directory.Exists(sPath) Then
            MsgBox("Set 'SODE\SIMOBJECTS' Path first in SodeJetwaySound.ini!", vbApplicationModal, "ERROR")
            Me.Close()
        Else
            MissingCount = 0
            For Each sFile In My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchAllSubDirectories, "jetway.cfg")
                ' InStr returns 0 when "static" does not occur anywhere in the full path, so only
                ' cfg paths without it become rows.
                If InStr(sFile, "static") = 0 Then
                    ToolStripStatusLabel1.Text = "...reading Jetway.cfg's"
                    Dim LvItem As New ListViewItem(sFile.Substring(sPath.Length))
                    Dim SoundFolder As String = SplitString(sFile.Substring(sPath.Length)) & "\Sound"
                    ' Built from the raw SodePath rather than sPath and ending in a backslash; it
                    ' goes into the hidden column and becomes Add Sound's copy target.
                    SoundFolderPath = SodePath & "\" & SoundFolder & "\"
                    If Directory.Exists(SodePath & "\" & SoundFolder) Then
                        MySoundFolder = "Yes"
                        ' Only .wav files directly inside the Sound folder count; files in
                        ' subfolders or with other extensions leave Sound File at No.
                        myCount = My.Computer.FileSystem.GetFiles(SoundFolderPath, FileIO.SearchOption.SearchTopLevelOnly, "*.wav").Count
                        If myCount <> 0 Then
                            MySoundFile = "Yes"
                        Else
                            MySoundFile = "No"
                        End If
                    Else
                        MySoundFolder = "No"
                        MySoundFile = "No"
                    End If
                    Dim cfg As New INIDatei(sFile)
                    Dim filename = cfg.WertLesen("Sound", "filename", "", 1024)
                    ' Any result equal to the "" default passed above counts as No.
                    If filename <> "" Then
                        MyCFGSetting = "Yes"
                    Else
                        MyCFGSetting = "No"
                    End If
                    'ListView Color and report
                    If MySoundFolder = "No" Or MySoundFile = "No" Or MyCFGSetting = "No" Then
                        ' A row is flagged and counted once however many of its three checks
                        ' failed.
                        LvItem.BackColor = Color.Red
                        LvItem.ForeColor = Color.White
                        MissingCount += 1
                    End If
                    ' Subitem order must match the columns: 1 folder, 2 wav, 3 cfg, 4 hidden path.
                    LvItem.SubItems.Add(MySoundFolder)
                    LvItem.SubItems.Add(MySoundFile)
                    LvItem.SubItems.Add(MyCFGSetting)
                    LvItem.SubItems.Add(SoundFolderPath)
                    LvJetway.Items.Add(LvItem)
                End If
            Next
            ToolStripStatusLabel1.Text = "Ready"
            ' The total counts every non-static jetway.cfg found, red or not.
            ToolStripStatusLabel2.Text = " | Total Jetways: " & LvJetway.Items.Count & " | Jetways with missing sound: " & MissingCount
        End If
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Keeps the list 50 pixels narrower and 150 pixels shorter than the form, with the
        ' checkbox following its bottom edge.
        LvJetway.Width = Me.Width - 50
        LvJetway.Height = Me.Height - 150
        CheckBox1.Location = New Point(22, LvJetway.Height + 42)
    End Sub

    ''' <summary>
    ''' Returns the text before the first directory separator of this machine (Path.DirectorySeparatorChar),
    ''' trimmed, or the whole trimmed string if there is none. For example, "EDDF\Jetways\jetway.cfg" gives
    ''' "EDDF" on Windows, so every jetway under one top-level folder shares "EDDF\Sound".
    ''' </summary>
    Public Function SplitString(ByVal MyString) As Object
        Dim SeperatorPosition As Integer = 0
        ' InStr is 1-based: for "EDDF\Jetways\jetway.cfg" it returns 5, and Left with length 4
        ' keeps "EDDF".
        SeperatorPosition = InStr(1, MyString, Path.DirectorySeparatorChar)

        If SeperatorPosition <> 0 Then MyString = Strings.Left(MyString, SeperatorPosition - 1)
        SplitString = Trim(MyString)
    End Function

    ''' <summary>
    ''' Rebuilds the list from disk on each toggle rather than filtering the rows already shown,
    ''' repeating Form1_Load's scan with the checked state deciding which rows go in.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ToolStripStatusLabel1.Text = "...reading Jetway's"
        Refresh()
        'If checked show only Jetways with missing Sound
        If CheckBox1.Checked = True Then
            LvJetway.Dispose()
            LvJetway = New ListView With {
                .View = View.Details,
                .Width = Me.Width - 50,
                .Height = Me.Height - 150,
                .Location = New Point(12, 32),
                .AllowColumnReorder = False,
                .GridLines = False,
                .Sorting = Windows.Forms.SortOrder.Ascending,
                .FullRowSelect = True,
                .HideSelection = False
            }
            LvJetway.Columns.Add("Jetway", 460, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Sound Folder", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Sound File", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("CFG Setting", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Folder", 0, HorizontalAlignment.Left)
            LvJetway.ContextMenuStrip = ContextMenuStrip1
            Me.Controls.Add(LvJetway)

            For Each sFile In My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchAllSubDirectories, "jetway.cfg")
                If InStr(sFile, "static") = 0 Then
                    ToolStripStatusLabel1.Text = "...reading Jetway.cfg's"
                    Dim LvItem As New ListViewItem(sFile.Substring(sPath.Length))
                    Dim SoundFolder As String = SplitString(sFile.Substring(sPath.Length)) & "\Sound"
                    SoundFolderPath = SodePath & "\" & SoundFolder & "\"
                    If Directory.Exists(SodePath & "\" & SoundFolder) Then
                        MySoundFolder = "Yes"
                        myCount = My.Computer.FileSystem.GetFiles(SoundFolderPath, FileIO.SearchOption.SearchTopLevelOnly, "*.wav").Count
                        If myCount <> 0 Then
                            MySoundFile = "Yes"
                        Else
                            MySoundFile = "No"
                        End If
                    Else
                        MySoundFolder = "No"
                        MySoundFile = "No"
                    End If

                    Dim cfg As New INIDatei(sFile)
                    Dim filename = cfg.WertLesen("Sound", "filename", "", 1024)
                    If filename <> "" Then
                        MyCFGSetting = "Yes"
                    Else
                        MyCFGSetting = "No"
                    End If

                    'ListView Color and report
                    If MySoundFile = "No" Or MySoundFolder = "No" Or MyCFGSetting = "No" Then
                        ' Only failing rows are added, so every row in the filtered list is red.
                        ' The totals label isn't updated here and keeps the text from Form1_Load.
                        LvItem.BackColor = Color.Red
                        LvItem.ForeColor = Color.White
                        LvItem.SubItems.Add(MySoundFolder)
                        LvItem.SubItems.Add(MySoundFile)
                        LvItem.SubItems.Add(MyCFGSetting)
                        LvItem.SubItems.Add(SoundFolderPath)
                        LvJetway.Items.Add(LvItem)
                        MissingCount += 1
                    End If
                End If
            Next
            ToolStripStatusLabel1.Text = "Ready"
        Else
            ToolStripStatusLabel1.Text = "...reading Jetway's"
            Refresh()
            LvJetway.Dispose()
            LvJetway = New ListView With {
                .View = View.Details,
                .Width = Me.Width - 50,
                .Height = Me.Height - 150,
                .Location = New Point(12, 32),
                .AllowColumnReorder = False,
                .GridLines = False,
                .Sorting = Windows.Forms.SortOrder.Ascending,
                .FullRowSelect = True,
                .HideSelection = False
            }
            LvJetway.Columns.Add("Jetway", 460, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Sound Folder", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Sound File", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("CFG Setting", 85, HorizontalAlignment.Left)
            LvJetway.Columns.Add("Folder", 0, HorizontalAlignment.Left)
            LvJetway.ContextMenuStrip = ContextMenuStrip1
            Me.Controls.Add(LvJetway)

            For Each sFile In My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchAllSubDirectories, "jetway.cfg")
                If InStr(sFile, "static") = 0 Then
                    ToolStripStatusLabel1.Text = "...reading Jetway.cfg's"
                    Dim LvItem As New ListViewItem(sFile.Substring(sPath.Length))
                    Dim SoundFolder As String = SplitString(sFile.Substring(sPath.Length)) & "\Sound"
                    SoundFolderPath = SodePath & "\" & SoundFolder & "\"
                    If Directory.Exists(SodePath & "\" & SoundFolder) Then
                        MySoundFolder = "Yes"
                        myCount = My.Computer.FileSystem.GetFiles(SoundFolderPath, FileIO.SearchOption.SearchTopLevelOnly, "*.wav").Count
                        If myCount <> 0 Then
                            MySoundFile = "Yes"
                        Else
                            MySoundFile = "No"
                        End If
                    Else
                        MySoundFolder = "No"
                        MySoundFile = "No"
                        ' In this branch MissingCount rises only when the Sound folder is missing,
                        ' not for a missing wav or cfg entry.
                        MissingCount += 1
                    End If

                    Dim cfg As New INIDatei(sFile)
                    Dim filename = cfg.WertLesen("Sound", "filename", "", 1024)
                    If filename <> "" Then
                        MyCFGSetting = "Yes"
                    Else
                        MyCFGSetting = "No"
                    End If

                    'ListView Color and report
                    If MySoundFolder = "No" Or MySoundFile = "No" Or MyCFGSetting = "No" Then
                        LvItem.BackColor = Color.Red
                        LvItem.ForeColor = Color.White
                    End If
                    LvItem.SubItems.Add(MySoundFolder)
                    LvItem.SubItems.Add(MySoundFile)
                    LvItem.SubItems.Add(MyCFGSetting)
                    LvItem.SubItems.Add(SoundFolderPath)
                    LvJetway.Items.Add(LvItem)
                End If
            Next
            ToolStripStatusLabel1.Text = "Ready"
        End If
    End Sub

    ''' <summary>
    ''' Acts on the selected rows only; with rows present but none selected, the loop does nothing
    ''' and the list is still rescanned.
    ''' </summary>
    Private Sub AddSoundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddSoundToolStripMenuItem.Click
        If LvJetway.Items.Count = 0 Then Return
        Dim x As Integer = 0
        ' Ends up holding just the chosen file's name, used both as the copy's target name and as
        ' the filename written to the cfg.
        Dim MySoundFile As String = ""
        Dim SoundSource As String = ""
        OpenFileDialog1.Title = "Jetway Sound"
        OpenFileDialog1.FileName = "*.wav"
        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
        OpenFileDialog1.RestoreDirectory = True

        Dim Ergebnis As DialogResult = OpenFileDialog1.ShowDialog()

        If Ergebnis = DialogResult.OK Then
            MySoundFile = OpenFileDialog1.FileName
            SoundSource = MySoundFile
            MySoundFile = Path.GetFileName(MySoundFile)
        Else
            Exit Sub
        End If

        For x = 0 To LvJetway.SelectedItems.Count - 1
            'If No, Add Sounds folder
            If LvJetway.SelectedItems.Item(x).SubItems(1).Text = "No" Then
                If Not Directory.Exists(LvJetway.SelectedItems.Item(x).SubItems(4).Text) Then
                    Try
                        Directory.CreateDirectory(LvJetway.SelectedItems.Item(x).SubItems(4).Text)
                        LvJetway.SelectedItems.Item(x).SubItems(1).Text = "Yes"
                    Catch ex As Exception
                        MsgBox("Error, Sound folder could not be created!")
                    End Try
                End If
            End If

            'If No, Add Wav File
            If LvJetway.SelectedItems.Item(x).SubItems(2).Text = "No" Then
                Try
                    ' An existing file with the same name is kept rather than overwritten, and the
                    ' row is marked Yes either way.
                    If Not File.Exists(LvJetway.SelectedItems.Item(x).SubItems(4).Text & "\" & MySoundFile) Then
                        File.Copy(SoundSource, LvJetway.SelectedItems.Item(x).SubItems(4).Text & "\" & MySoundFile)
                        LvJetway.SelectedItems.Item(x).SubItems(2).Text = "Yes"
                    End If
                    LvJetway.SelectedItems.Item(x).SubItems(2).Text = "Yes"
                Catch
                    MsgBox("Error, Sound file could not be copied!")
                End Try
            End If

            'If No, Add Cfg Data to Jetway.cfg
            If LvJetway.SelectedItems.Item(x).SubItems(3).Text = "No" Then
                ' Column 0 holds the cfg path relative to the SODE folder, so joining it to
                ' SodePath gives the cfg file to edit.
                Dim FullPath As String = SodePath & "\" & LvJetway.SelectedItems.Item(x).SubItems(0).Text
                Dim cfg As New INIDatei(FullPath)
                ' Sets the chosen file name with looping on and a 0 to 300 distance range; the
                ' filename entry is the one the scan checks for the CFG Setting column.
                cfg.WertSchreiben("SOUND", "filename", MySoundFile)
                cfg.WertSchreiben("SOUND", "Loop", "True")
                cfg.WertSchreiben("SOUND", "min_distance", "0")
                cfg.WertSchreiben("SOUND", "max_distance", "300")
                LvJetway.SelectedItems.Item(x).SubItems(3).Text = "Yes"
            End If
        Next x

        ' Rescans everything, so the Yes marks set above are replaced by what is really on disk.
        ' The rebuilt list shows all rows even if CheckBox1 is checked.
        Form1_Load(sender, e)
    End Sub

    ''' <summary>
    ''' Exports whatever rows the list currently holds, so with CheckBox1 checked only flagged
    ''' jetways are written; the hidden folder column is left out.
    ''' </summary>
    Private Sub GenerateReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateReportToolStripMenuItem.Click
        Dim Report As String = ""
        Report = "Jetway;Sound Folder;Sound File;CFG Sektion" + ControlChars.NewLine
        For x = 0 To LvJetway.Items.Count - 1 Step 1
            ' Each line ends with a semicolon after the fourth field.
            Report = Report & LvJetway.Items(x).SubItems.Item(0).Text & ";" & LvJetway.Items(x).SubItems.Item(1).Text & ";" & LvJetway.Items(x).SubItems.Item(2).Text & ";" & LvJetway.Items(x).SubItems.Item(3).Text & ";" + ControlChars.NewLine
        Next

        ' Deleting first means the append-mode WriteAllText below always starts a fresh file
        ' instead of extending an old report.
        If File.Exists(My.Application.Info.DirectoryPath & "\Report.csv") Then
            File.Delete(My.Application.Info.DirectoryPath & "\Report.csv")
        End If
        My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\Report.csv", Report, True)
    End Sub
End Class
