Imports System.IO
Imports System.Net
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Threading

''' <summary>
''' Polls the order service every second while Aktiv is checked and prints each waiting order on the
''' printer chosen in cbDrucker.
''' </summary>
Public Class Boersendruck

    ''' <summary>
    ''' Last count returned by pruefen; Int16, so at most 32767 waiting orders.
    ''' </summary>
    Public toPrint As Int16
    ''' <summary>
    ''' Order IDs from the last spooler call, read by getprintData.
    ''' </summary>
    Public Druckauftraege As Array

    ''' <summary>
    ''' Aktiv CheckedChanged // druckermodus
    ''' </summary>
    ''' <param name="sender">Objekt</param>
    ''' <param name="e">Event Objekt</param>
    ''' <remarks></remarks>
    Private Sub Aktiv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Aktiv.CheckedChanged
        On Error GoTo ErrHandler

        ' checken ob Drucker gewählt wurde...
        If cbDrucker.Text <> "" Then 'ja...


            If Aktiv.Checked = True Then ' ein häkchen machen
                check.Enabled = True ' mache check starten
                cbDrucker.Enabled = False 'drucker auswahl deaktivieren
                status.Text = "Druckermodus aktiv..." ' ok schreiben
                status.Refresh() ' statusbar neu zeichnen
            Else ' häkchen wurde entfernt // system offline! .check timer deaktivieren.
                check.Enabled = False 'offline
                cbDrucker.Enabled = True 'drucker auswahl aktivieren
            End If

        Else ' NEIN !drucker leer.

            ' Unchecking here raises CheckedChanged again; that pass finds Checked False with no
            ' printer and does nothing.
            If Aktiv.Checked = True Then ' Häkchen gemacht, aber kein drucker gewählt, checkbox zurücksetzen.
                MsgBox("Kein Drucker gewählt")
                Aktiv.Checked = False ' checkbox zurücksetzen
                cbDrucker.Enabled = True ' drucker auswahl aktivieren
            End If

        End If
        Exit Sub
