Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewuctGrid
    Inherits WelroDex.uctGrid

    ''' <summary>
    ''' Only read in OnLoad, so it must be set before the control loads.
    ''' </summary>
    Public OverRideNewLookColors As Boolean

    'NOTE: Font handling is done differently - for 2 reasons.
    'Firstly, we need to make the "CONTROL" aka the entire grid have the "size 9" font that is used to set control widths.
    'Secondly, we need to not mess up the inner fonts as per what core uctGrid does - and NOT muck them up here.
    Private mFontForDisplay As Font
    ''' <summary>
    ''' This is the only setter on this type that changes the control font.
    ''' </summary>
    Public Property FontForDisplay() As Font
        Get
            Return mFontForDisplay
        End Get
        Set(ByVal value As Font)
            AppSettings.ControlHelpers.EnsureMontserratFont(value)
            mFontForDisplay = value
            MyBase.Font = mFontForDisplay
        End Set
    End Property

    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> <ComponentModel.Browsable(False)>
    Public Overloads Property Font As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            'swallow the designer-set font value placed in the designer.vb code, this catches it and swallows it.
            'prevents us from overwriting this.FontForDisplay.
        End Set
    End Property

    Public Sub UpdateBrandTheme()
        Me.BackColor = REBRAND_BG
        Me.ForeColor = REBRAND_FG
        mGrid.BackgroundColor = REBRAND_BG
        mGrid.ForeColor = REBRAND_FG
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        'Standardize these to 35 - makes the app look cleaner for ALL uctGrids. 
        usrColHeaderHeight = 35
        usrRowHeight = 35
        usrColWidthIsPercentage = True

        MyBase.OnLoad(e)
        ' In the designer the rebrand styling and border removal are skipped.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Dim extDataGridViewForColors As Windows.Forms.DataGridView = mGrid
        AppSettings.ControlHelpers.ApplyRebrandGridStyle(extDataGridViewForColors, Me.OverRideNewLookColors)
        Me.mGrid = extDataGridViewForColors

        Me.BorderStyle = BorderStyle.None

    End Sub

#Region "Colors - Default Colors"
    'I want to re-style the grid to make it display like the brand new grids in the screenpack. 

#End Region

    'Drawing Code from ProUI/OLD/uctGrid.vb
#Region "Move this GRid to the spiffy new Round Corners!!!"
    Private Sub DrawBorderAndRectangles(ByVal g As Graphics, ByVal HeaderBounds As Rectangle, ByVal GridBounds As Rectangle, ByRef BorderDrawn As Boolean)

        Dim curRowIdx As Integer
        Dim rowIdx As Integer
        Dim visColCount As Integer
        Dim rectT As Rectangle
        Dim lineY As Integer
        Dim lineX As Integer

        ' Without a parent nothing is drawn and BorderDrawn keeps its incoming value.
        If Me.Parent IsNot Nothing Then
            g.FillRectangle(New SolidBrush(CType(Me.Parent, Control).BackColor), HeaderBounds)
        Else
            Exit Sub
        End If

        'Find the last visible row.
        curRowIdx = -1
        ' curRowIdx ends as the visible row count minus one, and -1 when no row is visible.
        For rowIdx = 0 To mGrid.Rows.Count - 1
            If mGrid.Rows(rowIdx).Visible = True Then
                curRowIdx += 1
            End If
        Next

        'Find the last visible column.
        visColCount = -1
        For i = 0 To Me.mGrid.Columns.Count - 1
            If Me.mGrid.Columns(i).Visible = True Then
                visColCount += 1
            End If
        Next

        'Draw the line below the last row.
        If curRowIdx <> -1 AndAlso visColCount <> -1 Then
            rectT = mGrid.GetRowDisplayRectangle(curRowIdx, True)
            lineY = rectT.Bottom

            rectT = mGrid.GetColumnDisplayRectangle(visColCount, True)
            lineX = rectT.Right - 1
            ' GetColumnDisplayRectangle returns an empty rectangle for a column not on screen, so
            ' Right - 1 gives -1; the row's right edge is used instead.
            If lineX = -1 Then
                rectT = mGrid.GetRowDisplayRectangle(curRowIdx, True)
                lineX = rectT.Right - 1
            End If

            g.DrawLine(New Pen(Color.FromArgb(155, 155, 155)), 0, lineY, lineX, lineY)
        End If

        'Draw border
        g.DrawRectangle(New Pen(System.Drawing.Color.FromArgb(155, 155, 155)), CInt(GridBounds.Left), GridBounds.Top, GridBounds.Width - 1, GridBounds.Height - 1)

        BorderDrawn = True

    End Sub

#End Region

End Class
End Namespace
