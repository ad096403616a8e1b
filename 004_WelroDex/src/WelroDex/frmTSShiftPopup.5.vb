' Builds the column layout of the popup's four grids and turns stored clock positions into street
' addresses. InitGrids clears each grid and adds named columns that depend on which grid it is and
' on the department, role, mobile-location and OPTALLOW settings, so callers find columns by name
' rather than by position. GetStreetAddress scales a stored position back to degrees and passes it
' to the geocode service's cached address lookup.
Imports System.ServiceModel

Imports C1.Win.C1FlexGrid

Imports SolriNia
Imports ClockOn.Rules

Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits Form

    Public Sub InitGrids()
        Dim flexGrid As NewFlexGrid()
        flexGrid = {grdPaid, grdRoster, grdClock, grdLogBook}

        Dim flex As NewFlexGrid
        Dim GPSFormat As String
        Dim GPSStyle As CellStyle

        GPSFormat = StringResources2.StringTable.GetMessageText(814510)

        ' Each pass resets one grid to no columns and one row, so calling InitGrids again rebuilds
        ' the layout instead of adding duplicate columns.
        For c As Integer = 0 To flexGrid.Length - 1
            flex = flexGrid(c)

            flex.Cols.Count = 0
            flex.Cols.Fixed = 0
            flex.Rows.Count = 1
            flex.AllowEditing = False
            flex.Styles.Normal.WordWrap = True
            flex.Styles.Normal.TextAlign = TextAlignEnum.GeneralTop

            ' The named style is set to wrap and top-align like the Normal style, so cells given
            ' this style lay out the same way as the rest of the grid.
            GPSStyle = flex.Styles.Add(GPSFormat)
            Try
                GPSStyle.WordWrap = True
                GPSStyle.TextAlign = TextAlignEnum.GeneralTop
            Catch
            End Try

            ' grdClock gets a time and an in/out column, while grdPaid and grdRoster get start and
            ' end times; grdLogBook matches neither branch and is left with no columns.
            If flexGrid(c) Is grdClock Then
                With flex.Cols.Add
                    .Name = colNames.Clock_TIME
                    .Caption = colNames.Clock_TIME
                    .Format = StringResources2.StringTable.GetMessageText(814522)
                End With

                With flex.Cols.Add
                    .Name = colNames.Clock_IN
                    .Caption = colNames.Clock_IN
                End With

                ' On the clock grid the department column also needs the department prompt to be
                ' enabled, whereas the paid and roster grids need only departments to be in use.
                If _comodFiles.Depts.Use AndAlso ClockOnHelpers.IsDeptPromptEnabled() Then
                    With flex.Cols.Add
                        .Name = colNames.DEPT
                        .Caption = colNames.DEPT
                    End With
                End If

                If ClockOnHelpers.IsRolePromptEnabled() Then
                    With flex.Cols.Add
                        .Name = colNames.ROLE
                        .Caption = colNames.ROLE
                    End With
                End If

                If ShowMobileLocation Then
                    With flex.Cols.Add
                        .Name = colNames.Clock_MobileLoc
                        .Caption = .Name
                    End With
                End If

                ' OPTALLOW is always added and only its visibility varies, so a lookup by its name
                ' works even while it is hidden.
                With flex.Cols.Add
                    .Name = colNames.OPTALLOW
                    .Caption = colNames.OPTALLOW
                    .Visible = OptAllowVisible
                End With

            ElseIf flexGrid(c) IsNot grdLogBook Then
                With flex.Cols.Add
                    .Name = colNames.START_TIME
                    .Caption = colNames.START_TIME
                    .Format = StringResources2.StringTable.GetMessageText(63456)
                End With
                With flex.Cols.Add
                    .Name = colNames.END_TIME
                    .Caption = colNames.END_TIME
                    .Format = StringResources2.StringTable.GetMessageText(63456)
                End With

                If _comodFiles.Depts.Use Then
                    With flex.Cols.Add
                        .Name = colNames.DEPT
                        .Caption = colNames.DEPT
                    End With
                End If

                ' Paid and roster grids always get a role column, unlike the clock grid, which
                ' adds one only when the role prompt is enabled.
                With flex.Cols.Add
                    .Name = colNames.ROLE
                    .Caption = colNames.ROLE
                End With

                With flex.Cols.Add
                    .Name = colNames.OPTALLOW
                    .Caption = colNames.OPTALLOW
                    .Visible = OptAllowVisible
                End With
            End If
        Next
    End Sub

    Private Sub HandleCloseClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Public Function GetStreetAddress(ByVal GPSxTimes100000 As Single, ByVal GPSyTimes100000 As Single) As String
        GetStreetAddress = ""
        ' A position is looked up only when both values are nonzero; otherwise the empty result is
        ' returned without calling the service.
        If (GPSxTimes100000 <> 0) And (GPSyTimes100000 <> 0) Then
            Dim d As String = GOOGLEMAP_GetAddressV3(GPSxTimes100000, GPSyTimes100000)
            If d <> "" Then GetStreetAddress = d
        End If
    End Function

    ''' <summary>The clock marks of the paid strip, or Nothing when there is no paid strip.</summary>
    Private Shared Function GetClockMarkInfo(ByVal paidStrip As RosterStripAPIv2_0) As RosterStripAPIv2_0.ClockMark()
        If paidStrip Is Nothing Then Return Nothing
        Return paidStrip.ClockMarkInfo()
    End Function

    ''' <summary>
    ''' The street address at a clock position, given as the clock stores it (degrees times 100000),
    ''' through the address lookup's cache.
    ''' </summary>
    Private Shared Function GOOGLEMAP_GetAddressV3(ByVal GPSxTimes100000 As Single, ByVal GPSyTimes100000 As Single) As String
        ' The invariant culture keeps a dot as the decimal separator whatever the user's locale,
        ' so 1234567 becomes "12.34567".
        Dim latitude As String = (GPSxTimes100000 / 100000.0).ToString(Globalization.CultureInfo.InvariantCulture)
        Dim longitude As String = (GPSyTimes100000 / 100000.0).ToString(Globalization.CultureInfo.InvariantCulture)
        Return GeoAddressLookup.GeocodeService.GetCachedAddress(latitude, longitude)
    End Function
End Class
End Namespace