ErrHandler:
        Call ErrHandler()
    End Sub


    ''' <summary>
    ''' Prüfen ob neuer Datensatz bereit ist zum Drucken
    ''' </summary>
    ''' <returns>get count</returns>
    ''' <remarks></remarks>
    Public Function pruefen()
        On Error GoTo ErrHandler

        ' The body must be a bare integer such as "3"; an empty or non-numeric body makes
        ' Convert.ToInt16 throw and ends in ErrHandler.
        Dim request As WebRequest = WebRequest.Create("http://printserver.example/api/life.php") 'url aufrufen
        request.Credentials = CredentialCache.DefaultCredentials 'authorisation

        ' start proxy
        If cbProxy.Checked = True Then 'is checked?
            request.UseDefaultCredentials = True
            ' The second argument bypasses the proxy for local addresses.
            request.Proxy = New WebProxy(txtProxyAd.Text, True) ' proxy
            request.Proxy.Credentials = New NetworkCredential(txtProxyUser.Text, txtProxyPass.Text) ' proxy login                  
        End If
        ' ende proxy

        Dim response As WebResponse = request.GetResponse() 'get response
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription) ' response text
        Dim dataStream As Stream = response.GetResponseStream() ' get response as stream
        Dim reader As New StreamReader(dataStream) ' reade dstream
        Dim responseFromServer As String = reader.ReadToEnd() ' get response from server and read it 
        Console.WriteLine(responseFromServer) ' for console interface on windows
        reader.Close() 'close and clean response and request
        response.Close()

        Return Convert.ToInt16(responseFromServer) ' check the request for a number

ErrHandler:
        Call ErrHandler()
    End Function

    ''' <summary>
    ''' status senden an server inpstmp update
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function statusrequest(ByVal Status As String, ByVal ID As String)
        On Error GoTo ErrHandler

        ' Status and ID go into the query string as they are, so they must not contain characters
        ' such as & or #. getprintData sends "1" before printing and DoPrint sends "2" after.
        Dim request As WebRequest = WebRequest.Create("http://printserver.example/api/state.php?state=" & Status & "&id=" & ID) 'request page
        request.Credentials = CredentialCache.DefaultCredentials 'autorisatoin

        ' start proxy
        If cbProxy.Checked = True Then 'is checked?
            request.UseDefaultCredentials = True ' ready to use proxy
            request.Proxy = New WebProxy(txtProxyAd.Text, True) ' get proxy
            request.Proxy.Credentials = New NetworkCredential(txtProxyUser.Text, txtProxyPass.Text) ' proxy login                    
        End If
        ' ende proxy

        Dim response As WebResponse = request.GetResponse() ' get response
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription) ' get response source
        Dim dataStream As Stream = response.GetResponseStream() ' put response in stream
        Dim reader As New StreamReader(dataStream) ' read stream
        Dim responseFromServer As String = reader.ReadToEnd() ' get text from server
        Console.WriteLine(responseFromServer) ' write to console
        reader.Close() ' close and clean
        response.Close()

        ' get status back
        If responseFromServer = "1" Then ' ok is 1
            Return True ' return as true
        Else ' if bad ...
            Return False ' return false..
        End If

ErrHandler:
        Call ErrHandler()

    End Function

    ''' <summary>
    ''' Einfacher cronjob :-)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function cronjob()
        On Error GoTo ErrHandler

        ' The whole body must be exactly "1" for True; any other text gives False.
        Dim request As WebRequest = WebRequest.Create("http://printserver.example/charts/cron.php") ' set url
        request.Credentials = CredentialCache.DefaultCredentials ' proxy 407

        ' start proxy
        If cbProxy.Checked = True Then 'is checked?
            request.UseDefaultCredentials = True ' ready to proxy
            request.Proxy = New WebProxy(txtProxyAd.Text, True) ' pre proxy
            request.Proxy.Credentials = New NetworkCredential(txtProxyUser.Text, txtProxyPass.Text) ' login proxy                 
        End If
        ' ende proxy

        Dim response As WebResponse = request.GetResponse() ' get response from webrequest
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription) ' write status
        Dim dataStream As Stream = response.GetResponseStream() ' en stream it
        Dim reader As New StreamReader(dataStream) ' read it
        Dim responseFromServer As String = reader.ReadToEnd() ' make string from response
        Console.WriteLine(responseFromServer) ' write string
        reader.Close() ' clean
        response.Close()

        ' cron start .... im response steht 1 oder nichts, da er diese ja zeichnet;
        If responseFromServer = "1" Then
            Return True
        Else
            Return False
        End If

ErrHandler:
        Call ErrHandler()
    End Function


    ''' <summary>
    ''' SPOOLER - Liste mit IDs von Ausdrucken holen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function spooler()
        On Error GoTo ErrHandler

        ' Emptied first, so a failed request leaves no IDs of the last batch to be printed again.
        Druckauftraege = New String() {}
        Dim request As WebRequest = WebRequest.Create("http://printserver.example/api/printing.php") ' url to request
        request.Credentials = CredentialCache.DefaultCredentials ' 407 proxy

        ' start proxy
        If cbProxy.Checked = True Then 'is checked?
            request.UseDefaultCredentials = True ' ready to use proxy
            request.Proxy = New WebProxy(txtProxyAd.Text, True) 'get proxy                
            request.Proxy.Credentials = New NetworkCredential(txtProxyUser.Text, txtProxyPass.Text) ' passwort prox
        End If
        ' ende proxy

        Dim response As WebResponse = request.GetResponse() ' get request
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription) ' write return
        Dim dataStream As Stream = response.GetResponseStream() ' as stream
        Dim reader As New StreamReader(dataStream) ' read stream
        Dim responseFromServer As String = reader.ReadToEnd() ' read response
        reader.Close() ' clean
        response.Close()

        ' An empty body gives a single empty ID, and a trailing "|" adds an empty last ID, so the
        ' loop in getprintData still runs once for it.
        Druckauftraege = responseFromServer.Split("|"c) ' Auflösen 12345|12345|12345 in array

        Return True

ErrHandler:
        Call ErrHandler()
    End Function

    ''' <summary>
    ''' get api data :)
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getapidata(ByVal id As String)
        On Error GoTo ErrHandler

        Dim request As WebRequest = WebRequest.Create("http://printserver.example/api/spool.php?id=" & id) ' url to request
        request.Credentials = CredentialCache.DefaultCredentials ' Anmeldung

        ' start proxy
        If cbProxy.Checked = True Then 'is checked?
            request.UseDefaultCredentials = True 'proxy
            request.Proxy = New WebProxy(txtProxyAd.Text, True)  'login
            request.Proxy.Credentials = New NetworkCredential(txtProxyUser.Text, txtProxyPass.Text)  'passwort                    
        End If
        ' ende proxy

        Dim response As WebResponse = request.GetResponse() ' response get
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription) ' write line
        Dim dataStream As Stream = response.GetResponseStream() 'in stream
        Dim reader As New StreamReader(dataStream) ' read it
        Dim responseFromServer As String = reader.ReadToEnd() ' get stuff
        reader.Close() ' clean
        response.Close()

        ' Fields by position: 1 quantity, 2 item, 3 unit price in cents, 4 table, 5 order time.
        ' Field 6 is printed after each price and field 7 after the time. Field 0 is not read.
        Return responseFromServer.Split("|"c) ' split

ErrHandler:
        Call ErrHandler()
    End Function

    ''' <summary>
    ''' check timer // check auf neue Datensätze...
    ''' </summary>
    ''' <param name="sender">Other Object</param>
    ''' <param name="e">Event Type</param>
    ''' <remarks></remarks>
    Private Sub check_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check.Tick
        On Error GoTo ErrHandler

        ' check for posiabl die new for print    
        toPrint = pruefen()

        ' make
        If toPrint = 0 Then
            status.Text = "Bereit ...."
            status.Refresh()
        Else
            status.Text = "Es stehen " & toPrint.ToString & " Dokumente zum drucken... "
            status.Refresh()
            ' Polling stops while the batch is printed, so no new tick starts another run.
            ' getprintData turns it back on.
            check.Enabled = False

            'stop check
            Call getprintData()
        End If
        Exit Sub
ErrHandler:
        Call ErrHandler()
    End Sub


    ''' <summary>
    ''' Loop everytim there are data
    ''' </summary>
    ''' <remarks></remarks>
    Sub getprintData()
        On Error GoTo ErrHandler

        ' check exist normal    
        Call Thread.Sleep(600)
        status.Text = "Verabreite ...."
        status.Refresh()
        Call Thread.Sleep(600)

        Call spooler()

        Dim dokument As String

        ' get all documents
        For Each dokument In Druckauftraege
            ' The whole batch runs on the UI thread; each order waits at least 2 s in Sleep calls,
            ' and the form does not respond meanwhile.
            Call statusrequest("1", dokument) ' Inprint iD
            Call Thread.Sleep(1000)
            Call DoPrint(dokument) ' run class
        Next

        check.Enabled = True
        ' If ErrHandler cleared Aktiv during the batch, setting it again re-raises CheckedChanged,
        ' which restarts polling and locks the printer choice. So one failed order does not stop
        ' the service.
        Aktiv.Checked = True

        Exit Sub
ErrHandler:
        Call ErrHandler()
    End Sub


    ''' <summary>
    ''' doing the print shit
    ''' </summary>
    ''' <param name="id">auslesen der id</param>
    ''' <remarks></remarks>
    Sub DoPrint(ByVal id As String)
        On Error GoTo ErrHandler

        Dim dataArray As Array = getapidata(id)

        Dim drucker As New myPrinter ' instance printer class

        ' The price comes in as whole cents and must fit Int16, at most 32767, which is 327.67.
        Dim preis As Decimal = Convert.ToInt16(dataArray(3)) ' convert value
        Dim stk As Int16 = Convert.ToInt16(dataArray(1)) ' convert value              
        preis = Decimal.Divide(preis, 100) ' shit because of 10cent
        ' Example: price "250" and quantity "3" give 2.50 each and 7.50 in total.
        Dim gesamtpreis As Decimal = stk * preis ' create price for x
        ' Format follows the current culture, so the decimal separator may be a comma.
        Dim gesamtpreis_format = Format(gesamtpreis, "0.00")
        Dim einzelpreis_format = Format(preis, "0.00")

        status.Text = "Drucke: " + dataArray(1) + " x " + dataArray(2) + _
        " Tisch: " + dataArray(4) + " E-Preis: " + einzelpreis_format + _
        " " + dataArray(6) + " G-Preis: " + gesamtpreis_format + " " + dataArray(6) + _
        " Bestellzeit: " + dataArray(5) + " Uhr / " + dataArray(7)

        status.Refresh()

        Call drucker.prt(dataArray(1) + " x " + dataArray(2), "Tisch: " + dataArray(4), _
                 "E-Preis: " + einzelpreis_format + " " + dataArray(6), _
                 "G-Preis: " + gesamtpreis_format + " " + dataArray(6), _
                 "Bestellzeit: " + dataArray(5) + " Uhr  / " + dataArray(7), cbDrucker.Text)

        Call Thread.Sleep(1000)

        Call statusrequest("2", id)

        Exit Sub
