''' <summary>
''' Converts a fixed-width text file line by line into another fixed-width layout. The user picks a
''' source with btnOpen and a target with btnSave, whose paths are kept in sImp and sExp, and
''' btnExport then runs Export. Export requires every line to be exactly 72 characters, passes each
''' one to Satzumwandlung and appends the result to the target while updating a progress bar.
''' Satzumwandlung cuts the line at fixed positions and rebuilds it with single-space separators,
''' recoding two fields through GetNutzungsArt and GetNutzung. The blank fields sMBL and sVHw are
''' filled in Form1_Load, so they already hold spaces when an export runs.
''' </summary>
Public Class Form1

#Region "Variablen"
    Dim sInhalt As String = ""
    Dim sImp As String = ""
    Dim sExp As String = ""
    Dim sMBL As String = ""         'Meldebehördenkennzahl
    ''' <summary>
    ''' Set to eight spaces in Form1_Load and copied unchanged into every output record, like sMBL
    ''' with its nine spaces.
    ''' </summary>
    Dim sVHw As String = ""
#End Region

#Region "Buttons"
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only an existing file is accepted; otherwise sImp keeps its previous value.
            If System.IO.File.Exists(OpenFileDialog1.FileName) Then
                sImp = OpenFileDialog1.FileName
                fldImp.Text = sImp
            End If
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The target does not have to exist yet; Export deletes it first if it does.
            If Not IsNothing(SaveFileDialog1.FileName) AndAlso Not SaveFileDialog1.FileName = "" Then
                sExp = SaveFileDialog1.FileName
                fldExp.Text = sExp
            End If
        End If
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        'Konvertierung nach Export 1
        'Start bleibt gesperrt, bis Export fertig ist: DoEvents nähme sonst einen zweiten Klick an
        btnExport.Enabled = False
        Export()
        ' Export catches its own exceptions and returns after every early exit, so the button is
        ' always enabled again here.
        btnExport.Enabled = True
    End Sub
#End Region

#Region "Export 1"
    Private Sub Export()
        Try
            fldProg.Text = ""

            Dim iZeile As Integer
            Dim iZeilen As Integer
            Dim dateilines() As String

            ' The source is checked again because it may have been removed after it was selected.
            If sExp = "" Or sImp = "" Then
                MsgBox("Bitte Zuerst Quelle und Ziel auswählen!", MsgBoxStyle.Information, "BEV Konvertierung")
                Exit Sub
            ElseIf Not System.IO.File.Exists(sImp) Then
                MsgBox("Quelldatei konnte nicht gefunden werden!" & vbCrLf & " Vorgang abgebrochen!", MsgBoxStyle.Information, "BEV Konvertierung")
                Exit Sub
            End If
            'ggf. vorhandene Datei löschen
            If System.IO.File.Exists(sExp) Then System.IO.File.Delete(sExp)

            ' The old target has already been deleted at this point, so the first AppendAllText
            ' below creates a new file. Reading all lines up front also gives the line count for
            ' the progress bar.
            dateilines = System.IO.File.ReadAllLines(sImp)

            ' An empty source stops the run before anything is written.
            If dateilines.Length = 0 Then
                MsgBox("Quelldatei ist Leer!" & vbCrLf & " Vorgang abgebrochen!", MsgBoxStyle.Information, "BEV Konvertierung")
                Exit Sub
            Else
                iZeilen = dateilines.Length
                ProgBar.Maximum = iZeilen
            End If

            ' Starting at -1 makes the first index 0. With 3 lines, Value runs through 0, 1 and 2,
            ' which stays within Maximum = 3, and the label shows "Zeile 1/3" to "Zeile 3/3".
            iZeile = -1
            For Each line In dateilines
                iZeile += 1
                ProgBar.Value = iZeile
                fldProg.Text = "Zeile " & iZeile + 1 & "/" & iZeilen
                ' Lets the form repaint the progress bar and label while the loop runs on the UI
                ' thread.
                Windows.Forms.Application.DoEvents()

                ' Satzumwandlung reads up to index 71, so this check keeps every Substring there
                ' within range.
                If line.Length <> 72 Then
                    'Quelldatei ist evtl. nicht von dieser Software erstellt worden
                    MsgBox("Zeile Nr." & iZeile & " enthällt keine 72 Zeichen" & vbCrLf & _
                            "Konvertierung abgebrochen!", _
                            MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "BEV Konvertierung")
                    clGlobal.Log("[Export 1] Datei: " & sImp & " Zeile Nr." & iZeile & " enthällt keine 72 Zeichen" & vbCrLf & _
                             "Konvertierung abgebrochen!", False)

                    ' Records written for earlier lines are removed, so a rejected source leaves
                    ' no target file.
                    If System.IO.File.Exists(sExp) Then System.IO.File.Delete(sExp)

                    Exit Sub
                End If
                Dim Satz As String = ""

                'zeilenweiss die Quelldatei durchlaufen & konvertieren
                Satz = Satzumwandlung(line, iZeile)
                ' Nothing means Satzumwandlung has already shown its own error message, so the
                ' loop simply ends.
                If IsNothing(Satz) Then
                    Exit Sub
                End If

                'Datei schreiben
                If Not iZeile = iZeilen - 1 Then
                    ' Every line except the last is followed by CRLF, so N source lines give N
                    ' records with N-1 line breaks and no trailing break.
                    System.IO.File.AppendAllText(sExp, Satz & vbCrLf)
                Else
                    System.IO.File.AppendAllText(sExp, Satz)
                End If

                Satz = Nothing
            Next

            MsgBox("Konvertierung abgeschlossen", MsgBoxStyle.Information, "BEV Konvertierung")

        Catch ex As Exception
            ' Errors from ReadAllLines, Delete or AppendAllText end up here. In that case the
            ' target keeps whatever records were written before the error.
            clGlobal.Log("[Export ex] " & ex.Message, False)
            MsgBox("Fehler beim Konvertieren!" & vbCrLf & _
                    "Konvertierung abgebrochen!" & vbCrLf & _
                    "Fehler: " & ex.Message, MsgBoxStyle.Information, "BEV Konvertierung")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one output record from a 72-character source line and returns Nothing if an exception
    ''' occurs.
    ''' </summary>
    Private Function Satzumwandlung(ByVal Zeile As String, ByVal Zeilennummer As Integer) As String
        Dim Returnwert As String = Nothing
        Try
            Returnwert = ""

            'Zeilen deklarieren
            Dim sMZ As String = ""
            Dim sGA03 As String = ""
            Dim sVerf03 As String = ""
            Dim sRec03 As String = ""
            ' A single space that separates several of the output fields.
            Dim sSV As String = " "
            Dim sUntNr03 As String = ""
            Dim sSA As String = ""
            Dim sINN As String = ""
            Dim sNA As String = ""
            Dim sBez4 As String = ""
            Dim sLabel2 As String = ""
            Dim sOffset As String = ""
            Dim sFutur As String = ""
            Dim sLNR As String = ""
            Dim sStatus As String = ""
            Dim sSortID As String = ""

            'Zeilen Zuweisung
            sMZ = Zeile.Substring(0, 5)                      'M
            ' Substring takes a zero-based start and a length: sMZ is columns 0-4 and sStatus is
            ' columns 67-71. Columns 16, 18, 20, 41, 60 and 66 are never read.
            sGA03 = Zeile.Substring(5, 1)                    'G
            sVerf03 = Zeile.Substring(6, 5)                  'V
            sRec03 = Zeile.Substring(11, 5)                  'R
            sUntNr03 = Zeile.Substring(17, 1)                'U
            sSA = Zeile.Substring(19, 1)                     'S
            sINN = Zeile.Substring(21, 2)                    'I
            sNA = Zeile.Substring(23, 1)                     'N
            sBez4 = Zeile.Substring(24, 1)                   'B
            sLabel2 = Zeile.Substring(25, 9)                 'Label2
            sOffset = Zeile.Substring(34, 7)                 'Offset
            sFutur = Zeile.Substring(42, 18)                 'Futur1
            sLNR = Zeile.Substring(61, 5)                    'L
            sStatus = Zeile.Substring(67, 5)                 'ST
            ' The sort ID written to the output is the sLNR field.
            sSortID = sLNR

            Dim sNutz As String = ""
            Dim sNutzArt As String = ""
            Dim sNutzArtIm As String = ""
            ' The copy goes to GetNutzung ByRef, so that call can overwrite it while sSA keeps the
            ' source value.
            sNutzArtIm = sSA
            sNutzArt = GetNutzungsArt(sSA)
            ' The key is sSA followed by sINN. For keys 901 to 904, GetNutzung changes the copy to
            ' "4" or "7". The comparison below then finds it different from sSA "9", and sNutzArt
            ' becomes the raw "9" instead of the " " that GetNutzungsArt returns for "9".
            sNutz = GetNutzung(sNutzArtIm, sINN)

            'Falls die Eingabe im Quell-Satz fehlerhaft sein sollte, wird dies korrigiert!
            If sNutzArtIm <> sSA Then sNutzArt = sSA

            'Übertragen an die End-Datei
            Returnwert = sMZ

            ' Output widths in order: 5, 1, 5, 5, space, 1, space, 9, space, 1, space, Nutz, 1, 1,
            ' 9, 7, 8, space, 5, space, 5. That is 71 characters with a two-character Nutz and 72
            ' with the three-character codes 438 to 739.
            Returnwert &= sGA03

            Returnwert &= sVerf03

            Returnwert &= sRec03

            Returnwert &= sSV

            Returnwert &= sUntNr03

            Returnwert &= sSV

            Returnwert &= sMBL

            Returnwert &= sSV

            Returnwert &= sNutzArt

            Returnwert &= sSV

            Returnwert &= sNutz

            Returnwert &= sNA

            Returnwert &= sBez4

            Returnwert &= sLabel2

            Returnwert &= sOffset

            Returnwert &= sVHw

            Returnwert &= sSV

            Returnwert &= sSortID

            Returnwert &= sSV

            Returnwert &= sStatus

            'Variablen leeren
            sMZ = Nothing
            sGA03 = Nothing
            sVerf03 = Nothing
            sRec03 = Nothing
            sSV = Nothing
            sUntNr03 = Nothing
            sSA = Nothing
            sINN = Nothing
            sNA = Nothing
            sBez4 = Nothing
            sLabel2 = Nothing
            sOffset = Nothing
            sFutur = Nothing
            sLNR = Nothing
            sStatus = Nothing

            ' Assigning to the function name sets the return value; setting the locals to Nothing
            ' above does not affect Returnwert.
            Satzumwandlung = Returnwert

        Catch ex As Exception
            MsgBox("Fehler beim Konvertieren der Zeilen Nr. " & Zeilennummer & vbCrLf & _
                   "Konvertierung abgebrochen!" & vbCrLf & _
                   "Fehler: " & ex.Message, MsgBoxStyle.Information, "BEV Konvertierung")
            ' Export checks for Nothing and stops the run.
            Satzumwandlung = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces Str with AnzahlZeichen copies of Zeichen. For example, 9 and " " give nine spaces,
    ''' while 0 or a negative count gives "".
    ''' </summary>
    Private Sub machXZeichen(ByRef Str As String, ByVal AnzahlZeichen As Integer, ByVal Zeichen As String)
        Str = ""
        For i As Int64 = 0 To AnzahlZeichen - 1
            Str &= Zeichen
        Next
    End Sub

    ''' <summary>
    ''' Builds a three-character key from the two source fields and maps it to an output code. For
    ''' some keys it also rewrites Benutzung in the caller.
    ''' </summary>
    Private Function GetNutzung(ByRef Benutzung As String, ByRef Nutzung As String) As String
        Dim Schluessel As String = Benutzung.ToUpper & Nutzung.ToUpper

        Select Case Schluessel
            ' Select Case takes the first matching Case, so a key listed more than once returns
            ' the value of its first entry: "805" gives "26" and "101" gives "37".
            Case "704"      'Zimmer
                Return "18"
            Case "805"      'Ferienzimmer
                Return "26"
            Case "805"      'Ferienwohnung
                Return "27"
            Case "808"      'Gruppenhaus/-unterkunft (auch Jugendherberge)
                Return "30"
            Case "101"      'Wohnung (auch Praxis, Kanzlei, Büro)
                Return "37"
            Case "401"      'Sonstige genutzte Raumeinheit
                Return "39"
            Case "601"      'Unterkunftsraum (auch Betten und Matratzenlager)
                Return "39"

            Case "101"      'Gastraum
                Return "51"
            Case "102"      'Clubraum
                Return "52"
            Case "301"      'Entspannungs- und Fitnessbereich
                Return "53"
            Case "807"      'Ausstellungsraum
                Return "54"
            Case "701"      'Sportraum
                Return "55"
            Case "702"      'Vorführräume/Multimediaraum
                Return "56"
            Case "801"      '(Tages-)Seminarraum
                Return "57"
            Case "802"      'Sitzungszimmer
                Return "58"
            Case "805"      'Tagungsraum
                Return "59"
            Case "805"
                Return "60"
            Case "805"
                Return "61"
            Case "806"      'Speisesäle und Speiseräume
                Return "62"
            Case "806"      '(auch Mensa)
                Return "63"
            Case "810"      'sonstige gewerbliche Zwecke (soweit erkennbar)
                Return "64"
            Case "809"      'Beherbergungsbetrieb
                Return "65"
            Case "811"      'sonstige soziale Zwecke (soweit erkennbar)
                Return "66"

            Case "901"      'Personen- und Lastenaufzug
                ' With the ByRef String parameter, the integer is converted to "4" in the caller's
                ' variable.
                Benutzung = 4
                Return "438"
            Case "902"      'sonstiger Fahrstuhl
                Benutzung = 4
                Return "439"
            Case "903"      'Personalwohnung
                Benutzung = 7
                Return "738"
            Case "904"      'Hauswart
                Benutzung = 7
                Return "739"
            ' Any key not listed, including keys with an unknown first digit, gives "39", the same
            ' code as 401 and 601.
            Case Else       'sonstig genutzte Raumeinheit
                Return "39"
        End Select
    End Function

    ''' <summary>
    ''' Maps the source digits 1 to 8 to single-character codes; for example, "2" gives "1" and "5"
    ''' gives "6".
    ''' </summary>
    Private Function GetNutzungsArt(ByVal sNutzungsArt As String) As String
        Select Case sNutzungsArt.ToUpper
            Case "1" : Return "0"
            Case "2" : Return "1"
            Case "3" : Return "3"
            Case "4" : Return "4"
            Case "5" : Return "6"
            Case "6" : Return "7"
            Case "7" : Return "8"
            Case "8" : Return "9"
            ' Any other input, such as "9", "0" or a letter, gives a space, so the field is still
            ' one character wide.
            Case Else : Return " "
        End Select
    End Function
#End Region

#Region "Import"
    ''' <summary>
    ''' Fills the placeholder fields before any export, so every record contains nine and eight
    ''' spaces at their positions.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Labelzeile initial anlegen
        machXZeichen(sMBL, AnzahlZeichen:=9, Zeichen:=" ")   'Meldebehördenkennzahl
        machXZeichen(sVHw, AnzahlZeichen:=8, Zeichen:=" ")
    End Sub
#End Region
End Class
