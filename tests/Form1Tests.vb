''' <summary>
''' Drives Form1 through its own buttons in a fresh temporary folder, then checks the target file,
''' the progress text and the log that clGlobal.Log appends to. Helpers build 72-character source
''' records and the target records they should produce. They also write input files and press
''' buttons while a timer answers whatever modal window appears. Waehlen must fill both path fields
''' before btnExport is pressed. The log in the program folder outlives each test, so tests compare
''' its line count before and after instead of its whole content.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

#Region "Variablen"
    ''' <summary>
    ''' The GUID gives every test instance its own folder, since xUnit builds a new instance for
    ''' each test.
    ''' </summary>
    Dim sOrdner As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "bev-" & Guid.NewGuid.ToString("N"))
    Dim sZiel As String = System.IO.Path.Combine(sOrdner, "ziel.txt")
    ''' <summary>
    ''' Same path that clGlobal.Log combines, so LogZeilen reads exactly the lines Log appends.
    ''' </summary>
    Dim sLog As String = System.IO.Path.Combine(Windows.Forms.Application.StartupPath, "BevKonverter.log")
#End Region

    Public Sub New()
        System.IO.Directory.CreateDirectory(sOrdner)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Recursive delete also removes the target and any file a test wrote.
        System.IO.Directory.Delete(sOrdner, True)
    End Sub