ErrHandler:
        Call ErrHandler()
    End Sub


    ''' <summary>
    ''' Prüft ob der Cron-Wert numerisch ist
    ''' </summary>
    ''' <param name="Cancel"></param>
    ''' <remarks></remarks>
    Private Sub txtcron_Validate(ByVal Cancel As Boolean)
        ' check if its number
        If Not IsNumeric(txtcron.Text) OrElse txtcron.Text < 1 Then
            MsgBox("Wert ist nicht numerisch - bitte Zahl eingeben!", vbExclamation, "Fehler")
            ' Setting the text raises TextChanged again, so the nested call sets the interval to
            ' 300000 ms (5 minutes) before the outer call goes on. IsNumeric("") is False, so
            ' clearing the box also resets it; so does a value below 1, which Timer.Interval rejects.
            txtcron.Text = "300000" ' set 5 minutn
            Cancel = True ' cancel
        End If

    End Sub


    ''' <summary>
    ''' beim laden..
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Boersendruck_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        ' add all printers
        Dim Printer As String
        For Each Printer In PrinterSettings.InstalledPrinters
            cbDrucker.Items.Add(Printer)
        Next

        Exit Sub
ErrHandler:
        Call ErrHandler()
    End Sub

    ''' <summary>
    ''' error handler
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ErrHandler()
        ' Every handler in this class lands here. A failure in any request, including the
        ' statistics cron, switches print polling off.
        status.Text = "Fehler: " & Err.Number.ToString & " - " & Err.Description 'write error
        ' Show and Focus bring the window forward so the error can be seen.
        Show()
        Focus()
        status.Refresh()
        Aktiv.Checked = False 'checkbox off = reset system
        check.Enabled = False
        ' Blocks the UI thread for 10 seconds so the message stays visible.
        Call Thread.Sleep(10000)
    End Sub

    ''' <summary>
    ''' Cronzeit durch txt ändern.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtcron_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcron.TextChanged
        txtcron_Validate(True) ' validier on change txt
        ' The interval is in milliseconds. MaxLength 8 caps it at 99999999, and txtcron_Validate
        ' resets values below 1.
        cron.Interval = txtcron.Text ' cron change
    End Sub

    ''' <summary>
    ''' Checkbox checked change
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkCron_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCron.CheckedChanged
        If chkCron.Checked = True Then ' check für cronjob 
            ' The box is locked while the cron runs, so the interval cannot change under a running
            ' timer.
            txtcron.Enabled = False ' disable textbox
            cron.Enabled = True ' cake it on
        Else
            txtcron.Enabled = True ' on
            cron.Enabled = False ' off
        End If
    End Sub

    ''' <summary>
    ''' Der cron schriebe 
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">Event Object</param>
    ''' <remarks></remarks>
    Private Sub cron_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cron.Tick
        ' The call is synchronous, so this text appears only after the request has finished. The
        ' result is not used.
        Call cronjob() ' mache den cron :-)
        status.Text = "Mache Cronjob..."

    End Sub

    ''' <summary>
    ''' Proxy, username und passwort disablen texchanged
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">Event</param>
    ''' <remarks></remarks>
    Private Sub cbProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProxy.CheckedChanged
        If cbProxy.Checked = True Then
            ' The proxy fields are locked while the proxy is in use, because every request reads
            ' them again.
            txtProxyAd.Enabled = False ' disable textbox
            txtProxyUser.Enabled = False
            txtProxyPass.Enabled = False
        Else
            txtProxyAd.Enabled = True ' opne up
            txtProxyUser.Enabled = True
            txtProxyPass.Enabled = True
        End If
    End Sub

End Class
