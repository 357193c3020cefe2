''' <summary>
''' Turns a theme and style into a TaskBoxFormato of colours, a header font and four chevron images,
''' reading one row of a fixed colour table for each combination. GetTaskBoxTheme maps the pair to a
''' row and builds the format on the first request. It keeps the result in a parallel cache array,
''' so every later caller for the same pair receives the same object, including its Font and
''' Bitmaps. Chevron draws the up and down arrow images in the plain and highlighted header text
''' colours.
''' </summary>
Friend Class Temi

#Region " Tabella dei temi "

    ' Una riga per tema e stile: sinistra, destra, bordo, corpo, testo, testo evidenziato
    Private Shared mColori(,) As String = { _
        {"#0C3DB8", "#2F6BE0", "#FFFFFF", "#EFF3FF", "#FFFFFF", "#A8C6FF"}, _
        {"#FFFFFF", "#C6D3F7", "#FFFFFF", "#D6DFF7", "#215DC6", "#428EFF"}, _
        {"#778C40", "#96A867", "#FFFFFF", "#F6F6EC", "#FFFFFF", "#E0E7B8"}, _
        {"#FFFCEC", "#E0E7B8", "#FFFFFF", "#E9EBD7", "#56662D", "#729A1D"}, _
        {"#77778E", "#B4B6C7", "#FFFFFF", "#F0F1F5", "#FFFFFF", "#E6E6FF"}, _
        {"#FFFFFF", "#D6D7E0", "#FFFFFF", "#DCDDE6", "#3F3D3D", "#7E7C7C"}, _
        {"#505050", "#8C8C8C", "#A0A0A0", "#F5F5F5", "#FFFFFF", "#DCDCDC"}, _
        {"#F0F0F0", "#C8C8C8", "#A0A0A0", "#E6E6E6", "#1E1E1E", "#646464"}}

    ''' <summary>
    ''' The array is declared with upper bound GetUpperBound(0), which in VB gives one slot per
    ''' colour-table row, so the cache index and the table row are the same number.
    ''' </summary>
    Private Shared mFormati(mColori.GetUpperBound(0)) As TaskBoxFormato

#End Region

#Region " Formati "

    ' Ritorna il formato del tema e dello stile, creato una volta sola
    Friend Shared Function GetTaskBoxTheme(ByVal tema As TemiStile, ByVal stile As TaskBoxStile) As TaskBoxFormato

        ' Each theme owns two adjacent rows and the style picks between them: theme value 1 with
        ' style value 1 gives row 3. A value outside the table raises IndexOutOfRangeException.
        Dim riga As Integer = CInt(tema) * 2 + CInt(stile)

        If mFormati(riga) Is Nothing Then
            Dim formato As New TaskBoxFormato
            formato.LeftHeaderColor = ColorTranslator.FromHtml(mColori(riga, 0))
            formato.RightHeaderColor = ColorTranslator.FromHtml(mColori(riga, 1))
            formato.BorderColor = ColorTranslator.FromHtml(mColori(riga, 2))
            formato.BodyColor = ColorTranslator.FromHtml(mColori(riga, 3))
            formato.HeaderTextColor = ColorTranslator.FromHtml(mColori(riga, 4))
            formato.HeaderTextHighlightColor = ColorTranslator.FromHtml(mColori(riga, 5))
            formato.HeaderFont = New Font("Tahoma", 8.25!, FontStyle.Bold)
            formato.ChevronUp = Chevron(formato.HeaderTextColor, True)
            formato.ChevronUpHighlight = Chevron(formato.HeaderTextHighlightColor, True)
            formato.ChevronDown = Chevron(formato.HeaderTextColor, False)
            formato.ChevronDownHighlight = Chevron(formato.HeaderTextHighlightColor, False)
            mFormati(riga) = formato
        End If

        Return mFormati(riga)

    End Function

    ' Doppia freccia su trasparente, 21x21
    Private Shared Function Chevron(ByVal colore As Color, ByVal su As Boolean) As Bitmap

        Dim bmp As New Bitmap(21, 21)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim pen As New Pen(colore, 2)
        Dim y As Integer
        ' An offset of 4 swaps which end of each stroke is raised. Up gives the first stroke
        ' (6,10),(10,6),(14,10), and down gives (6,6),(10,10),(14,6).
        Dim a As Integer = CInt(IIf(su, 4, 0))

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The loop runs for y 6 and 10 only, drawing two parallel strokes 4 pixels apart to form
        ' the double arrow.
        For y = 6 To 10 Step 4
            g.DrawLines(pen, New Point() {New Point(6, y + a), New Point(10, y + 4 - a), New Point(14, y + a)})
        Next

        pen.Dispose()
        g.Dispose()
        Return bmp

    End Function

#End Region

End Class

Friend Class TaskBoxFormato
    Public LeftHeaderColor As Color
    Public RightHeaderColor As Color
    Public BorderColor As Color
    Public BodyColor As Color
    Public HeaderTextColor As Color
    Public HeaderTextHighlightColor As Color
    Public HeaderFont As Font
    Public ChevronUp As Image
    Public ChevronUpHighlight As Image
    Public ChevronDown As Image
    Public ChevronDownHighlight As Image
End Class
