Imports System.ComponentModel.Design
Imports System.Reflection

' Una prova per ogni lavoro del controllo, attraverso XpTaskBox disegnato in una bitmap
Public Class TaskBoxTests

#Region " Aiuti "

    ' Il formato di una task box nuova: Standard, Generico
    Private Shared ReadOnly mFormato As TaskBoxFormato = Temi.GetTaskBoxTheme(TemiStile.Standard, TaskBoxStile.Generico)

    ''' <summary>
    ''' Renders the control off screen at its current size, so tests can read its pixels without
    ''' showing a window.
    ''' </summary>
    Private Shared Function Disegna(ByVal box As Control) As Bitmap
        Dim bmp As New Bitmap(box.Width, box.Height)
        box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
        Return bmp
    End Function

    ''' <summary>
    ''' Only a fully opaque pixel can match, and the summed RGB distance must stay under 40; the
    ''' alpha of b is ignored. For example, (255,10,20,30) against black sums to 60 and fails.
    ''' </summary>
    Private Shared Function Vicino(ByVal a As Color, ByVal b As Color) As Boolean
        Return a.A = 255 AndAlso Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) < 40
    End Function

    ' Pixel del colore dato nel rettangolo, contati
    Private Shared Function Conta(ByVal bmp As Bitmap, ByVal r As Rectangle, ByVal colore As Color) As Integer
        Dim n As Integer
        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                If Vicino(bmp.GetPixel(x, y), colore) Then n += 1
            Next
        Next
        Return n
    End Function

    ' Primo x da sinistra con il colore dato nella fascia dell'intestazione
    Private Shared Function Sinistra(ByVal bmp As Bitmap, ByVal da As Integer, ByVal colore As Color) As Integer
        ' Each column is checked over the strip y 16 to 39, which is the header band; -1 means no
        ' pixel matched.
        For x As Integer = da To bmp.Width - 1
            If Conta(bmp, New Rectangle(x, 16, 1, 24), colore) > 0 Then Return x
        Next
        Return -1
    End Function

    ' Un evento del mouse come arriva dal form
    Private Shared Sub Mouse(ByVal box As XpTaskBox, ByVal evento As String, ByVal y As Integer)
        ' The x is fixed at 50 and only y varies. OnMouseLeave takes plain EventArgs, so the mouse
        ' arguments are replaced before the protected handler is invoked by reflection.
        Dim args As EventArgs = New MouseEventArgs(MouseButtons.Left, 1, 50, y, 0)
        If evento = "OnMouseLeave" Then args = EventArgs.Empty
        GetType(XpTaskBox).GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, New Object() {args})
    End Sub

    Private Shared Function Box(ByVal ParamArray figli() As Control) As XpTaskBox
        Dim taskBox As New XpTaskBox
        taskBox.Size = New Size(200, 150)
        taskBox.Intestazione = "Titolo"
        taskBox.Controls.AddRange(figli)
        Return taskBox
    End Function

