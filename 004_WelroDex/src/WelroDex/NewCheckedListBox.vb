' Draws a checked list box entirely by owner drawing: each row gets a background, thin grid lines,
' a check-box image and its item text. The constructor forces fixed owner drawing and
' check-on-click, and shadowing properties keep both fixed and hidden from the designer. The Font
' property keeps two fonts in step: the stored one draws text in OnDrawItem, while a larger copy
' goes to the base control.
Imports System.ComponentModel
Imports AppResources
Imports AppSettings
Imports ColorImaging
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewCheckedListBox

    Private _font As System.Drawing.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Me.DoubleBuffered = True
        MyBase.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        MyBase.CheckOnClick = True
    End Sub

    Public Overloads Property Font As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            ControlHelpers.EnsureMontserratFont(Value)
            _font = Value
            ' The base font gets 8 extra points, so 8.25 becomes 16.25; drawn text still uses the
            ' stored font.
            MyBase.Font = New System.Drawing.Font(_font.FontFamily.Name, _font.Size + 8, _font.Style)

            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base property so callers and the designer always read owner-drawn fixed; the
    ''' constructor sets the real base value.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overloads ReadOnly Property DrawMode As DrawMode
        Get
            Return System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Get
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overloads ReadOnly Property CheckOnClick As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim fColorBand As Boolean

        Dim iLineHeight As Integer
        Dim iImageRightSize As Integer
        Dim iImageLeftPos As Integer
        Dim iImageWidth As Integer
        Dim iTextLeftPos As Integer
        Dim pBorder As Pen
        Dim sfMain As StringFormat
        Dim imgImage As Image
        Dim sText As String

        Dim lineHeight As SizeF
        ' Height of one text line in the drawing font, used to centre the text rectangle
        ' vertically.
        lineHeight = e.Graphics.MeasureString("O", _font)
        iLineHeight = CInt(lineHeight.Height)

        ' Odd rows are banded; index -1 gives -1 Mod 2 = -1, so it is not banded.
        fColorBand = (e.Index Mod 2) = 1

        If fColorBand Then
            pBorder = New Pen(modNewLookColours.GRID_LINE_ALT_ROW)
        Else
            pBorder = New Pen(modNewLookColours.GRID_LINE)
        End If

        ' Focus wins over banding, so a focused odd row shows the selection colour.
        If (e.State And DrawItemState.Focus) <> 0 Then
            Using brFill As New SolidBrush(modNewLookColours.SELECTED_ROW)
                e.Graphics.FillRectangle(brFill, e.Bounds)
            End Using
        ElseIf fColorBand Then
            Using brFill As New SolidBrush(modNewLookColours.ALT_ROW)
                e.Graphics.FillRectangle(brFill, e.Bounds)
            End Using
        Else
            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
        End If

        Dim rtTempRect As Rectangle
        rtTempRect = e.Bounds

        ' Draw borders
        e.Graphics.DrawLine(pBorder, rtTempRect.Left, rtTempRect.Top, rtTempRect.Left, rtTempRect.Bottom)
        ' Right is exclusive, so the right border sits one pixel inside the row.
        e.Graphics.DrawLine(pBorder, rtTempRect.Right - 1, rtTempRect.Top, rtTempRect.Right - 1, rtTempRect.Bottom)
        ' Only the last item closes the grid with a bottom line.
        If e.Index = Me.Items.Count - 1 Then
            e.Graphics.DrawLine(pBorder, rtTempRect.Left, rtTempRect.Bottom - 1, rtTempRect.Right, rtTempRect.Bottom - 1)
        End If
        pBorder.Dispose()

        sfMain = New StringFormat

        If Me.CheckedIndices.Contains(e.Index) Then
            imgImage = ImageResources.Checked_Checkbox_Black
        Else
            imgImage = ImageResources.Unchecked_Checkbox_Black
        End If

        iImageLeftPos = 4
        iImageWidth = 20
        iImageRightSize = 2

        Dim rt As Rectangle = e.Bounds

        ' The 20-pixel image sits at x 4, centred vertically: a 30-pixel row at Y 60 puts it at Y
        ' 65.
        UiHelpers.DrawImageWithReplacedColor(e.Graphics, imgImage, New Rectangle(iImageLeftPos, CInt(rt.Y + (rt.Height - iImageWidth) / 2), iImageWidth, iImageWidth), Color.Black)

        sfMain.Alignment = StringAlignment.Near
        sfMain.LineAlignment = StringAlignment.Center

        ' Text starts after the image and gap: 4 + 20 + 2 = 26.
        iTextLeftPos = iImageLeftPos + iImageWidth + iImageRightSize

        sText = Me.Name

        ' An index past the item count leaves the control's name as text; -1 draws an empty
        ' string.
        If e.Index <> -1 Then
            If e.Index < Me.Items.Count Then
                sText = Me.Items(e.Index).ToString
            End If
        Else
            sText = ""
        End If

        rt = e.Bounds
        Dim rtTextRectangle As New Rectangle(New Point(iTextLeftPos, CInt(rt.Y + (rt.Height - iLineHeight) / 2)), New Size(e.Bounds.Size.Width, iLineHeight))

        e.Graphics.DrawString(sText, _font, Brushes.Black, rtTextRectangle, sfMain)
        sfMain.Dispose()

    End Sub

End Class
End Namespace
