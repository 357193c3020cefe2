Partial Class XpTaskBox
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then

            If Not (components Is Nothing) Then

                components.Dispose()

            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImlTemi As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container
        Me.ImlTemi = New System.Windows.Forms.ImageList(Me.components)
        '
        'ImlTemi
        '
        Me.ImlTemi.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImlTemi.TransparentColor = System.Drawing.Color.Transparent
        '
        'XpTaskBox
        '
        Me.Name = "XpTaskBox"

    End Sub

End Class
