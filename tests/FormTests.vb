''' <summary>
''' Die Jobs des Fensters: Start, Druckermodus, Intervall und Proxy-Felder.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Checks the title, the icon resource and the PDF printer entry, then starts the program under
    ''' mono.
    ''' </summary>
    <Fact>
    Public Sub Start_ZeigtFensterUndDrucker()
        Using form As New Global.Boersendruck.Boersendruck()
            form.Show()
            Assert.Equal("Börse - Version 1.4 Pringing Server", form.Text)
            Assert.NotNull(New ComponentModel.ComponentResourceManager(form.GetType()).GetObject("$this.Icon"))
            Assert.Contains("PDF", form.cbDrucker.Items.Cast(Of String)())
        End Using
        ' Das Programm selbst: My.Application macht das Formular zum Hauptfenster, und es läuft weiter
        Using programm = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Boersendruck.exe") & """") With {.UseShellExecute = False})
            ' If the program is still running after 5 seconds, it did not exit on its own.
            Assert.False(programm.WaitForExit(5000))
            programm.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub Aktiv_OhneDruckerMeldung_MitDruckerPolling()
        Using form As New Global.Boersendruck.Boersendruck()
            form.Show()
            ' Meldung closes the message window from a timer and returns its text, so the test
            ' does not block.
            Assert.Equal("Kein Drucker gewählt", Meldung(Sub() form.Aktiv.Checked = True))
            Assert.False(form.Aktiv.Checked)
            Assert.False(form.check.Enabled)

            form.cbDrucker.Text = "PDF"
            form.Aktiv.Checked = True
            Assert.True(form.check.Enabled)
            ' While polling is on, the printer choice is locked.
            Assert.False(form.cbDrucker.Enabled)
            Assert.Equal("Druckermodus aktiv...", form.status.Text)

            form.Aktiv.Checked = False
            Assert.False(form.check.Enabled)
            Assert.True(form.cbDrucker.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Intervall_NichtNumerischWirdZurueckgesetzt()
        Using form As New Global.Boersendruck.Boersendruck()
            form.Show()
            form.txtcron.Text = "1234"
            ' The text goes straight into the timer interval in milliseconds.
            Assert.Equal(1234, form.cron.Interval)

            Assert.Equal("Wert ist nicht numerisch - bitte Zahl eingeben!", Meldung(Sub() form.txtcron.Text = "abc"))
            ' Non-numeric input resets the field and the interval to 300000 ms, which is five
            ' minutes.
            Assert.Equal("300000", form.txtcron.Text)
            Assert.Equal(300000, form.cron.Interval)

            ' Null ist numerisch, aber kein Abstand, den der Timer nimmt
            form.txtcron.Text = "1234"
            ' Zero also brings up a message, and the interval falls back to 300000, not the
            ' earlier 1234.
            Meldung(Sub() form.txtcron.Text = "0")
            Assert.Equal(300000, form.cron.Interval)
        End Using
    End Sub

    <Fact>
    Public Sub Proxy_SperrtUndGibtFelderFrei()
        Using form As New Global.Boersendruck.Boersendruck()
            form.Show()
            form.cbProxy.Checked = True
            ' The Or is False only if all three fields are disabled.
            Assert.False(form.txtProxyAd.Enabled Or form.txtProxyUser.Enabled Or form.txtProxyPass.Enabled)
            form.cbProxy.Checked = False
            Assert.True(form.txtProxyAd.Enabled And form.txtProxyUser.Enabled And form.txtProxyPass.Enabled)
        End Using
    End Sub
End Class
