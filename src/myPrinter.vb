Imports System.Drawing.Printing 'must add this import or the program will not recognize PrintDocument

Public Class myPrinter
    Friend TextToBePrinted As String
    Friend TextToBePrinted2 As String
    Friend TextToBePrinted3 As String
    Friend TextToBePrinted4 As String
    Friend TextToBePrinted5 As String

    Sub prt(ByVal Headline As String, ByVal Zeile2 As String, ByVal Zeile3 As String, ByVal Zeile4 As String, ByVal Zeile5 As String, ByVal mPrinterName As String)
        ' PrintPageHandler has no text parameters, so the five lines reach it only through these
        ' fields; they must be set before Print.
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
            ' Print raises PrintPage on this thread before it returns, so the fields set above are
            ' read in time and the handler can be removed right after.
            pd.Print()
            RemoveHandler pd.PrintPage, AddressOf PrintPageHandler
            End Using
    End Sub

    ''' <summary>
    ''' HasMorePages is never set, so exactly one page prints, and text is drawn without wrapping.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal args As PrintPageEventArgs)

        Dim font1 = New Font("Arial", 25)
        Dim font2 = New Font("Arial", 20)
        Dim font3 = New Font("Arial", 15)
        Dim font4 = New Font("Arial", 15)
        Dim font5 = New Font("Arial", 8)


        args.Graphics.DrawString( _
    TextToBePrinted, _
    New Font(font1, FontStyle.Bold), _
    Brushes.Black, _
    5, 10)

        args.Graphics.DrawString( _
TextToBePrinted2, _
New Font(font2, FontStyle.Bold), _
Brushes.Black, _
40, 40)

        args.Graphics.DrawString( _
TextToBePrinted3, _
New Font(font3, FontStyle.Regular), _
Brushes.Black, _
5, 75)

        args.Graphics.DrawString( _
TextToBePrinted4, _
New Font(font4, FontStyle.Regular), _
Brushes.Black, _
5, 105)

        args.Graphics.DrawString( _
TextToBePrinted5, _
New Font(font5, FontStyle.Italic), _
Brushes.Black, _
5, 135)

    End Sub
End Class
