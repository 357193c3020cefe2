''' <summary>
''' Builds a demo window holding three task boxes stacked top to bottom, each with its own theme,
''' style and set of child controls, then starts the message loop on it. Main calls Box once per
''' task box. Box sets the heading, theme and style, places the box at x=8 with a fixed 224x128 size
''' at the given y, and adds it to the form. Aggiungi then places each child at x=12 and the given y
''' inside its box. Boxes at y 8, 144 and 284 end at 136, 272 and 412, which leaves 8 to 12 pixels
''' between them inside the 420-pixel client height.
''' </summary>
Module Program

    ' Tre task box una sotto l'altra, ognuna con il suo tema e stile
    Sub Main()

        Dim form As New Form
        form.Text = "XpTaskBox"
        form.ClientSize = New Size(240, 420)
        form.BackColor = Color.FromArgb(123, 162, 231)

        Dim operazioni As XpTaskBox.XpTaskBox = Box(form, "Operazioni sui file", TemiStile.Standard, TaskBoxStile.Speciale, 8)
        Aggiungi(operazioni, New LinkLabel, "lnkNuova", "Crea una nuova cartella", 48)
        Aggiungi(operazioni, New LinkLabel, "lnkPubblica", "Pubblica la cartella", 72)

        Dim luoghi As XpTaskBox.XpTaskBox = Box(form, "Altre risorse", TemiStile.Domestico, TaskBoxStile.Generico, 144)
        luoghi.Icona = SystemIcons.Information
        Aggiungi(luoghi, New LinkLabel, "lnkDocumenti", "Documenti", 48)
        Aggiungi(luoghi, New LinkLabel, "lnkRisorse", "Risorse del computer", 72)
        Aggiungi(luoghi, New CheckBox, "chkNascosti", "Mostra i file nascosti", 96)

        Dim dettagli As XpTaskBox.XpTaskBox = Box(form, "Dettagli", TemiStile.Metallico, TaskBoxStile.Generico, 284)
        Aggiungi(dettagli, New LinkLabel, "lnkProprieta", "Proprieta", 48)
        Aggiungi(dettagli, New CheckBox, "chkAnteprima", "Anteprima", 72)

        Application.Run(form)

    End Sub

    Private Function Box(ByVal form As Form, ByVal testo As String, ByVal tema As TemiStile, ByVal stile As TaskBoxStile, ByVal y As Integer) As XpTaskBox.XpTaskBox
        Dim taskBox As New XpTaskBox.XpTaskBox
        taskBox.Intestazione = testo
        taskBox.Tema = tema
        taskBox.Stile = stile
        taskBox.SetBounds(8, y, 224, 128)
        form.Controls.Add(taskBox)
        Return taskBox
    End Function

    Private Sub Aggiungi(ByVal taskBox As XpTaskBox.XpTaskBox, ByVal ctrl As Control, ByVal nome As String, ByVal testo As String, ByVal y As Integer)
        ctrl.Name = nome
        ctrl.Text = testo
        ctrl.BackColor = Color.Transparent
        ctrl.SetBounds(12, y, 190, 20)
        taskBox.Controls.Add(ctrl)
    End Sub

End Module
