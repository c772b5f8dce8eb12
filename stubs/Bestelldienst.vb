''' <summary>
''' Stand-in für den Bestelldienst auf printserver.example, den diese Rechner nicht haben: nur die
''' Seiten, die Boersendruck aufruft. Er hört auf 127.0.0.1 und wird als Proxy erreicht (die ganze
''' URL steht in der Anfragezeile), so bleiben die URLs des Programms wie sie sind.
''' Aufruf: Bestelldienst.exe Bestelldatei Port [Benutzer:Passwort]
''' Bestelldatei: eine Bestellung je Zeile, Felder wie api/spool.php sie liefert:
''' ID|Menge|Artikel|Einzelpreis in Cent|Tisch|Bestellzeit|Text nach dem Preis|Text nach der Zeit
''' Mit Benutzer:Passwort verlangt er diese Proxy-Anmeldung (Basic).
''' </summary>
Module Bestelldienst

    ' Bestellungen in der Reihenfolge der Datei, und ihr Status (1 im Druck, 2 gedruckt)
    Private ReadOnly Bestellungen As New List(Of String())
    Private ReadOnly Status As New Dictionary(Of String, String)
    Private Anmeldung As String

    Sub Main(ByVal args As String())
        For Each zeile In File.ReadAllLines(args(0))
            If zeile.Trim() <> "" Then Bestellungen.Add(zeile.Split("|"c))
        Next
        If args.Length > 2 Then Anmeldung = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(args(2)))

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Console.WriteLine("Bestelldienst hört auf " & listener.LocalEndpoint.ToString())
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Beantworten(stream)
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Liest eine Anfrage bis zur Leerzeile und schreibt die Antwort; die Verbindung endet danach.
    ''' </summary>
    Private Sub Beantworten(ByVal stream As Stream)
        Dim reader As New StreamReader(stream)
        Dim anfrage() As String = reader.ReadLine().Split(" "c)
        Dim login As String = ""
        Dim zeile As String = reader.ReadLine()
        Do While zeile <> ""
            If zeile.StartsWith("Proxy-Authorization:", StringComparison.OrdinalIgnoreCase) Then login = zeile.Substring(20).Trim()
            zeile = reader.ReadLine()
        Loop

        Dim kopf As String = "HTTP/1.1 404 Not Found"
        Dim inhalt As String = Nothing
        Dim url As Uri = Nothing
        If Anmeldung IsNot Nothing AndAlso login <> Anmeldung Then
            kopf = "HTTP/1.1 407 Proxy Authentication Required" & vbCrLf & "Proxy-Authenticate: Basic realm=""Bestelldienst"""
        ElseIf Uri.TryCreate(anfrage(1), UriKind.Absolute, url) AndAlso url.Host = "printserver.example" Then
            inhalt = Seite(url.AbsolutePath, Parameter(url.Query))
        End If
        If inhalt IsNot Nothing Then kopf = "HTTP/1.1 200 OK" Else inhalt = ""
        Console.WriteLine(anfrage(1) & " -> " & kopf.Split(ChrW(13))(0) & " " & inhalt)

        Dim antwort As Byte() = Text.Encoding.UTF8.GetBytes(inhalt)
        Dim kopfzeilen As Byte() = Text.Encoding.ASCII.GetBytes(kopf & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf &
            "Content-Length: " & antwort.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(kopfzeilen, 0, kopfzeilen.Length)
        stream.Write(antwort, 0, antwort.Length)
    End Sub

    ''' <summary>
    ''' Die Antwort der Seite des Bestelldienstes.
    ''' </summary>
    Private Function Seite(ByVal pfad As String, ByVal query As Dictionary(Of String, String)) As String
        Dim wartend = Bestellungen.Where(Function(b) Not Status.ContainsKey(b(0))).ToList()
        Select Case pfad
            Case "/api/life.php" ' Zahl der wartenden Bestellungen
                Return wartend.Count.ToString()
            Case "/api/printing.php" ' ihre IDs, 12|13
                Return String.Join("|", wartend.Select(Function(b) b(0)))
            Case "/api/state.php" ' Status setzen
                If Not query.ContainsKey("id") OrElse Not Bestellungen.Any(Function(b) b(0) = query("id")) Then Return "0"
                Status(query("id")) = query("state")
                Console.WriteLine("Bestellung " & query("id") & ": Status " & query("state"))
                Return "1"
            Case "/api/spool.php" ' Felder der Bestellung
                Dim bestellung = Bestellungen.FirstOrDefault(Function(b) query.ContainsKey("id") AndAlso b(0) = query("id"))
                Return If(bestellung Is Nothing, "", String.Join("|", bestellung))
            Case "/charts/cron.php" ' Statistik: Menge je Artikel aus den gedruckten Bestellungen
                For Each artikel In Bestellungen.Where(Function(b) Status.ContainsKey(b(0)) AndAlso Status(b(0)) = "2").GroupBy(Function(b) b(2))
                    Console.WriteLine("Statistik: " & artikel.Key & " " & artikel.Sum(Function(b) CInt(b(1))))
                Next
                Return "1"
        End Select
        Return Nothing
    End Function

    Private Function Parameter(ByVal query As String) As Dictionary(Of String, String)
        Dim werte As New Dictionary(Of String, String)
        For Each paar In query.TrimStart("?"c).Split("&"c)
            Dim teile = paar.Split({"="c}, 2)
            If teile.Length = 2 Then werte(Uri.UnescapeDataString(teile(0))) = Uri.UnescapeDataString(teile(1))
        Next
        Return werte
    End Function
End Module