#End Region

    <Fact()> _
    Public Sub Mostra_IntestazioneCorpoEBordo()
        Dim bmp As Bitmap = Disegna(Box())

        ' Nothing is painted above y 16, the header gradient runs from the left to the right
        ' header colour, and the body colour fills the lower part.
        Assert.Equal(0, bmp.GetPixel(100, 8).A)
        Assert.True(Vicino(bmp.GetPixel(2, 36), mFormato.LeftHeaderColor))
        Assert.True(Vicino(bmp.GetPixel(170, 36), mFormato.RightHeaderColor))
        Assert.True(Vicino(bmp.GetPixel(100, 100), mFormato.BodyColor))
        Assert.True(Conta(bmp, New Rectangle(8, 16, 60, 24), mFormato.HeaderTextColor) > 0)
        Assert.True(Conta(bmp, New Rectangle(176, 19, 21, 21), mFormato.HeaderTextColor) > 0)
        ' Bordo su tutti e quattro i lati, angoli arrotondati
        For Each p As Point In New Point() {New Point(0, 100), New Point(199, 100), New Point(100, 16), New Point(100, 149)}
            Assert.True(Vicino(bmp.GetPixel(p.X, p.Y), mFormato.BorderColor), p.ToString())
        Next
        ' The rounded corners leave the outermost corner pixels transparent, both at the top-left
        ' of the header and at the bottom-right of the body.
        Assert.Equal(0, bmp.GetPixel(0, 16).A)
        Assert.Equal(0, bmp.GetPixel(199, 149).A)
    End Sub

    <Fact()> _
    Public Sub TemaEStile_OgniCombinazioneIlSuoAspetto()
        Dim visti As New Collections.Generic.HashSet(Of String)
        Dim taskBox As XpTaskBox = Box()

        For Each tema As TemiStile In [Enum].GetValues(GetType(TemiStile))
            For Each stile As TaskBoxStile In [Enum].GetValues(GetType(TaskBoxStile))
                CType(taskBox, ITemi).Tema = tema
                taskBox.Stile = stile
                Dim bmp As Bitmap = Disegna(taskBox)
                Dim formato As TaskBoxFormato = Temi.GetTaskBoxTheme(tema, stile)
                Assert.True(Vicino(bmp.GetPixel(100, 100), formato.BodyColor))
                ' The key mixes sampled header and body pixels with the text colour and font, so
                ' two pairings look alike only if all of these agree.
                visti.Add(String.Join(" ", bmp.GetPixel(2, 36), bmp.GetPixel(170, 36), bmp.GetPixel(100, 100), formato.HeaderTextColor, formato.HeaderFont))
            Next
        Next

        ' Eight distinct keys mean every theme and style pairing yields its own look, matching the
        ' eight rows of the colour table.
        Assert.Equal(8, visti.Count)
    End Sub

    <Fact()> _
    Public Sub Icona_DisegnataESpostaIlTesto()
        Dim taskBox As XpTaskBox = Box()
        Dim testo As Color = mFormato.HeaderTextColor
        Dim senza As Bitmap = Disegna(taskBox)
        taskBox.Icona = SystemIcons.Information
        Dim con As Bitmap = Disegna(taskBox)

        ' The icon reaches above the header band, where the plain box is transparent.
        Assert.Equal(0, senza.GetPixel(20, 12).A)
        Assert.True(con.GetPixel(20, 12).A > 0)
        ' The search in the image with the icon starts at 37 so that icon pixels in the text
        ' colour are skipped. The heading must then sit exactly 32 pixels further right.
        Assert.Equal(Sinistra(senza, 0, testo) + 32, Sinistra(con, 37, testo))
    End Sub

    <Fact()> _
    Public Sub ClicSullIntestazione_RiduceEMostraIFigli()
        Dim primo As New Button
        Dim nascosto As New Button
        nascosto.Visible = False
        Dim taskBox As XpTaskBox = Box(primo, nascosto)
        Dim form As New Form
        form.Controls.Add(taskBox)
        ' A child's Visible property reads True only when its parents are shown, so the form must
        ' be on screen for the later checks on primo.
        form.Show()

        Dim testo As Color = mFormato.HeaderTextColor
        Assert.True(Vicino(Disegna(taskBox).GetPixel(186, 25), testo))

        ' A click at y 33 lies just below the clickable header and changes nothing, while y 32
        ' collapses the box to its 40-pixel header.
        Mouse(taskBox, "OnMouseDown", 33)
        Assert.True(taskBox.Espandi)
        Assert.Equal(150, taskBox.Height)

        Mouse(taskBox, "OnMouseDown", 32)
        Assert.False(taskBox.Espandi)
        Assert.Equal(40, taskBox.Height)
        Assert.False(primo.Visible)
        Assert.False(Vicino(Disegna(taskBox).GetPixel(186, 25), testo))

        ' A click at y 10, above the header band, still toggles the box. Expanding shows primo
        ' again but leaves nascosto hidden, since it was hidden before the collapse.
        Mouse(taskBox, "OnMouseDown", 10)
        Assert.Equal(150, taskBox.Height)
        Assert.True(primo.Visible)
        Assert.False(nascosto.Visible)
        form.Dispose()
    End Sub

    <Fact()> _
    Public Sub ExpandCollapse_SoloSuCambioReale()
        Dim taskBox As XpTaskBox = Box()

        ' Setting the state the box is already in must not resize it: Collapse twice still gives
        ' 40, and Espandi True after False restores 150.
        taskBox.Espandi = True
        taskBox.Expand()
        Assert.Equal(150, taskBox.Height)
        taskBox.Collapse()
        taskBox.Collapse()
        Assert.Equal(40, taskBox.Height)
        taskBox.Expand()
        Assert.Equal(150, taskBox.Height)

        taskBox.Espandi = False
        taskBox.Espandi = False
        Assert.Equal(40, taskBox.Height)
        taskBox.Espandi = True
        Assert.Equal(150, taskBox.Height)
    End Sub

    <Fact()> _
    Public Sub PassaggioDelMouse_Evidenzia()
        Dim taskBox As XpTaskBox = Box()
        Dim testo As New Rectangle(8, 16, 60, 24)
        Dim chevron As New Rectangle(176, 19, 21, 21)

        Assert.Equal(0, Conta(Disegna(taskBox), testo, mFormato.HeaderTextHighlightColor))
        ' Hovering at y 32 sets Ridurre and repaints the heading and chevron in the highlight
        ' colour, with none of the plain text colour left in the heading.
        Mouse(taskBox, "OnMouseMove", 32)
        Assert.True(taskBox.Ridurre)
        Dim bmp As Bitmap = Disegna(taskBox)
        Assert.True(Conta(bmp, testo, mFormato.HeaderTextHighlightColor) > 0)
        Assert.True(Conta(bmp, chevron, mFormato.HeaderTextHighlightColor) > 0)
        Assert.Equal(0, Conta(bmp, testo, mFormato.HeaderTextColor))

        Mouse(taskBox, "OnMouseMove", 33)
        Assert.False(taskBox.Ridurre)
        ' Ridurre is set directly here to show that leaving the control clears it however it was
        ' set.
        taskBox.Ridurre = True
        Mouse(taskBox, "OnMouseLeave", 0)
        Assert.False(taskBox.Ridurre)
    End Sub

    <Fact()> _
    Public Sub Progettazione_FigliNellArea()
        Dim surface As New DesignSurface()
        surface.BeginLoad(GetType(Form))
        Dim host As IDesignerHost = CType(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim taskBox As XpTaskBox = CType(host.CreateComponent(GetType(XpTaskBox)), XpTaskBox)
        taskBox.Size = New Size(200, 150)
        Dim disegno As XPTaskBoxDisegno = Assert.IsType(Of XPTaskBoxDisegno)(host.GetDesigner(taskBox))
        Assert.True(disegno.CanParent(New Button))

        Dim bmp As Bitmap = Disegna(taskBox)
        Dim g As Graphics = Graphics.FromImage(bmp)
        GetType(XPTaskBoxDisegno).GetMethod("OnPaintAdornments", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(disegno, New Object() {New PaintEventArgs(g, New Rectangle(0, 0, 200, 150))})
        ' The dashed lines leave gaps, so only a count is required. The Area's left edge is
        ' expected at x 3 from y 41, and its bottom edge at y 147.
        Assert.True(Conta(bmp, New Rectangle(3, 41, 1, 105), SystemColors.ControlDark) > 50)
        Assert.True(Conta(bmp, New Rectangle(3, 147, 194, 1), SystemColors.ControlDark) > 100)
        surface.Dispose()
    End Sub

    <Fact()> _
    Public Sub RoundedRect_SoloGliAngoliIndicati()
        Dim angoli() As Angolo = {Angolo.TopLeft, Angolo.TopRight, Angolo.BottomRight, Angolo.BottomLeft}
        Dim punti() As Point = {New Point(1, 1), New Point(98, 1), New Point(98, 48), New Point(1, 48)}

        For i As Integer = 0 To 4
            ' IIf evaluates both branches, so i Mod 4 keeps the array index valid when i is 4 and
            ' the All case is chosen.
            Dim path As Drawing2D.GraphicsPath = Forma.RoundedRect(New RectangleF(0, 0, 100, 50), 5, 1, CType(IIf(i = 4, Angolo.All, angoli(i Mod 4)), Angolo))
            Dim bmp As New Bitmap(100, 50)
            Graphics.FromImage(bmp).FillPath(Brushes.Black, path)
            ' With the pen width of 1 subtracted from the right and bottom, a 100x50 rectangle
            ' yields bounds of 99 by 49.
            Assert.Equal(New Rectangle(0, 0, 99, 49), Rectangle.Round(path.GetBounds()))
            For j As Integer = 0 To 3
                ' A point one pixel in from a corner stays empty only for the rounded corner; with
                ' All, every check expects an empty pixel.
                Assert.Equal(i <> j AndAlso i <> 4, bmp.GetPixel(punti(j).X, punti(j).Y).A > 0)
            Next
        Next
    End Sub

End Class
