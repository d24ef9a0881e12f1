Public Class clGlobal

#Region "Log"
    ''' <summary>
    ''' Hängt Text mit Datum und Uhrzeit als eine Zeile an BevKonverter.log im Programmordner an;
    ''' der erste Eintrag legt die Datei an. Mit bMeldung = True wird der Text auch gemeldet.
    ''' </summary>
    Public Shared Sub Log(ByVal Text As String, ByVal bMeldung As Boolean)
        Dim sDatei As String = System.IO.Path.Combine(Windows.Forms.Application.StartupPath, "BevKonverter.log")
        System.IO.File.AppendAllText(sDatei, Now.ToString("dd.MM.yyyy HH:mm:ss") & " " & Text.Replace(vbCrLf, " ") & vbCrLf)

        If bMeldung Then MsgBox(Text, MsgBoxStyle.Information, "BEV Konvertierung")
    End Sub
#End Region
End Class
