Friend Class XPTaskBoxDisegno
    Inherits System.Windows.Forms.Design.ParentControlDesigner

#Region " Disegno in fase di progettazione "

    ' Mostra a chi disegna il form l'area dove vanno i controlli
    Protected Overrides Sub OnPaintAdornments(ByVal pe As PaintEventArgs)

        MyBase.OnPaintAdornments(pe)

        Dim pen As New Pen(SystemColors.ControlDark)
        pen.DashStyle = Drawing2D.DashStyle.Dash
        pe.Graphics.DrawRectangle(pen, CType(Me.Control, XpTaskBox).Area)
        pen.Dispose()

    End Sub

#End Region

End Class
