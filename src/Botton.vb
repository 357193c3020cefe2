' A collapsible container control that paints a rounded header band and, when expanded, a body
' below it. Clicking in the top rows toggles expansion. ChangeHeight then shrinks the control to
' 40 pixels while remembering its old height, hiding child controls and recording their visibility
' in mControlState, and restores both on expansion. Moving the mouse over the header sets a
' highlight flag that picks the highlighted chevron and text colour. Colours, font and images come
' from a theme looked up on every paint from the Tema and Stile values. The file also declares the
' corner flags, theme interface and style enums used here.
Imports System.ComponentModel

<ToolboxBitmap("C:\Programmi\Microsoft Visual Studio .NET 2003\Common7\Graphics\icons\Misc\FACE02.ICO"), _
 DesignTimeVisible(True), _
 Designer(GetType(XPTaskBoxDisegno))> _
Public Class XpTaskBox
    Implements ITemi

#Region " Variabili generali della classe "

    Private mstrHeaderText As String = ""
    ''' <summary>
    ''' Filled by each collapse before any expand reads it, because mExpanded starts True and every
    ''' path to expanding first passes through a collapse.
    ''' </summary>
    Private mintHeight As Integer
    Private mIcon As Icon
    ''' <summary>
    ''' Drives painting, the control's height and child visibility together.
    ''' </summary>
    Private mExpanded As Boolean = True
    ''' <summary>
    ''' Set and cleared by mouse moves over the header, and also exposed through Ridurre.
    ''' </summary>
    Private mHighlighted As Boolean = False
    Private mStyle As TaskBoxStile = TaskBoxStile.Generico
    Private mTheme As TemiStile = TemiStile.Standard
    ''' <summary>
    ''' Maps each child control to its Visible value captured at collapse time.
    ''' </summary>
    Private mControlState As New Hashtable

#End Region

#Region " Costruttore "

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' ResizeRedraw repaints the whole control on resize, UserPaint with DoubleBuffer avoids
        ' flicker, and SupportsTransparentBackColor is required before the transparent BackColor
        ' below can be assigned.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)

        ' Transparent so the area outside the rounded paths shows the parent.
        MyBase.BackColor = Color.Transparent

    End Sub

#End Region

#Region " Proprieta pubbliche "

    <Category("Appearance"), DefaultValue(GetType(TemiStile), "Standard"), Description("Imposta il tema del controllo"), Browsable(True)> _
    Public Property Tema() As TemiStile Implements ITemi.Tema
        Get
            Return mTheme
        End Get
        Set(ByVal value As TemiStile)
            mTheme = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(System.Drawing.Icon), ""), Description("Icona che verra inserita sul controllo"), Localizable(True)> _
    Public Property Icona() As System.Drawing.Icon
        Get
            Return mIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            mIcon = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True), Description("Permette di espandere la finestra in avvio")> _
    Public Property Espandi() As Boolean
        Get
            Return mExpanded
        End Get

        Set(ByVal Value As Boolean)
            ' Solo su un cambio reale, come Expand e Collapse
            If mExpanded = Value Then Exit Property
            mExpanded = Value
            ' Height is changed before Invalidate so the repaint sees the new size.
            ChangeHeight()
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(False), Description("All'avvio del form permette di tenerlo ridotto o no")> _
    Public Property Ridurre() As Boolean
        Get
            Return mHighlighted
        End Get
        Set(ByVal Value As Boolean)
            ' No repaint here; the value shows on the next paint, and a later mouse move over the
            ' control overwrites it.
            mHighlighted = Value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(TaskBoxStile), "Generico"), Description("Style (special or generic)")> _
    Public Property Stile() As TaskBoxStile
        Get
            Return mStyle
        End Get
        Set(ByVal Value As TaskBoxStile)
            mStyle = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(""), Description("Testo dell intestazione"), Localizable(True), Browsable(True)> _
    Public Property Intestazione() As String
        Get
            Return mstrHeaderText
        End Get

        Set(ByVal Value As String)
            mstrHeaderText = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " Proprieta interne "

    <Description("ritorno l area del controllo"), Browsable(False)> _
    Friend ReadOnly Property Area() As Rectangle
        Get
            ' Region below the 40-pixel header; for Width 200 and Height 150 this is Rectangle(3,
            ' 41, 193, 106), ending 4 pixels above the bottom edge.
            Return New Rectangle(3, 41, Me.Width - 7, Me.Height - 40 - 4)
        End Get
    End Property

#End Region

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(e)

        ' Looked up on every paint so changes to Tema or Stile take effect on the next repaint.
        Dim theme As TaskBoxFormato = Temi.GetTaskBoxTheme(mTheme, mStyle)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        'Risorse comuni
        Dim headerRectangle As New RectangleF(0, 16, Me.Width, 24)
        ' Both rectangles start at y 16, leaving the top strip transparent so the 32-pixel icon
        ' drawn at y 8 can rise above the header band.
        Dim wholeRectangle As New RectangleF(0, 16, Me.Width, Me.Height - 16)

        Dim path As New Drawing2D.GraphicsPath
        Dim brush As New Drawing2D.LinearGradientBrush(headerRectangle, theme.LeftHeaderColor, theme.RightHeaderColor, Drawing2D.LinearGradientMode.Horizontal)
        Dim pen As New Pen(theme.BorderColor, 1)

        Dim stringF As New StringFormat
        stringF.Alignment = StringAlignment.Near
        stringF.LineAlignment = StringAlignment.Center
        stringF.Trimming = StringTrimming.EllipsisCharacter
        stringF.FormatFlags = StringFormatFlags.NoWrap

        pen.Alignment = Drawing2D.PenAlignment.Inset

        Dim textRectangle As RectangleF

        'Area interna
        If mExpanded Then
            ' The initial empty path is disposed before each replacement so no path object is
            ' leaked.
            path.Dispose()
            path = Forma.RoundedRect(wholeRectangle, 5, 1, Angolo.All)
            Dim bodyBrush As New SolidBrush(theme.BodyColor)
            e.Graphics.FillPath(bodyBrush, path)
            bodyBrush.Dispose()
        End If

        'Intestazione
        path.Dispose()
        If mExpanded Then
            ' Expanded, only the top corners are rounded so the header meets the body; collapsed,
            ' the header alone is a fully rounded bar.
            path = Forma.RoundedRect(headerRectangle, 5, 1, Angolo.TopLeft Or Angolo.TopRight)
        Else
            path = Forma.RoundedRect(headerRectangle, 5, 1, Angolo.All)
        End If

        e.Graphics.FillPath(brush, path)

        If mExpanded Then
            path.Dispose()
            ' The border follows the whole shape when expanded and just the header path when
            ' collapsed.
            path = Forma.RoundedRect(wholeRectangle, 5, 1, Angolo.All)
        End If

        e.Graphics.DrawPath(pen, path)

        If Not mIcon Is Nothing Then
            Dim icon32 As New System.Drawing.Icon(mIcon, New Size(32, 32))
            e.Graphics.DrawIcon(icon32, New Rectangle(4, 8, 32, 32))
            icon32.Dispose()
            ' Text starts right of the icon. With Width 200 it spans x 40 to 176 here and x 8 to
            ' 176 without an icon, ending where the chevron begins at Width - 24.
            textRectangle = New RectangleF(40, 16, Me.Width - 64, 24)
        Else
            textRectangle = New RectangleF(8, 16, Me.Width - 32, 24)
        End If

        ' IIf evaluates all of its arguments, so all four chevron images are read; the outer
        ' choice picks up or down by expansion, the inner one the highlighted variant.
        e.Graphics.DrawImage(CType(IIf(mExpanded, IIf(mHighlighted, theme.ChevronUpHighlight, theme.ChevronUp), IIf(mHighlighted, theme.ChevronDownHighlight, theme.ChevronDown)), System.Drawing.Image), New Rectangle(Me.Width - 24, 19, 21, 21))

        Dim textBrush As New SolidBrush(CType(IIf(mHighlighted, theme.HeaderTextHighlightColor, theme.HeaderTextColor), Color))
        e.Graphics.DrawString(mstrHeaderText, theme.HeaderFont, textBrush, textRectangle, stringF)
        textBrush.Dispose()

        'Liberazione delle risorse
        theme = Nothing
        headerRectangle = Nothing
        textRectangle = Nothing
        wholeRectangle = Nothing

        path.Dispose()
        brush.Dispose()
        pen.Dispose()
        stringF.Dispose()
    End Sub

#Region " Gestione dell'evento mouse "

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim setInvalidate As Boolean = False

        ' The hot zone is rows 0 to 32, the same limit OnMouseDown uses for clicks.
        If e.Y <= 32 Then
            Cursor.Current = Cursors.Hand
            If Me.mHighlighted = False Then
                Me.mHighlighted = True
                setInvalidate = True
            End If
        Else
            Cursor.Current = Cursors.Default
            If Me.mHighlighted = True Then
                Me.mHighlighted = False
                setInvalidate = True
            End If
        End If

        ' If the highlight changed, repaint.
        If setInvalidate Then Invalidate()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clicks below the header zone do nothing.
        If e.Y > 32 Then Return

        ' Toggles the field directly rather than through Espandi; Refresh paints at once instead
        ' of queueing a repaint.
        mExpanded = Not mExpanded
        ChangeHeight()

        Me.Refresh()

    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        ' When leaving the control, turn highlighting off.
        If mHighlighted Then
            mHighlighted = False
            Invalidate()
        End If
    End Sub

#End Region

#Region " Gestione della dimensione e visibilita del controllo "

    Private Sub ChangeHeight()
        ' Change the control's height and save or restore the visibility of its controls
        If mExpanded = False Then
            ' The previous height is saved before forcing 40, the bottom of the header band (16 +
            ' 24).
            mintHeight = Me.Height
            Me.Height = 40

            'Nasconde tutti i controlli contenuti nella task
            HideChildControls()
        Else
            Me.Height = mintHeight

            'Mostra di nuovo tutti i controlli in modo che si trovino nella loro posizione esatta
            ShowChildControls()
        End If
    End Sub

    Public Sub Expand()
        If mExpanded = False Then
            mExpanded = True
            ChangeHeight()
        End If
    End Sub

    Public Sub Collapse()
        If mExpanded = True Then
            mExpanded = False
            ChangeHeight()
        End If
    End Sub

    Private Sub HideChildControls()

        ' The state is cleared first because Hashtable.Add throws when the control is already a key.
        mControlState.Clear()

        ' Espandi reads mExpanded, which is False whenever ChangeHeight calls this, so the loop
        ' runs; called while expanded it would leave the state empty.
        If Espandi Then Exit Sub

        Dim ctrl As Control

        'Nasconde tutti i controlli contenuti nella task box
        For Each ctrl In Me.Controls
            ' Captures each child's current visibility so ShowChildControls can restore controls
            ' that were already hidden.
            mControlState.Add(ctrl, ctrl.Visible)
            ctrl.Visible = False
        Next
    End Sub

    Private Sub ShowChildControls()

        Dim ctrl As Control

        'Mostra tutti i controlli contenuti nella task box
        For Each ctrl In Me.Controls
            ' Controls added while collapsed have no entry and are simply made visible.
            If mControlState.ContainsKey(ctrl) Then
                ctrl.Visible = CBool(mControlState.Item(ctrl))
            Else
                ctrl.Visible = True
            End If
        Next

    End Sub

#End Region

End Class

''' <summary>
''' Flags so corners combine with Or; All is 1 + 2 + 4 + 8 = 15.
''' </summary>
<Flags()> _
Friend Enum Angolo As Integer
    None = 0
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = 15
End Enum

''' <summary>
''' Lets other controls expose a Tema property the same way XpTaskBox does.
''' </summary>
Public Interface ITemi
    Property Tema() As TemiStile
End Interface

Public Enum TaskBoxStile As Integer
    Speciale = 0
    Generico = 1
End Enum

Public Enum TemiStile As Integer
    Standard = 0
    Domestico = 1
    Metallico = 2
    Sobrio = 3
End Enum
