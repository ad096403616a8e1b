' Shared WinForms helpers that restyle the application's forms and controls. It provides a waiting
' overlay that freezes a screen capture of a form behind a waiting image, a custom title bar and
' rounded form outline, a hand cursor built from a bitmap, and Montserrat fonts loaded from
' embedded bytes. It also has routines that copy settings from stock list, grid and number
' controls onto their restyled replacements. Overlays coordinate through the module flag
' _overlayShown, and fonts and the cursor are created on first use and cached in module fields.
' The copy routines take the caller's variable ByRef and rebind it to the replacement after giving
' it the source's name.
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports System.Xml.Serialization
Imports WelroDex
Imports WelroDex.XmlData
Imports WelroDex.modEnums
Imports WelroDex.NewLook.Colours
Imports C1.Win.C1FlexGrid

Namespace AppSettings
Module ControlHelpers
#Region " new form stuff "
    ''' <summary>
    ''' One entry for PopulateListView: Text becomes the cell text and Tag is copied onto the item
    ''' or subitem. Checked sets the row check for the first column or, for later columns, may be
    ''' appended to the text as a 1 or 0 character.
    ''' </summary>
    Public Class ListItemData
        Public Text As String
        Public Tag As Object
        Public Checked As Boolean
        Public Sub New(ByVal sText As String, Optional ByVal objTag As Object = Nothing, Optional ByVal bChecked As Boolean = False)
            Text = sText
            Tag = objTag
            Checked = bChecked
        End Sub
    End Class

    ''' <summary>
    ''' Covers a form with a PictureBox that shows a still capture of its client area and a centred
    ''' waiting image until Dispose. Only one overlay is live at a time: the first instance sets the
    ''' module flag _overlayShown and its Dispose clears it. Instances made while the flag is set,
    ''' or with no form, are inert.
    ''' </summary>
    Public Class WaitingOverlay
        Implements IDisposable
        Private _form As Form
        Private _picture As PictureBox
        Private _isDisposed As Boolean
        Private _capturedImage As Image
        ''' <summary>
        ''' True for inert instances; their Dispose returns at once, so they never remove the live
        ''' overlay's picture or reset the shared flag.
        ''' </summary>
        Private _isNested As Boolean

        Public Sub New(ByVal frmToDim As Form)
            Dim frmWindow As Form

            ' The PictureBox is created before the early exits, so _picture is never Nothing, even
            ' on an inert instance.
            _picture = New PictureBox

            If frmToDim Is Nothing Then
                _isDisposed = True
                _isNested = True
                Exit Sub
            End If
            ' A second overlay made while one is shown marks itself disposed and nested, so
            ' ClearImage, ShowWaitingImage and Dispose all do nothing for it.
            If _overlayShown Then
                _isDisposed = True
                _isNested = True
                Exit Sub
            End If

            _overlayShown = True
            _form = frmToDim

            ' The picture goes on the form itself when the form is top-level or shown modally, and
            ' otherwise on its parent form.
            If _form.ParentForm Is Nothing OrElse _form.Modal Then
                frmWindow = _form
            Else
                frmWindow = _form.ParentForm
            End If

            ' The window is disabled during the capture and enabled again once the picture has
            ' been added and brought to the front.
            frmWindow.Enabled = False

            CaptureForm(frmWindow)

            _picture.BackgroundImageLayout = ImageLayout.Center
            _picture.BackgroundImage = _capturedImage

            ' A pure white form gets the standard waiting image, and any other back colour gets
            ' the dark one.
            If frmToDim.BackColor = Color.White Then
                _picture.Image = AppResources.ImageResources.Waiting_Rebrand
            Else
                _picture.Image = AppResources.ImageResources.Waiting_Rebrand_Dark
            End If

            _picture.SizeMode = PictureBoxSizeMode.CenterImage

            _picture.Visible = True
            ' The picture spans the window's outer width and height from the client origin, which
            ' can exceed the client area the capture came from; the centred background layout
            ' keeps the capture in the middle.
            _picture.SetBounds(0, 0, frmWindow.Width, frmWindow.Height)
            frmWindow.Controls.Add(_picture)
            _picture.BringToFront()

            frmWindow.Enabled = True
        End Sub

        ''' <summary>
        ''' Removes the waiting image but keeps the captured background, leaving a frozen copy of
        ''' the form on screen.
        ''' </summary>
        Public Sub ClearImage()
            If _isDisposed Then Exit Sub
            _picture.Image = Nothing
        End Sub

        ''' <summary>
        ''' Always restores the standard image, even on an overlay that started with the dark one.
        ''' </summary>
        Public Sub ShowWaitingImage()
            If _isDisposed Then Exit Sub
            _picture.Image = AppResources.ImageResources.Waiting_Rebrand
        End Sub

        ''' <summary>
        ''' Copies the form's client area from the screen into _capturedImage at the form's own
        ''' size. The factor dpi is the ratio of GetDeviceCaps index 117 to index 10 for the form's
        ''' window. When dpi is not 1, the screen is read at scaled coordinates and size and then
        ''' drawn back down. For example, at 1.5 a 400 by 300 client area at screen point (100, 50)
        ''' is read as 600 by 450 pixels from (150, 75), then drawn at 400 by 300 onto a 400 by 300
        ''' bitmap.
        ''' </summary>
        Private Sub CaptureForm(ByVal frm As Form)
            Dim rect As Rectangle
            Dim formWidth As Integer
            Dim formHeight As Integer
            Dim imgWidth As Integer
            Dim imgHeight As Integer
            Dim bmpCapture As Bitmap
            Dim pt As Point
            Dim dpi As Double

            ' A disposed form leaves _capturedImage Nothing, and the picture then has no
            ' background image.
            If frm.IsDisposed Then Exit Sub

            Using gr2 As Graphics = Graphics.FromHwnd(frm.Handle)
                Dim hdc As IntPtr = gr2.GetHdc()
                Dim dpiTest As Integer = GetDeviceCaps(hdc, 10)
                dpi = GetDeviceCaps(hdc, 117) / CDbl(dpiTest)
                gr2.ReleaseHdc(hdc)
            End Using

            rect = frm.ClientRectangle
            formWidth = rect.Width
            formHeight = rect.Height

            '' if the dpi is not 1 then capture at the scaled size and resize the image to right size
            If dpi <> 1 Then
                '' this width and height is for the dpi scaled width and height
                imgWidth = CInt(rect.Width * dpi)
                imgHeight = CInt(rect.Height * dpi)

                bmpCapture = New Bitmap(imgWidth, imgHeight)

                ' The client origin in screen coordinates is multiplied by the same dpi factor as
                ' the size.
                pt = frm.PointToScreen(New Point(rect.Left, rect.Top))
                pt.X = CInt(pt.X * dpi)
                pt.Y = CInt(pt.Y * dpi)

                Using gCapture As Graphics = Graphics.FromImage(bmpCapture)
                    gCapture.CopyFromScreen(pt, New Point(0, 0), New Size(imgWidth, imgHeight))
                End Using

                _capturedImage = New Bitmap(formWidth, formHeight)
                Using g As Graphics = Graphics.FromImage(_capturedImage)
                    Dim iWidth As Integer = CInt(bmpCapture.Width / dpi)
                    Dim iHeight As Integer = CInt(bmpCapture.Height / dpi)
                    ' The black fill shows only where rounding makes the scaled-down capture
                    ' smaller than the form, because the capture is centred using iPosW and iPosH.
                    g.FillRectangle(New SolidBrush(Color.Black), New RectangleF(0, 0, formWidth, formHeight))
                    Dim iPosW As Integer = CInt((formWidth - iWidth) / 2.0)
                    Dim iPosH As Integer = CInt((formHeight - iHeight) / 2.0)
                    g.DrawImage(bmpCapture, iPosW, iPosH, iWidth, iHeight)
                End Using

            Else
                _capturedImage = New Bitmap(formWidth, formHeight)
                Using gCaptured As Graphics = Graphics.FromImage(_capturedImage)
                    ' At a factor of 1, the client area is copied straight from its screen
                    ' position with no intermediate bitmap.
                    gCaptured.CopyFromScreen(frm.PointToScreen(New Point(rect.Left, rect.Top)), New Point(0, 0), New Size(formWidth, formHeight))
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Inert instances return first. With blnDisposing True, the live instance removes its
        ''' picture from _form's controls, frees the capture and the picture, and clears
        ''' _overlayShown so a later overlay can show. With blnDisposing False, only the disposed
        ''' flag is set and the shared flag stays set.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
            If _isNested Then Exit Sub

            If Not _isDisposed Then
                If blnDisposing Then
                    _form.Controls.Remove(_picture)

                    If _capturedImage IsNot Nothing Then _capturedImage.Dispose()
                    _picture.Dispose()

                    _overlayShown = False
                End If
            End If
            _isDisposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Cached Montserrat families, filled on first use by the properties in the font region.
    ''' </summary>
    Private _montserratBold As FontFamily
    Private _montserratRegular As FontFamily
    Private _montserratItalic As FontFamily
    ' The collections the cached families come from, kept so that those families stay usable.
    Private _montserratFonts As New List(Of Drawing.Text.PrivateFontCollection)
    Public CaptureInProgress As Boolean
    ''' <summary>
    ''' Shared by all WaitingOverlay instances: set by the one that shows, cleared by its
    ''' Dispose(True), and read through IsOverlayShown.
    ''' </summary>
    Private _overlayShown As Boolean

    ''' <summary>
    ''' Module-level gdi32 declaration, used by CaptureForm to read two device capabilities from a
    ''' window's device context.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")>
    Public Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Called by Montserrat only to find out whether gdi32 is present; its return value and the
    ''' font count it fills are not used.
    ''' </summary>
    Private Declare Function AddFontMemResourceEx Lib "gdi32" (ByVal pbFont As Byte(), ByVal cbFont As Integer, ByVal pdv As IntPtr, ByRef pcFonts As UInteger) As Integer

    Private Declare Function GetIconInfo Lib "user32.dll" (ByVal hIcon As IntPtr, ByRef piconinfo As IconInfo) As Boolean

    Private Declare Function CreateIconIndirect Lib "user32.dll" (ByRef icon As IconInfo) As IntPtr

    ''' <summary>
    ''' The field order follows the native icon information record that GetIconInfo fills and
    ''' CreateIconIndirect reads. IsIcon False makes the result a cursor that uses the hotspot
    ''' fields.
    ''' </summary>
    Private Structure IconInfo
        Public IsIcon As Boolean
        Public XHotspot As Integer
        Public YHotspot As Integer
        Public MaskBitmap As IntPtr
        Public ColorBitmap As IntPtr
    End Structure

    ''' <summary>
    ''' True from the live overlay's construction until its Dispose(True) runs.
    ''' </summary>
    Public ReadOnly Property IsOverlayShown As Boolean
        Get
            Return _overlayShown
        End Get
    End Property

#Region " formloads "
    ''' <summary>
    ''' Reflection handle to Control's non-public instance field named formState; GetField gives
    ''' Nothing if the running framework has no such field.
    ''' </summary>
    Private _formStateField As FieldInfo = GetType(Control).GetField("formState", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private _handCursor As Cursor
#End Region

#Region " chrome stuff "

    ''' <summary>
    ''' Adds a NewTitleBar docked to the top with the form's text, and grows the form by the bar's
    ''' height so the area below the bar keeps its previous room. The form's MaximizeBox,
    ''' MinimizeBox and ControlBox are read before the bar is set up and written back afterwards, so
    ''' they end as they started. The bar is resizable only for a Sizable border, and
    ''' SetControlBoxPositions runs last, once the bar is on the form.
    ''' </summary>
    Public Sub ReplaceTitleBar(ByVal frm As Form)
        Dim maxBox As Boolean
        Dim minBox As Boolean
        Dim ctrlBox As Boolean

        With frm
            .BackColor = Color.White

            Dim frmTitleBar As New NewTitleBar

            maxBox = .MaximizeBox
            minBox = .MinimizeBox
            ctrlBox = .ControlBox

            frmTitleBar.Name = "frmTitleBar"
            frmTitleBar.ControlBoxImageColor = Color.DarkGray
            frmTitleBar.Text = .Text

            ' Keeps the bar's caption in step with later changes to the form's text; the handler
            ' is never removed.
            AddHandler .TextChanged, Sub() frmTitleBar.Text = frm.Text

            frmTitleBar.Dock = DockStyle.Top
            frmTitleBar.SendToBack()

            .Height = .Height + frmTitleBar.Height

            frmTitleBar.RoundedCorners = True
            frmTitleBar.IconVisible = NewTitleBar.ICON_VISIBLE.No

            .MaximizeBox = maxBox
            .MinimizeBox = minBox
            .ControlBox = ctrlBox

            frmTitleBar.Resizable = .FormBorderStyle = FormBorderStyle.Sizable

            .Controls.Add(frmTitleBar)

            frmTitleBar.SetControlBoxPositions()
        End With
    End Sub

    ''' <summary>
    ''' Builds the hand cursor once, from the CursorHand bitmap at 32 by 32 with its hotspot at (6,
    ''' 0), and returns the cached cursor on later calls.
    ''' </summary>
    Public Function GetHandCursor() As Cursor
        If _handCursor Is Nothing Then
            Try
                _handCursor = BmpToCursor(AppResources.ImageResources.CursorHand, 32, 32, 6, 0)
            Catch ex As EntryPointNotFoundException
                ' No user32 under Mono to make a cursor from the bitmap: the system's hand cursor.
                _handCursor = Cursors.Hand
            End Try
        End If
        Return _handCursor
    End Function

    ''' <summary>
    ''' Turns a bitmap into a cursor. GetIconInfo splits the resized bitmap's icon handle into mask
    ''' and colour bitmaps. The hotspot is then set and the icon flag cleared, and
    ''' CreateIconIndirect builds a cursor handle from that record for the Cursor wrapper. Where
    ''' user32 is absent the call throws EntryPointNotFoundException, which GetHandCursor catches.
    ''' </summary>
    Private Function BmpToCursor(ByVal Bmap As Bitmap, ByVal ResizeX As Integer, ByVal ResizeY As Integer, ByVal XHotSpot As Integer, ByVal YHotSpot As Integer) As Cursor

        Dim handle As IntPtr = New Bitmap(Bmap, ResizeX, ResizeY).GetHicon()

        Dim tmp As New IconInfo

        GetIconInfo(handle, tmp)

        tmp.XHotspot = XHotSpot

        tmp.YHotspot = YHotSpot

        tmp.IsIcon = False

        handle = CreateIconIndirect(tmp)

        Return New Cursor(handle)

    End Function

    ''' <summary>
    ''' On each resize the form's region is reshaped with a corner radius of 16 and repainted. On
    ''' each paint a light grey rounded outline with the same radius is drawn. Calling this twice on
    ''' one form attaches both handlers twice.
    ''' </summary>
    Public Sub ApplyRoundedCorners(ByVal frm As Form)
        AddHandler frm.Paint, AddressOf RoundedForm_Paint
        AddHandler frm.Resize, AddressOf RoundedForm_Resize
    End Sub

    Private Sub RoundedForm_Resize(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As Form = CType(sender, Form)
        SetRoundedRegion(frm, 16)
        frm.Refresh()
    End Sub

    Private Sub RoundedForm_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        DrawRoundedRectangle(CType(sender, Form), e.Graphics, Color.LightGray, 16)
    End Sub

    ''' <summary>
    ''' Only the caller's variable is rebound to target, after target takes the source's name;
    ''' neither control is added to or removed from any container.
    ''' </summary>
    Public Sub ReplaceControl(ByRef source As Control, ByRef target As Control)
        target.Name = source.Name
        source = target
    End Sub
#End Region

#Region " font stuff "

    ''' <summary>
    ''' Swaps the font for a Montserrat one of the same size. Bold takes priority over italic, so a
    ''' bold italic font becomes plain Bold, and a font that is neither becomes Regular. Underline
    ''' and strikeout are not carried over. The new font replaces the caller's reference, and the
    ''' old font is not disposed here.
    ''' </summary>
    Public Sub EnsureMontserratFont(ByRef fnt As Font)
        If fnt.Bold Then
            fnt = New Font(Montserrat_Bold, fnt.Size, FontStyle.Bold)
            Exit Sub
        End If

        If Not fnt.Italic Then
            fnt = New Font(Montserrat_Regular, fnt.Size, FontStyle.Regular)
            Exit Sub
        End If
        fnt = New Font(Montserrat_Italic, fnt.Size, FontStyle.Italic)
    End Sub

    ''' <summary>
    ''' Each of these properties loads its family from embedded bytes on first read and caches it in
    ''' its module field.
    ''' </summary>
    Private ReadOnly Property Montserrat_Bold As FontFamily
        Get
            If _montserratBold Is Nothing Then
                _montserratBold = Montserrat(AppResources.ImageResources.Montserrat_Bold)
            End If
            Return _montserratBold
        End Get
    End Property

    Private ReadOnly Property Montserrat_Regular As FontFamily
        Get
            If _montserratRegular Is Nothing Then
                _montserratRegular = Montserrat(AppResources.ImageResources.Montserrat_Regular)
            End If
            Return _montserratRegular
        End Get
    End Property

    Private ReadOnly Property Montserrat_Italic As FontFamily
        Get
            If _montserratItalic Is Nothing Then
                _montserratItalic = Montserrat(AppResources.ImageResources.Montserrat_Italic)
            End If
            Return _montserratItalic
        End Get
    End Property

    ''' <summary>
    ''' Loads font bytes into a new PrivateFontCollection, which is kept in _montserratFonts, and
    ''' returns its first family. Every call makes a new collection, so the caching properties are
    ''' what keep this from running more than once per style.
    ''' </summary>
    Private Function Montserrat(ByVal fontData As Byte()) As FontFamily
        Dim family As FontFamily
        Dim fontCount As UInteger

        Dim pfc As New Drawing.Text.PrivateFontCollection
        _montserratFonts.Add(pfc)
        ' AddMemoryFont needs the data in unmanaged memory, hence the copy, which stays allocated
        ' for as long as the collection and its family are in use.
        Dim fontPtr As IntPtr = Marshal.AllocCoTaskMem(fontData.Length)
        Dim byName As Boolean = False
        Try
            AddFontMemResourceEx(fontData, fontData.Length, IntPtr.Zero, fontCount)
        Catch ex As EntryPointNotFoundException
            ' No gdi32 under Mono, where a private collection's family has no metrics: the
            ' family is taken by name (an installed Montserrat, else the default family).
            byName = True
        End Try
        ' The copy and AddMemoryFont run whichever way the gdi32 test went, so both paths load the
        ' font into the collection.
        Marshal.Copy(fontData, 0, fontPtr, fontData.Length)
        pfc.AddMemoryFont(fontPtr, fontData.Length)
        ' The collection holds only the font just added, so Families(0) is its family.
        family = pfc.Families(0)
        If byName Then family = New FontFamily(family.Name)

        Return family
    End Function

    ''' <summary>
    ''' Reads property item &amp;H5100 from img, overwrites its last four bytes with the bytes of
    ''' Integer.MaxValue, and writes the item back. It then returns img itself, changed in place. If
    ''' any step throws, for example because the image has no such property, it returns a copy made
    ''' from img before the change instead; that copy is created on every call.
    ''' </summary>
    Public Function FixImageOrientation(ByVal img As Image) As Image
        Dim result As Image
        Dim fallback As Image = New Bitmap(img)
        Try
            Dim target As Image = img
            Dim prop As Imaging.PropertyItem = target.GetPropertyItem(&H5100)
            Array.Copy(BitConverter.GetBytes(Integer.MaxValue), 0, prop.Value, prop.Value.Length - 4, 4)
            target.SetPropertyItem(prop)
            result = target
        Catch ex As Exception
            result = fallback
        End Try
        Return result
    End Function

#End Region

#Region " grid colours "

    ''' <summary>
    ''' Appends items to lvw and keeps any existing rows. With one column, each item becomes its own
    ''' row. With more columns, items fill the columns top to bottom: j2 is the item count divided
    ''' by the column count, rounded up, and row j holds items j, j + j2, j + 2*j2 and so on. For 7
    ''' items in 3 columns, i2 is 1 and j2 is 3, giving rows (0, 3, 6), (1, 4) and (2, 5). An empty
    ''' list adds nothing, and a list view with no columns makes the Mod throw.
    ''' </summary>
    Public Sub PopulateListView(ByRef lvw As NewListView, ByVal items As List(Of ListItemData))
        Dim i As Integer
        Dim j As Integer

        If items.Count > 0 Then

            If lvw.Columns.Count = 1 Then
                i = 0
                Do While i <= items.Count - 1
                    With lvw.Items.Add(items(i).Text)
                        .Tag = items(i).Tag
                        ' Only the first column's item sets the row's Checked state.
                        If items(i).Checked Then
                            .Checked = True
                        End If
                    End With
                    i += 1
                Loop
                Exit Sub
            End If

            Dim i2 As Integer = items.Count Mod lvw.Columns.Count
            Dim j2 As Integer = CInt((items.Count - i2) / lvw.Columns.Count + If(i2 > 0, 1, 0))

            j = 0
            Do While j <= j2 - 1
                With lvw.Items.Add(items(j).Text)
                    .Tag = items(j).Tag

                    If items(j).Checked Then
                        .Checked = True
                    End If

                    Dim iCol As Integer = 1
                    Do While iCol <= lvw.Columns.Count - 1
                        Dim ind As Integer = CInt(j + (j2 * iCol))
                        If ind < items.Count Then
                            Dim sTxt As String = items(ind).Text
                            ' Subitems have no Checked property, so when the list view asks for it
                            ' the state is appended to the text as 1 or 0.
                            If lvw.UseLastCharOfSubItemAsCheckboxStatus Then
                                sTxt &= If(items(ind).Checked, "1", "0")
                            End If
                            .SubItems.Add(sTxt).Tag = items(ind).Tag
                        End If
                        iCol += 1
                    Loop
                End With
                j += 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Moves the source's column headers into the replacement and rebinds the caller's variable to
    ''' it. The headers are taken out of the source, which is left without columns. Walking from the
    ''' last index and inserting each header at 0 keeps their order. With copyColumns False, only
    ''' header visibility, column sizing and the name are applied.
    ''' </summary>
    Public Sub CopyListViewSettings(ByRef source As ListView, ByRef target As NewListView, Optional copyColumns As Boolean = True)
        ' Headers are hidden exactly when the source was in List view.
        target.HideHeaders = source.View = View.List

        If copyColumns Then
            target.SuspendLayout()
            target.Columns.Clear()
            target.CheckBoxes = source.CheckBoxes

            For i As Integer = source.Columns.Count - 1 To 0 Step -1
                Dim col As ColumnHeader = source.Columns(i)
                source.Columns.Remove(col)
                target.Columns.Insert(0, col)
            Next

            target.ResumeLayout()
        End If

        target.AutoSizeCols()
        target.Name = source.Name
        source = target
    End Sub

    ''' <summary>
    ''' Unlike the list view copy, columns are cloned, so the source keeps its own; rows are not
    ''' copied.
    ''' </summary>
    Public Sub CopyDataGridViewSettings(ByRef source As DataGridView, ByRef target As NewDataGridView, Optional copySettings As Boolean = True)
        If copySettings Then
            target.SuspendLayout()
            target.Columns.Clear()
            target.MultiSelect = source.MultiSelect
            target.AllowUserToAddRows = source.AllowUserToAddRows
            target.AllowUserToDeleteRows = source.AllowUserToDeleteRows
            target.AllowUserToOrderColumns = source.AllowUserToOrderColumns
            target.AllowUserToResizeColumns = source.AllowUserToResizeColumns
            target.AllowUserToResizeRows = source.AllowUserToResizeRows
            target.RowHeadersWidth = source.RowHeadersWidth
            target.ScrollBars = source.ScrollBars
            target.SelectionMode = source.SelectionMode

            For i As Integer = 0 To source.Columns.Count - 1
                target.Columns.Add(CType(source.Columns(i).Clone(), DataGridViewColumn))
            Next

            target.ResumeLayout()
        End If

        target.Name = source.Name
        source = target
    End Sub

    ''' <summary>
    ''' Rebuilds each column on the replacement from its width, header text, type, read-only flag,
    ''' tag and combo list items, with back and fore colours fixed to white and black. Visible is
    ''' then copied onto the column just added. usrColWidthIsPercentage is assigned only after all
    ''' the columns exist.
    ''' </summary>
    Public Sub CopyUctGridSettings(ByRef source As uctGrid, ByRef target As NewuctGrid, Optional copySettings As Boolean = True)
        With target

            If copySettings Then
                .SuspendLayout()

                .usrColumns.Clear()

                .usrAllowColumnSort = source.usrAllowColumnSort
                .usrAllowMultiSelect = source.usrAllowMultiSelect
                .usrAllowRowDrag = source.usrAllowRowDrag
                .usrColHeaderHeight = source.usrColHeaderHeight
                .usrFrozenColumnCount = source.usrFrozenColumnCount
                .usrIncludeCommasInNumericValues = source.usrIncludeCommasInNumericValues
                .usrRowHeaderWidth = source.usrRowHeaderWidth
                .usrRowHeight = source.usrRowHeight
                .usrScrollBars = source.usrScrollBars
                .usrSelectionMode = source.usrSelectionMode

                Dim cols As Integer = source.usrColumns.Count - 1
                Dim col As uctGrid.columnInfo

                For j As Integer = 0 To cols
                    col = source.usrColumns(j)

                    .usrColumns.Add(col.Width, col.HeaderText, col.Type, col.ReadOnly, col.Tag, Color.White, Color.Black, col.ComboList.Items)
                    .usrColumns(.usrColumns.Count - 1).Visible = col.Visible

                    col = Nothing
                Next

                .usrColWidthIsPercentage = source.usrColWidthIsPercentage

                .ResumeLayout()
            End If

            .Name = source.Name
            source = target
        End With
    End Sub

    Public Sub CopyNumericUpDownSettings(ByRef source As NumericUpDown, ByRef target As NewNumericUpDown)
        target.Minimum = source.Minimum
        target.Maximum = source.Maximum
        target.DecimalPlaces = source.DecimalPlaces
        target.Name = source.Name
        source = target
    End Sub

    ''' <summary>
    ''' Copies only the row and column counts and their fixed and frozen counts; cell data, styles
    ''' and column settings stay with the source.
    ''' </summary>
    Public Sub CopyFlexGridSettings(ByRef source As C1FlexGrid, ByRef target As NewFlexGrid, Optional copySettings As Boolean = True)
        With target
            If copySettings Then
                .SuspendLayout()

                .Cols.Count = source.Cols.Count
                .Cols.Fixed = source.Cols.Fixed
                .Cols.Frozen = source.Cols.Frozen
                .Rows.Count = source.Rows.Count
                .Rows.Fixed = source.Rows.Fixed
                .Rows.Frozen = source.Rows.Frozen

                .ResumeLayout()
            End If

            .Name = source.Name
            source = target
        End With
    End Sub

    ''' <summary>
    ''' Restyles a C1FlexGrid with Redraw off until the end. The order of steps matters: Frozen and
    ''' EmptyArea take Normal's back colour before Normal is set to white, so they keep the grid's
    ''' earlier back colour.
    ''' </summary>
    Public Sub ApplyRebrandFlexGridStyle(ByRef grid As C1FlexGrid)
        With grid

            ' The grid font is first made 10 point bold, then EnsureMontserratFont turns it into
            ' Montserrat Bold; passing the Font property ByRef writes the new font back to the
            ' grid.
            .Font = New Font(.Font.FontFamily, 10, FontStyle.Bold)
            'set font
            EnsureMontserratFont(.Font)

            .Redraw = False

            .Rows.MinSize = 35

            .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

            .Styles.Fixed.Font = New Font(.Styles.Normal.Font, FontStyle.Bold)
            .Styles.Fixed.BackColor = GRID_TITLE_BG
            .Styles.Fixed.Border.Color = WelroDex.NewLook.Colours.modNewLookColours.GRID_LINE_COLUMN_HEADER

            .Styles.Frozen.BackColor = .Styles.Normal.BackColor
            .Styles.Frozen.Font = .Font

            .Tree.LineStyle = Drawing2D.DashStyle.Solid
            .Tree.LineColor = Color.Empty

            .Styles.EmptyArea.BackColor = .Styles.Normal.BackColor
            .Styles.EmptyArea.Border.Width = 0

            .Styles.Normal.BackColor = Color.White
            .Styles.Normal.Border.Color = WelroDex.NewLook.Colours.modNewLookColours.GRID_LINE
            .Styles.Normal.Border.Width = 1
            .Styles.Normal.Border.Direction = BorderDirEnum.Vertical

            .Styles.Frozen.Border.Color = GRID_LINE
            .Styles.Frozen.Border.Width = 1
            .Styles.Frozen.Border.Direction = BorderDirEnum.Vertical

            .Styles.Alternate.BackColor = ALT_ROW
            .Styles.Alternate.Border.Color = WelroDex.NewLook.Colours.modNewLookColours.GRID_LINE_ALT_ROW
            .Styles.Alternate.Border.Width = 1
            .Styles.Alternate.Border.Direction = BorderDirEnum.Vertical

            .AutoSizeCols()
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' Restyles a DataGridView and attaches the paint and edit handlers below. Both handlers are
    ''' removed first, so repeated calls leave at most one of each attached, and with skipHandlers
    ''' True they end up detached. Colours come from the rebrand palette when
    ''' modRebrand.ENABLE_REBRAND is set, and otherwise from fixed light colours. Adding, deleting
    ''' and resizing rows by the user are switched off.
    ''' </summary>
    Public Sub ApplyRebrandGridStyle(ByRef a As DataGridView, Optional skipHandlers As Boolean = False)

        Dim dgv As DataGridView

        Const headerSize As Integer = 35

        RemoveHandler a.CellPainting, AddressOf Grid_CellPainting
        RemoveHandler a.CellBeginEdit, AddressOf Grid_CellBeginEdit

        If Not skipHandlers Then
            AddHandler a.CellPainting, AddressOf Grid_CellPainting
            AddHandler a.CellBeginEdit, AddressOf Grid_CellBeginEdit
        End If

        dgv = a

        Dim hdrStyle As DataGridViewCellStyle = New DataGridViewCellStyle

        Dim bc As DataGridViewCellStyle

        With dgv
            .RowTemplate.MinimumHeight = headerSize
            .ColumnHeadersHeight = headerSize

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False

            bc = New DataGridViewCellStyle()
            If modRebrand.ENABLE_REBRAND Then
                bc.BackColor = REBRAND_ALT_ROW
                bc.ForeColor = REBRAND_FG
            Else
                bc.BackColor = Color.FromArgb(247, 249, 251)
                bc.ForeColor = Color.Black
            End If
            .AlternatingRowsDefaultCellStyle = bc

            If modRebrand.ENABLE_REBRAND Then
                .DefaultCellStyle.BackColor = REBRAND_BG
                .DefaultCellStyle.ForeColor = REBRAND_FG
                .RowsDefaultCellStyle.BackColor = REBRAND_BG
                .RowsDefaultCellStyle.ForeColor = REBRAND_FG
                .RowHeadersDefaultCellStyle.BackColor = REBRAND_BG
                .RowHeadersDefaultCellStyle.ForeColor = REBRAND_FG
            Else
                .DefaultCellStyle.BackColor = Color.White
                .DefaultCellStyle.ForeColor = Color.Black
                .RowsDefaultCellStyle.BackColor = Color.White
                .RowsDefaultCellStyle.ForeColor = Color.Black
                .RowHeadersDefaultCellStyle.BackColor = Color.White
                .RowHeadersDefaultCellStyle.ForeColor = Color.Black
            End If

            ' Selection colours are the same in both palettes.
            .DefaultCellStyle.SelectionBackColor = SELECTED_ROW
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .RowsDefaultCellStyle.SelectionBackColor = SELECTED_ROW
            .RowsDefaultCellStyle.SelectionForeColor = Color.Black

            If modRebrand.ENABLE_REBRAND Then
                .BackgroundColor = REBRAND_BG
            Else
                .BackgroundColor = Color.White
            End If

            .BorderStyle = BorderStyle.None

            .CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical

            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single

            With hdrStyle
                .Alignment = DataGridViewContentAlignment.MiddleCenter
                If modRebrand.ENABLE_REBRAND Then
                    .BackColor = REBRAND_BG
                    .ForeColor = REBRAND_FG
                Else
                    .BackColor = Color.FromArgb(231, 231, 231)
                    .ForeColor = SystemColors.WindowText
                End If
                .SelectionBackColor = SystemColors.Highlight
                .SelectionForeColor = SystemColors.HighlightText
                .WrapMode = DataGridViewTriState.True
            End With

            For ctn As Integer = 0 To .ColumnCount - 1
                .Columns(ctn).HeaderCell.Style = hdrStyle
            Next

            ' Cells enter edit mode as soon as they become current, which also raises
            ' CellBeginEdit and so runs Grid_CellBeginEdit.
            .EditMode = DataGridViewEditMode.EditOnEnter
            .ColumnHeadersDefaultCellStyle = hdrStyle
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            'to remove the background color = white on the header panel bar
            .EnableHeadersVisualStyles = False

            ' The grid line colour for dark mode needs both the rebrand switch and the dark mode
            ' setting; otherwise a fixed mid grey is used.
            If modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode Then
                .GridColor = REBRAND_LIGHT_GREY
            Else
                .GridColor = Color.FromArgb(155, 155, 155)
            End If

            .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
            .RowHeadersVisible = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            .ShowCellErrors = False
            .ShowCellToolTips = False
            .ShowEditingIcon = False
            .ShowRowErrors = False
        End With

        dgv = Nothing
    End Sub

    ''' <summary>
    ''' Sender is late bound. Gives the current row its own white background and black text, which
    ''' stays on the row after the edit ends.
    ''' </summary>
    Private Sub Grid_CellBeginEdit(ByVal Sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        Sender.CurrentRow.DefaultCellStyle.BackColor = Color.White
        Sender.CurrentRow.DefaultCellStyle.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Sets each data cell's colours just before the grid paints it, and leaves header cells (row
    ''' index -1) alone. Odd rows take the alternate colours, even rows the base ones, and read-only
    ''' cells get grey. Outside rebrand dark mode, read-only cells change only their back colour. In
    ''' rebrand mode, a cell whose back colour is already Orange keeps it. For example, read-only
    ''' row 3 with rebrand and dark mode on paints white text on ARGB (255, 95, 95, 95).
    ''' </summary>
    Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        Dim hcolor As Color
        Dim altColor As Color

        If e.RowIndex <> -1 Then
            If (e.RowIndex Mod 2) <> 0 Then
                If (e.State And DataGridViewElementStates.ReadOnly) = DataGridViewElementStates.ReadOnly Then
                    If modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode Then
                        e.CellStyle.BackColor = Color.FromArgb(255, 95, 95, 95)
                        e.CellStyle.ForeColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(203, 203, 203)     'alt row, locked
                    End If
                Else
                    If modRebrand.ENABLE_REBRAND Then
                        altColor = e.CellStyle.BackColor
                        e.CellStyle.BackColor = If(altColor = Color.Orange, altColor, ALT_ROW)
                        e.CellStyle.ForeColor = REBRAND_FG
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(247, 249, 251)
                        e.CellStyle.ForeColor = Color.Black
                    End If
                End If
            Else
                If (e.State And DataGridViewElementStates.ReadOnly) = DataGridViewElementStates.ReadOnly Then
                    'locked
                    If modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode Then
                        e.CellStyle.BackColor = Color.FromArgb(255, 105, 105, 105)
                        e.CellStyle.ForeColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.LightGray
                    End If
                Else
                    If modRebrand.ENABLE_REBRAND Then
                        hcolor = e.CellStyle.BackColor
                        e.CellStyle.BackColor = If(hcolor = Color.Orange, hcolor, REBRAND_BG)
                        e.CellStyle.ForeColor = REBRAND_FG
                    Else
                        e.CellStyle.BackColor = Color.White
                        e.CellStyle.ForeColor = Color.Black
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Module
End Namespace
