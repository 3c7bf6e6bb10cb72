Imports System.IO

''' <summary>
''' Liest und schreibt Werte einer INI-Datei (SodeJetwaySound.ini, jetway.cfg). Sektionen und
''' Schlüssel werden ohne Rücksicht auf Groß- und Kleinschreibung gefunden.
''' </summary>
Public Class INIDatei
    Private ReadOnly Pfad As String

    Public Sub New(ByVal Pfad As String)
        Me.Pfad = Pfad
    End Sub

    ''' <summary>
    ''' Gibt den getrimmten Wert des Schlüssels zurück, gekürzt auf die Puffergröße (ohne das
    ''' Endzeichen), oder Standard, wenn Datei, Sektion oder Schlüssel fehlen.
    ''' </summary>
    Public Function WertLesen(ByVal Sektion As String, ByVal Schluessel As String, ByVal Standard As String, ByVal Groesse As Integer) As String
        If Not File.Exists(Pfad) Then Return Standard
        Dim Zeilen As New List(Of String)(File.ReadAllLines(Pfad))
        Dim Zeile As Integer = Suchen(Zeilen, Sektion, Schluessel, Nothing)
        If Zeile < 0 Then Return Standard
        Dim Wert As String = Zeilen(Zeile).Substring(Zeilen(Zeile).IndexOf("="c) + 1).Trim()
        Return Strings.Left(Wert, Groesse - 1)
    End Function

    ''' <summary>
    ''' Setzt den Schlüssel in der Sektion; legt Schlüssel, Sektion oder Datei an, wenn sie fehlen.
    ''' Alle anderen Zeilen bleiben, wie sie sind.
    ''' </summary>
    Public Sub WertSchreiben(ByVal Sektion As String, ByVal Schluessel As String, ByVal Wert As String)
        Dim Zeilen As New List(Of String)
        If File.Exists(Pfad) Then Zeilen.AddRange(File.ReadAllLines(Pfad))
        Dim SektionEnde As Integer
        Dim Zeile As Integer = Suchen(Zeilen, Sektion, Schluessel, SektionEnde)
        If Zeile >= 0 Then
            Zeilen(Zeile) = Schluessel & "=" & Wert
        ElseIf SektionEnde >= 0 Then
            Zeilen.Insert(SektionEnde, Schluessel & "=" & Wert)
        Else
            Zeilen.Add("[" & Sektion & "]")
            Zeilen.Add(Schluessel & "=" & Wert)
        End If
        File.WriteAllLines(Pfad, Zeilen)
    End Sub

    ''' <summary>
    ''' Gibt die Zeile des Schlüssels in der ersten passenden Sektion zurück, sonst -1.
    ''' SektionEnde ist die Zeile nach dem letzten nicht leeren Eintrag der Sektion, oder -1,
    ''' wenn die Sektion fehlt.
    ''' </summary>
    Private Function Suchen(ByVal Zeilen As List(Of String), ByVal Sektion As String, ByVal Schluessel As String, ByRef SektionEnde As Integer) As Integer
        Dim InSektion As Boolean = False
        SektionEnde = -1
        For i As Integer = 0 To Zeilen.Count - 1
            Dim Zeile As String = Zeilen(i).Trim()
            If Zeile.StartsWith("[") AndAlso Zeile.EndsWith("]") Then
                If InSektion Then Exit For
                InSektion = String.Equals(Zeile.Substring(1, Zeile.Length - 2).Trim(), Sektion, StringComparison.OrdinalIgnoreCase)
                If InSektion Then SektionEnde = i + 1
            ElseIf InSektion AndAlso Zeile <> "" Then
                SektionEnde = i + 1
                Dim Gleich As Integer = Zeile.IndexOf("="c)
                If Gleich > 0 AndAlso String.Equals(Zeile.Substring(0, Gleich).Trim(), Schluessel, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function
End Class
