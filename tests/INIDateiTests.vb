Imports System.IO

Public Class INIDateiTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file for each test instance. Dispose deletes it, even after
    ''' a test has deleted it and written it again.
    ''' </summary>
    Private ReadOnly Pfad As String = Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Pfad)
    End Sub

    <Fact>
    Public Sub WertLesen_FindsTrimmedValueInAnyCaseElseDefault()
        ' [Settings] also has a filename key, which must be skipped. The [Sound] key differs in
        ' case and has spaces around the key and the value.
        File.WriteAllLines(Pfad, {"[Settings]", "filename=other.wav", "[Sound]", "Loop=False", " FileName = gate.wav "})
        Dim Datei As New INIDatei(Pfad)
        Assert.Equal("gate.wav", Datei.WertLesen("sound", "filename", "", 1024))
        ' A size of 5 keeps 4 characters, so "gate.wav" becomes "gate".
        Assert.Equal("gate", Datei.WertLesen("Sound", "filename", "", 5))
        Assert.Equal("-", Datei.WertLesen("Sound", "max_distance", "-", 1024))
        Assert.Equal("-", Datei.WertLesen("Effects", "filename", "-", 1024))
        Assert.Equal("-", New INIDatei(Pfad & ".missing").WertLesen("Sound", "filename", "-", 1024))
    End Sub

    <Fact>
    Public Sub WertSchreiben_SetsKeyInExistingSectionAndKeepsOtherLines()
        ' The blank line marks the end of [Sound]'s entries, so a new key goes in after loop=False
        ' and before that blank line.
        File.WriteAllLines(Pfad, {"; jetway", "[Sound]", "loop=False", "", "[Jetway]", "Loop=x"})
        Dim Datei As New INIDatei(Pfad)
        Datei.WertSchreiben("SOUND", "filename", "gate.wav")
        ' The key loop is matched regardless of case, and the line is rewritten with the name
        ' passed in, "Loop".
        Datei.WertSchreiben("SOUND", "Loop", "True")
        Assert.Equal({"; jetway", "[Sound]", "Loop=True", "filename=gate.wav", "", "[Jetway]", "Loop=x"}, File.ReadAllLines(Pfad))
    End Sub

    <Fact>
    Public Sub WertSchreiben_AddsSectionOrFile()
        File.WriteAllLines(Pfad, {"[Jetway]", "name=A"})
        Call New INIDatei(Pfad).WertSchreiben("SOUND", "Loop", "True")
        ' A missing section is appended at the end, using the section name exactly as passed in.
        Assert.Equal({"[Jetway]", "name=A", "[SOUND]", "Loop=True"}, File.ReadAllLines(Pfad))
        File.Delete(Pfad)
        Call New INIDatei(Pfad).WertSchreiben("SOUND", "Loop", "True")
        Assert.Equal({"[SOUND]", "Loop=True"}, File.ReadAllLines(Pfad))
    End Sub
End Class
