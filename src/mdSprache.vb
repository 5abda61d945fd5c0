' Holds the add-in's interface strings in one shared array, filled in German or English by
' SetSpracheID and read by index through SprachText, together with the public demo and licence
' settings. SetSpracheID must run before any SprachText call, because until then every entry is
' Nothing. Both language routines fill the same 21 slots, so each index means the same message in
' either language.
Option Strict On
Option Explicit On

Module mdSprache
    Private SpracheID As Integer
    ''' <summary>
    ''' Indices 0 to 20. Several entries, such as 11 to 14 and 16 to 18, are fragments with leading
    ''' or trailing spaces that are meant to be joined into longer messages.
    ''' </summary>
    Private Texte(20) As String
    ''' <summary>
    ''' Starts in demo mode; frmUpdate then appends " Demo" to its title and applies its chart-count
    ''' limit.
    ''' </summary>
    Public Demo As Boolean = True
    Public Lizenz As String = "Demo"

    Public Sub SetSpracheID(ByVal LanguageID As Short)
        'Standardsprache ist Englisch (LanguageID = 1033)
        'weitere Sprachen:
        'LanguageID = 1031; 'Deutsch (Deutschland)
        Select Case LanguageID
            Case 1031
                SpracheID = LanguageID
                Call Deutsch()
            ' Any ID other than 1031, including 0 or an unknown locale, falls back to English and
            ' records 1033.
            Case Else
                SpracheID = 1033
                Call Englisch()
        End Select
    End Sub
    Private Sub Deutsch()
        'AutoTextAdd_Text
        'AddInCommand.Label
        Texte(0) = "Definition"
        Texte(1) = "Daten aktualisieren"
        Texte(2) = "Daten definieren"
        Texte(3) = "Datei:"
        Texte(4) = "Tabelle:"
        Texte(5) = "Bereich:"
        Texte(6) = "Schließen"
        Texte(7) = "Diagramm aktualiseren"
        Texte(8) = "Daten speichern"
        Texte(9) = "Aktualisierung abgeschlossen." & vbCrLf & "Sollen die Änderungen in der Datei gespeichert werden?"
        ' The same in both languages; frmUpdate uses it as its message box title.
        Texte(10) = "InoOffP"
        Texte(11) = "Die Daten der Datei "
        Texte(12) = " aus der Tabelle "
        Texte(13) = " für die Folie "
        Texte(14) = " konnten nicht aktualisiert werden."
        Texte(15) = "Fortschritt der Aktualisierung "
        Texte(16) = "Das Diagramm "
        Texte(17) = " von "
        Texte(18) = " wird aktualisiert."
        Texte(19) = "Es wurde kein Diagramm ausgewählt."
        Texte(20) = "Lizenziert für "
    End Sub
    Private Sub Englisch()
        'AutoTextAdd_Text
        'AddInCommand.Label
        Texte(0) = "Definition"
        Texte(1) = "Chart data refresh"
        Texte(2) = "Define data"
        Texte(3) = "File:"
        Texte(4) = "Sheet:"
        Texte(5) = "Range:"
        Texte(6) = "Close"
        Texte(7) = "Refresh chart"
        Texte(8) = "Save"
        Texte(9) = "Refresh finished." & vbCrLf & "Do you want to save the changes?"
        Texte(10) = "InoOffP"
        Texte(11) = "The data from "
        Texte(12) = " out of  "
        Texte(13) = " used in slide "
        Texte(14) = " could not be refreshed."
        Texte(15) = "Refresh progress "
        Texte(16) = "Chart "
        Texte(17) = " of "
        Texte(18) = " is processed for refreshment."
        Texte(19) = "No chart was selected."
        Texte(20) = "Licienced for "

    End Sub
    ''' <summary>
    ''' ID must lie between 0 and 20, or the array access throws; the result is in whichever
    ''' language SetSpracheID loaded last.
    ''' </summary>
    Public Function SprachText(ByVal ID As Short) As String
        SprachText = Texte(ID)
    End Function
End Module
