' Prints a single portrait page of five text lines on the printer named by the caller. prt copies
' its five strings into the fields, and the PrintPage handler reads them from there, so the fields
' must be set before Print is called. The handler draws each line at a fixed spot with its own
' font.
Imports System.Drawing.Printing 'must add this import or the program will not recognize PrintDocument

Public Class myPrinter
    Friend TextToBePrinted As String
    Friend TextToBePrinted2 As String
    Friend TextToBePrinted3 As String
    Friend TextToBePrinted4 As String
    Friend TextToBePrinted5 As String

    ''' <summary>
    ''' Print raises PrintPage, and the handler then reads the fields set here.
    ''' </summary>
    Sub prt(ByVal Headline As String, ByVal Zeile2 As String, ByVal Zeile3 As String, ByVal Zeile4 As String, ByVal Zeile5 As String, ByVal mPrinterName As String)
        TextToBePrinted = Headline
        TextToBePrinted2 = Zeile2
        TextToBePrinted3 = Zeile3
        TextToBePrinted4 = Zeile4
        TextToBePrinted5 = Zeile5

        Using pd As New PrintDocument
            pd.PrinterSettings.PrinterName = mPrinterName
            pd.DefaultPageSettings.Landscape = False
            pd.DefaultPageSettings.Margins.Bottom = 0
            pd.DefaultPageSettings.Margins.Left = 0
            pd.DefaultPageSettings.Margins.Right = 0
            pd.DefaultPageSettings.Margins.Top = 0

            AddHandler pd.PrintPage, AddressOf PrintPageHandler
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler
            End Using
    End Sub

    Private Sub PrintPageHandler(ByVal sender As Object, ByVal args As PrintPageEventArgs)

        Dim font1 = New Font("Arial", 25, FontStyle.Bold)
        Dim font2 = New Font("Arial", 20, FontStyle.Bold)
        Dim font3 = New Font("Arial", 15, FontStyle.Regular)
        Dim font4 = New Font("Arial", 15, FontStyle.Regular)
        Dim font5 = New Font("Arial", 8, FontStyle.Italic)


        ' The coordinates are fixed, and DrawString is given only a point, so long text runs off
        ' to the right rather than wrapping. Only the second line is indented, at x = 40.
        args.Graphics.DrawString( _
    TextToBePrinted, _
    font1, _
    Brushes.Black, _
    5, 10)

        args.Graphics.DrawString( _
TextToBePrinted2, _
font2, _
Brushes.Black, _
40, 40)

        args.Graphics.DrawString( _
TextToBePrinted3, _
font3, _
Brushes.Black, _
5, 75)

        args.Graphics.DrawString( _
TextToBePrinted4, _
font4, _
Brushes.Black, _
5, 105)

        args.Graphics.DrawString( _
TextToBePrinted5, _
font5, _
Brushes.Black, _
5, 135)

        ' Fonts hold GDI handles; release them once the page is drawn.
        font1.Dispose()
        font2.Dispose()
        font3.Dispose()
        font4.Dispose()
        font5.Dispose()
    End Sub
End Class