#Region "Hilfen"
    ''' <summary>
    ''' Quellsatz mit 72 Zeichen: SA in Spalte 19, INN in 21-22, die übrigen Felder fest; "x" steht
    ''' in den Spalten, die Satzumwandlung nicht liest.
    ''' </summary>
    Private Function Quelle(ByVal sSA As String, ByVal sINN As String) As String
        Return "MZ001" & "G" & "VERF1" & "REC01" & "x" & "U" & "x" & sSA & "x" & sINN & "N" & "B" & _
               "LABEL2abc" & "OFFSET7" & "x" & New String("F"c, 18) & "x" & "L0001" & "x" & "STAT1"
    End Function

    'Zielsatz, wie er aus Quelle(...) entstehen muss.
    Private Function Ziel(ByVal sNutzArt As String, ByVal sNutz As String) As String
        ' Source fields marked "x" and the 18 F characters come out as blanks. The length follows
        ' sNutz: a two-character value gives 71 characters and a three-character value gives 72.
        Return "MZ001" & "G" & "VERF1" & "REC01" & " " & "U" & " " & New String(" "c, 9) & " " & sNutzArt & " " & _
               sNutz & "N" & "B" & "LABEL2abc" & "OFFSET7" & New String(" "c, 8) & " " & "L0001" & " " & "STAT1"
    End Function

    Private Function Datei(ByVal sName As String, ByVal ParamArray Zeilen() As String) As String
        Dim sPfad As String = System.IO.Path.Combine(sOrdner, sName)
        ' Lines are joined without a trailing line break. Called with no lines, it writes an empty
        ' file, as the "leer.txt" case needs.
        System.IO.File.WriteAllText(sPfad, String.Join(vbCrLf, Zeilen))
        Return sPfad
    End Function

    Private Function LogZeilen() As String()
        ' Before the first entry there is no log file, so counting it as zero lines keeps
        ' before/after comparisons valid.
        If Not System.IO.File.Exists(sLog) Then Return New String() {}
        Return System.IO.File.ReadAllLines(sLog)
    End Function

    ''' <summary>
    ''' Drückt den Button; jeder modale Dialog, der dabei erscheint (Dateiauswahl, Rückfrage,
    ''' Meldung), wird vom Timer mit seinem AcceptButton beantwortet.
    ''' </summary>
    Private Sub Klick(ByVal Formular As Form, ByVal Knopf As Button)
        ' PerformClick runs the handler synchronously. A modal window opened there pumps messages,
        ' so this Forms timer still ticks while the window is waiting.
        Dim Timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Timer.Tick, Sub()
                                   Dim Dialog As Form = Nothing
                                   For Each f As Form In Application.OpenForms
                                       ' Any visible form other than the tested one counts. If
                                       ' several are open, the last one in OpenForms is answered.
                                       If f IsNot Formular AndAlso f.Visible Then Dialog = f
                                   Next
                                   ' With no window open the tick does nothing, and the timer
                                   ' keeps polling until Dispose.
                                   If IsNothing(Dialog) Then Exit Sub
                                   ' erst nach dem Tick klicken: ein Dialog, den der Klick öffnet, braucht den nächsten Tick
                                   Dialog.BeginInvoke(New MethodInvoker(AddressOf CType(Dialog.AcceptButton, Button).PerformClick))
                               End Sub
        Timer.Start()
        Knopf.PerformClick()
        ' Reached only after the handler and every window it opened have finished.
        Timer.Dispose()
    End Sub

    Private Function Formular() As Form1
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    'Wählt Quelle und Ziel wie ein Benutzer über die beiden "..."-Buttons.
    Private Sub Waehlen(ByVal f As Form1, ByVal sQuelle As String, ByVal sZiel As String)
        ' Nothing skips that button, leaving its path field empty.
        If Not IsNothing(sQuelle) Then
            f.OpenFileDialog1.FileName = sQuelle
            Klick(f, f.btnOpen)
        End If
        If Not IsNothing(sZiel) Then
            f.SaveFileDialog1.FileName = sZiel
            Klick(f, f.btnSave)
        End If
    End Sub
#End Region

#Region "Jobs"
    <Fact>
    Public Sub Start_zeigt_Form1_als_Hauptformular()
        Dim sTitel As String = Nothing
        ' The timer stops on its first tick so Close runs only once. Closing the main form ends
        ' Run, and control comes back to the assert.
        Dim Timer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler Timer.Tick, Sub()
                                   Timer.Stop()
                                   Dim Haupt As Form = Application.OpenForms.OfType(Of Form1).First
                                   sTitel = Haupt.Text
                                   Haupt.Close()
                               End Sub
        Timer.Start()
        Call New Bev_Konverter.My.MyApplication().Run(New String() {})
        Assert.Equal("BEV-Konvertierung", sTitel)
    End Sub

    <Fact>
    Public Sub Quelle_und_Ziel_waehlen()
        Dim sQuelle As String = Datei("quelle.txt", Quelle("1", "01"))
        Using f As Form1 = Formular()
            Waehlen(f, sQuelle, sZiel)
            Assert.Equal(sQuelle, f.fldImp.Text)
            Assert.Equal(sZiel, f.fldExp.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Konvertieren()
        Using f As Form1 = Formular()
            ' Four source records, so progress must end at "Zeile 4/4". For example, SA "7" with
            ' INN "04" must give Nutzungsart "8" and Nutzung "18".
            Waehlen(f, Datei("quelle.txt", Quelle("7", "04"), Quelle("9", "01"), Quelle("9", "03"), Quelle("5", "55")), sZiel)
            'ein zweiter Klick auf Start während der Konvertierung bleibt ohne Wirkung
            Dim bZweiter As Boolean = False
            AddHandler f.fldProg.TextChanged, Sub()
                                                  If bZweiter Then Exit Sub
                                                  bZweiter = True
                                                  ' BeginInvoke queues the second click to run while
                                                  ' the conversion is still going. bZweiter limits it
                                                  ' to one extra click; the expected file with exactly
                                                  ' four records shows that click was ignored.
                                                  f.BeginInvoke(New MethodInvoker(AddressOf f.btnExport.PerformClick))
                                              End Sub
            Klick(f, f.btnExport)
            Assert.Equal("Zeile 4/4", f.fldProg.Text)
            ' The button must be usable again once the run has finished.
            Assert.True(f.btnExport.Enabled)
        End Using
        ' 901 und 903 setzen die Nutzungsart auf 4 bzw. 7; geschrieben wird dann das Zeichen der Quelle.
        Assert.Equal(Ziel("8", "18") & vbCrLf & Ziel("9", "438") & vbCrLf & Ziel("9", "738") & vbCrLf & Ziel("6", "39"), _
                     System.IO.File.ReadAllText(sZiel))
    End Sub

    <Fact>
    Public Sub Fehlerhafte_Zeile_wird_protokolliert()
        Dim iVorher As Integer = LogZeilen.Length
        Using f As Form1 = Formular()
            ' Dropping the first character leaves the second record with 71 characters. The
            ' message names it Nr.1, so counting starts at zero.
            Waehlen(f, Datei("quelle.txt", Quelle("1", "01"), Quelle("1", "01").Substring(1)), sZiel)
            Klick(f, f.btnExport)
        End Using
        Assert.False(System.IO.File.Exists(sZiel))
        Assert.Equal(iVorher + 1, LogZeilen.Length)
        Assert.Contains("Zeile Nr.1 enthällt keine 72 Zeichen", LogZeilen.Last)
    End Sub
#End Region

#Region "Regeln"
    <Fact>
    Public Sub Abbrueche_vor_dem_Schreiben()
        Dim iVorher As Integer = LogZeilen.Length

        'nur die Quelle gewählt
        Using f As Form1 = Formular()
            Waehlen(f, Datei("quelle.txt", Quelle("1", "01")), Nothing)
            Klick(f, f.btnExport)
            ' With no target chosen nothing starts and the progress text stays empty.
            Assert.Equal("", f.fldProg.Text)
        End Using

        'Quelle nach der Auswahl verschwunden; ein vorhandenes Ziel bleibt
        Using f As Form1 = Formular()
            Waehlen(f, Datei("weg.txt", Quelle("1", "01")), Datei("ziel.txt", "ALT"))
            ' The source is deleted after it was chosen, so the existing target must survive
            ' untouched.
            System.IO.File.Delete(System.IO.Path.Combine(sOrdner, "weg.txt"))
            Klick(f, f.btnExport)
            Assert.Equal("", f.fldProg.Text)
        End Using
        Assert.Equal("ALT", System.IO.File.ReadAllText(sZiel))

        'leere Quelle: das vorhandene Ziel ist schon gelöscht
        Using f As Form1 = Formular()
            ' An empty source removes the existing target but writes nothing.
            Waehlen(f, Datei("leer.txt"), sZiel)
            Klick(f, f.btnExport)
            Assert.Equal("", f.fldProg.Text)
        End Using
        Assert.False(System.IO.File.Exists(sZiel))

        ' None of the three aborts may add a log line.
        Assert.Equal(iVorher, LogZeilen.Length)
    End Sub

    <Fact>
    Public Sub Vorhandenes_Ziel_wird_ersetzt_und_Schreibfehler_protokolliert()
        ' A two-line target written beforehand shows it is replaced rather than appended to.
        Datei("ziel.txt", "ALT", "ALT")
        Using f As Form1 = Formular()
            ' 805 steht mehrfach in GetNutzung: der erste Case gilt. Eine Nutzungsart außerhalb
            ' von 1 bis 8 wird zum Leerzeichen.
            Waehlen(f, Datei("quelle.txt", Quelle("8", "05"), Quelle("0", "00")), sZiel)
            Klick(f, f.btnExport)
        End Using
        ' Quelle("0", "00") yields a blank Nutzungsart with Nutzung "39".
        Assert.Equal(Ziel("9", "26") & vbCrLf & Ziel(" ", "39"), System.IO.File.ReadAllText(sZiel))

        'Ziel in einem Ordner, den es nicht gibt: der Fehler landet im Log
        Dim iVorher As Integer = LogZeilen.Length
        Using f As Form1 = Formular()
            ' The "fehlt" folder does not exist, so writing fails and exactly one "[Export ex]"
            ' line is logged.
            Waehlen(f, Datei("quelle.txt", Quelle("1", "01")), System.IO.Path.Combine(sOrdner, "fehlt", "ziel.txt"))
            Klick(f, f.btnExport)
        End Using
        Assert.Equal(iVorher + 1, LogZeilen.Length)
        Assert.Contains("[Export ex]", LogZeilen.Last)
    End Sub
#End Region
End Class
