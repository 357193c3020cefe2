Friend Class Forma

#Region " Forme del controllo "

    ' Rettangolo con gli angoli indicati arrotondati e gli altri squadrati.
    ' La larghezza della penna viene tolta a destra e in basso, cosi il bordo resta dentro al rettangolo.
    Friend Shared Function RoundedRect(ByVal rect As RectangleF, ByVal raggio As Single, ByVal penna As Single, ByVal angoli As Angolo) As Drawing2D.GraphicsPath

        Dim path As New Drawing2D.GraphicsPath
        Dim d As Single = raggio * 2
        Dim x1 As Single = rect.Left
        Dim y1 As Single = rect.Top
        Dim x2 As Single = rect.Right - penna
        Dim y2 As Single = rect.Bottom - penna

        'In alto a sinistra
        If (angoli And Angolo.TopLeft) = Angolo.TopLeft Then
            path.AddArc(x1, y1, d, d, 180, 90)
        Else
            path.AddLine(x1, y1, x1, y1)
        End If

        'In alto a destra
        If (angoli And Angolo.TopRight) = Angolo.TopRight Then
            path.AddArc(x2 - d, y1, d, d, 270, 90)
        Else
            path.AddLine(x2, y1, x2, y1)
        End If

        'In basso a destra
        If (angoli And Angolo.BottomRight) = Angolo.BottomRight Then
            path.AddArc(x2 - d, y2 - d, d, d, 0, 90)
        Else
            path.AddLine(x2, y2, x2, y2)
        End If

        'In basso a sinistra
        If (angoli And Angolo.BottomLeft) = Angolo.BottomLeft Then
            path.AddArc(x1, y2 - d, d, d, 90, 90)
        Else
            path.AddLine(x1, y2, x1, y2)
        End If

        path.CloseFigure()
        Return path

    End Function

#End Region

End Class
