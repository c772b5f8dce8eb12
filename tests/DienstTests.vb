''' <summary>
''' Die Jobs mit dem Bestelldienst: Drucken, Statistik und Fehler, alle über die Proxy-Felder.
''' </summary>
Public Class DienstTests

    ''' <summary>
    ''' Two orders go through the proxy fields with Basic login wirt:geheim; each must end up on the
    ''' PDF printer and get state 2, and a later failed ID list must not lead to a reprint.
    ''' </summary>
    <Fact>
    Public Sub Drucken_JedeBestellungEinBelegUndStatus2()
        Dim ausgabe As New Text.StringBuilder()
        ' The PDF printer writes into the user's PDF folder, so files already there are remembered
        ' and only new receipts are counted.
        Dim ordner = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim vorher = If(Directory.Exists(ordner), Directory.GetFiles(ordner), {})
        ' Fields follow the service's order layout, so 201 is 3 Pils at 250 cents for table 4,
        ' ordered at 21:15.
        Using dienst = Bestelldienst({"201|3|Pils|250|4|21:15|EUR|Danke", "202|2|Cola|180|7|21:17|EUR|Bitte"}, "wirt:geheim", ausgabe),
              form As New Global.Boersendruck.Boersendruck()
            form.Show()
            ' The service listens on port 0, so the real address is read from its first output
            ' line.
            form.txtProxyAd.Text = Adresse(ausgabe)
            form.txtProxyUser.Text = "wirt"
            form.txtProxyPass.Text = "geheim"
            ' Ticking the proxy box locks the address, user and password fields, so they are
            ' filled before it.
            form.cbProxy.Checked = True
            form.cbDrucker.Text = "PDF"
            form.Aktiv.Checked = True

            ' The service logs each state.php call as "Bestellung ID: Status S", and Warten keeps
            ' the form's timers running while it waits.
            Assert.True(Warten(Function() ausgabe.ToString().Contains("Bestellung 202: Status 2"), 60), ausgabe.ToString())
            Assert.Contains("Bestellung 201: Status 2", ausgabe.ToString())
            Assert.True(form.Aktiv.Checked And form.check.Enabled)

            ' Scheitert danach die Liste der IDs, wird keine alte Bestellung noch einmal gedruckt
            Dim bisher = ausgabe.Length
            ' With a wrong password the service answers 407, so the ID list fails. Only output
            ' after bisher is checked, so earlier state=1 calls do not count.
            form.txtProxyPass.Text = "falsch"
            form.getprintData()
            Assert.DoesNotContain("state.php?state=1", ausgabe.ToString().Substring(bisher))
            form.Aktiv.Checked = False
            dienst.Kill()
        End Using

        Dim belege As New List(Of String)
        ' Up to 30 seconds are allowed for two new PDF files, and the count is asserted below.
        Warten(Function() Directory.Exists(ordner) AndAlso Directory.GetFiles(ordner).Except(vorher).Count() >= 2, 30)
        For Each pdf In Directory.GetFiles(ordner).Except(vorher)
            ' With "-" pdftotext writes the text to standard output.
            Dim pdftotext = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            belege.Add(pdftotext.StandardOutput.ReadToEnd())
        Next
        Assert.Equal(2, belege.Count)
        Dim pils = belege.Single(Function(b) b.Contains("3 x Pils"))
        Assert.Contains("Tisch: 4", pils)
        ' 250 cents give 2.50, and 3 x 2.50 gives 7.50, formatted with the current culture's
        ' decimal separator.
        Assert.Contains("E-Preis: " & (2.5D).ToString("0.00") & " EUR", pils)
        Assert.Contains("G-Preis: " & (7.5D).ToString("0.00") & " EUR", pils)
        ' Assert.Matches takes a regular expression, so " +/" allows one or more spaces before the
        ' slash.
        Assert.Matches("Bestellzeit: 21:15 Uhr +/ Danke", pils)
        Assert.Contains("2 x Cola", belege.Single(Function(b) b IsNot pils))
    End Sub

    <Fact>
    Public Sub Statistik_RuftCronAuf()
        Dim ausgabe As New Text.StringBuilder()
        ' An empty login string gives the service only two arguments, so it asks for no proxy
        ' login.
        Using dienst = Bestelldienst({}, "", ausgabe), form As New Global.Boersendruck.Boersendruck()
            form.Show()
            form.txtProxyAd.Text = Adresse(ausgabe)
            form.cbProxy.Checked = True
            form.txtcron.Text = "200"
            form.chkCron.Checked = True
            Assert.False(form.txtcron.Enabled)

            ' A 200 ms interval lets the cron timer fire within 20 seconds.
            Assert.True(Warten(Function() form.status.Text = "Mache Cronjob...", 20))
            Assert.Contains("http://printserver.example/charts/cron.php -> HTTP/1.1 200 OK 1", ausgabe.ToString())
            form.chkCron.Checked = False
            Assert.True(form.txtcron.Enabled)
            dienst.Kill()
        End Using
    End Sub

    ''' <summary>
    ''' One port is closed and the other answers "kaputt" instead of a number. Both must end with
    ''' "Fehler: " and switch polling off.
    ''' </summary>
    <Fact>
    Public Sub Fehler_DienstAusOderKeineZahl()
        ' Ein Port, auf dem niemand hört, und einer, der "kaputt" antwortet
        Dim frei As New TcpListener(IPAddress.Loopback, 0)
        frei.Start()
        Dim falsch As New TcpListener(IPAddress.Loopback, 0)
        falsch.Start()
        ' The fake server handles a single connection and reads the headers up to the empty line
        ' before it answers.
        Tasks.Task.Run(Sub()
                           Using client = falsch.AcceptTcpClient(), stream = client.GetStream()
                               Dim reader As New StreamReader(stream)
                               Do While reader.ReadLine() <> ""
                               Loop
                               Dim bytes = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 6" & vbCrLf & vbCrLf & "kaputt")
                               stream.Write(bytes, 0, bytes.Length)
                           End Using
                       End Sub)
        ' Once stopped, the first listener's port is known but nothing listens on it.
        frei.Stop()

        For Each proxy In {frei.LocalEndpoint.ToString(), falsch.LocalEndpoint.ToString()}
            Using form As New Global.Boersendruck.Boersendruck()
                form.Show()
                form.txtProxyAd.Text = proxy
                form.cbProxy.Checked = True
                form.cbDrucker.Text = "PDF"
                form.Aktiv.Checked = True
                ' pruefen is called directly, so the test does not wait for the check timer.
                form.pruefen()
                Assert.StartsWith("Fehler: ", form.status.Text)
                Assert.False(form.Aktiv.Checked Or form.check.Enabled)
            End Using
        Next
        falsch.Stop()
    End Sub
End Class
