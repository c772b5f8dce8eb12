' Die Formulare laufen auf dem Thread des Tests, darum nacheinander.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Hilfen

    ''' <summary>
    ''' Verarbeitet Nachrichten des Formulars, bis die Bedingung gilt oder die Zeit um ist.
    ''' </summary>
    Function Warten(ByVal bedingung As Func(Of Boolean), ByVal sekunden As Integer) As Boolean
        Dim ende = DateTime.Now.AddSeconds(sekunden)
        Do Until bedingung() OrElse DateTime.Now > ende
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        Return bedingung()
    End Function

    ''' <summary>
    ''' Führt die Aktion aus, schließt das Meldungsfenster, das sie öffnet, und gibt dessen Text zurück.
    ''' </summary>
    Function Meldung(ByVal aktion As Action) As String
        Dim text As String = Nothing
        Dim uhr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler uhr.Tick, Sub()
                                 For Each fenster As Form In Application.OpenForms
                                     If Not TypeOf fenster Is Global.Boersendruck.Boersendruck Then
                                         text = fenster.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fenster)
                                         fenster.Close()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        uhr.Start()
        aktion()
        uhr.Dispose()
        Return text
    End Function

    ''' <summary>
    ''' Startet den Bestelldienst aus stubs/ mit diesen Bestellungen auf einem freien Port; seine
    ''' Ausgabe sammelt sich in ausgabe.
    ''' </summary>
    Function Bestelldienst(ByVal bestellungen As String(), ByVal anmeldung As String, ByVal ausgabe As Text.StringBuilder) As Process
        Dim datei = Path.GetTempFileName()
        File.WriteAllLines(datei, bestellungen)
        Dim dienst As New Process()
        dienst.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Bestelldienst.exe") & """ """ & datei & """ 0 " & anmeldung) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        AddHandler dienst.OutputDataReceived, Sub(s, e)
                                                  SyncLock ausgabe
                                                      ausgabe.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        dienst.Start()
        dienst.BeginOutputReadLine()
        Warten(Function() ausgabe.ToString().Contains("hört auf"), 20)
        Return dienst
    End Function

    ''' <summary>
    ''' Die Proxy-Adresse aus der ersten Zeile des Bestelldienstes.
    ''' </summary>
    Function Adresse(ByVal ausgabe As Text.StringBuilder) As String
        Return ausgabe.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.None)(0).Split(" "c).Last()
    End Function
End Module
