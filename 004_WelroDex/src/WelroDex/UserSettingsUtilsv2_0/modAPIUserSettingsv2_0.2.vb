' Moves settings between the application's own classes and an ObsaTo.Core.UserSettings object. POS
' settings only go into UserSettings, while colour settings go in both directions.
' ConvertToclColoursForPrinting turns each keyed colour map of UserSettings.Colours into a list of
' named entries plus a Standard block, and ConvertFromclColours rebuilds the maps from those
' lists. A field added or renamed in one colour method therefore needs the matching change in the
' other. Both From methods write into the members of the UserSettings passed in rather than
' building a new object.
Imports BridaToAPI
Imports ObsaTo
Imports ObsaTo.Enumerations
Imports WelroDex.modXMLSerialization
Imports WelroDex.BridaToAPI_Locations
Imports WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0
Imports WelroDex.ExportSystem

Namespace WelroDex.UserSettingsUtilsv2_0

    Partial Public Module modAPIUserSettingsv2_0

#Region "POS"
        ''' <summary>
        ''' Copies the POS interface configuration field by field into IntoUserSettings.POS,
        ''' overwriting server, store, type, credentials and default department, then adding the
        ''' department-to-unit lists.
        ''' </summary>
        Public Sub ConvertFromclGlobalPOSSettings(ByRef IntoUserSettings As ObsaTo.Core.UserSettings, ByVal GlobalPOSSettings As clGlobalSettings)
            With IntoUserSettings.POS
                ' The Set flags record whether each value is in use. The server is switched by
                ' UsingPOSInterface and the store ID by UsingAPI, while the values themselves are
                ' copied whatever the flags are.
                .Server.Set = GlobalPOSSettings.UsingPOSInterface
                .Server.Value = GlobalPOSSettings.POSInterfaceSettings.ServerName
                .StoreCode = GlobalPOSSettings.POSInterfaceSettings.StoreCode
                .StoreID.Set = GlobalPOSSettings.POSInterfaceSettings.UsingAPI
                .StoreID.Value = GlobalPOSSettings.POSInterfaceSettings.storeID
                .Type = GlobalPOSSettings.POSInterfaceSettings.PosInterfaceType

                .Username = GlobalPOSSettings.POSInterfaceSettings.Credentials.Username
                ' The password is read through a CType to
                ' POSSalesSettings.clPOSInterfaceCredentials, so Credentials must hold that type
                ' or the cast throws before any department mapping is copied.
                .Password = CType(GlobalPOSSettings.POSInterfaceSettings.Credentials, POSSalesSettings.clPOSInterfaceCredentials).Password

                .DefDept = GlobalPOSSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC
                ' Walks the mapping by index over its keys; an empty mapping runs no passes.
                ' DeptUnits is not cleared first, so entries already there under keys absent from
                ' the source are left as they were.
                For i As Long = 0 To GlobalPOSSettings.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC.Count - 1
                    Dim DeptKey As String = GlobalPOSSettings.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC.Keys(i)
                    Dim V As List(Of String) = GlobalPOSSettings.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC(DeptKey)
                    .DeptUnits(DeptKey) = V
                Next

            End With
        End Sub

#End Region

#Region "Colours"
        ''' <summary>
        ''' Builds a fresh clColours from UserSettings.Colours without changing the source. Each
        ''' keyed map becomes a list whose entries follow the map's key order.
        ''' </summary>
        Public Function ConvertToclColoursForPrinting(ByVal UserSettings As ObsaTo.Core.UserSettings) As clColours
            Dim V As New clColours
            With UserSettings.Colours
                V.Pastellise = .Pastellise

                Dim D As clColours.clDeptColour
                ' For each department key, one clDeptColour is made: the key becomes
                ' DepartmentName, BG becomes FillColour and FG becomes TextColour. For example, a
                ' map with two departments yields two list entries.
                For i As Integer = 0 To .Dept.Count - 1
                    Dim DeptKey As String = .Dept.Keys(i)
                    D = New clColours.clDeptColour
                    D.DepartmentName = DeptKey
                    D.FillColour = .Dept(DeptKey).BG
                    D.TextColour = .Dept(DeptKey).FG
                    V.DepartmentColours.Add(D)
                Next

                Dim O As clColours.clOTColour
                ' Overtime colours hold a single colour per key, not a BG/FG pair, so each entry
                ' carries just the key and that one value.
                For i As Integer = 0 To .OTCol.Count - 1
                    Dim OTkey As String = .OTCol.Keys(i)
                    O = New clColours.clOTColour
                    O.OTCol = OTkey
                    O.Colour = .OTCol(OTkey)
                    V.OTColours.Add(O)
                Next

                Dim PG As clColours.clGroupColour
                For i As Integer = 0 To .PayGroupCol.Count - 1
                    Dim PayG As String = .PayGroupCol.Keys(i)
                    PG = New clColours.clGroupColour
                    PG.PayGroupColName = PayG
                    PG.FillColour = .PayGroupCol(PayG).BG
                    PG.TextColour = .PayGroupCol(PayG).FG
                    V.PayGroupColColours.Add(PG)
                Next

                Dim Q As clColours.clQualificationColour
                For i As Integer = 0 To .Qual.Count - 1
                    Dim Qual As String = .Qual.Keys(i)
                    Q = New clColours.clQualificationColour
                    Q.QualificationName = Qual
                    Q.FillColour = .Qual(Qual).BG
                    Q.TextColour = .Qual(Qual).FG
                    V.QualificationColours.Add(Q)
                Next

                Dim R As clColours.clRoleColour
                For i As Integer = 0 To .Role.Count - 1
                    Dim Role As String = .Role.Keys(i)
                    R = New clColours.clRoleColour
                    R.RoleName = Role
                    R.FillColour = .Role(Role).BG
                    R.TextColour = .Role(Role).FG
                    V.RoleColours.Add(R)
                Next

                'standard
                V.Standard.AlternateRowBackColour = .AltRowBG
                ' The Standard block maps fixed fields one to one, and ConvertFromclColours writes
                ' the same pairs back in reverse.
                V.Standard.ErrorShiftFillColour = .Err.BG
                V.Standard.ErrorShiftTextColour = .Err.FG
                V.Standard.StandardShiftFillColour = .Standard.BG
                V.Standard.StandardShiftTextColour = .Standard.FG

                V.Standard.ReportGenPrintTotalBackColor = .RepGenPrint.BG
                V.Standard.ReportGenPrintTotalTextColor = .RepGenPrint.FG

                V.Standard.ReportGenViewTotalBackColor = .RepGenView.BG
                V.Standard.ReportGenViewTotalTextColor = .RepGenView.FG

                V.Standard.ClockInLineColor = .ClockIn
                V.Standard.ClockOutLineColor = .ClockOut
                V.Standard.ManualClockLineColor = .ClockManual

                V.Standard.NewLookAltBackColor = .RosterAltRow
            End With
            Return V
        End Function

        ''' <summary>
        ''' Rebuilds IntoUserSettings.Colours from a clColours, reversing
        ''' ConvertToclColoursForPrinting.
        ''' </summary>
        Public Sub ConvertFromclColours(ByRef IntoUserSettings As ObsaTo.Core.UserSettings, ByVal Colours As clColours)
            With IntoUserSettings.Colours
                ' Dept and OTCol are emptied before refilling, so names missing from the lists
                ' disappear. A name repeated in a list is written to the same key again.
                .Dept.Clear()
                For i As Integer = 0 To Colours.DepartmentColours.Count - 1
                    ' The Colour constructor is given the text colour first and the fill colour
                    ' second.
                    .Dept(Colours.DepartmentColours(i).DepartmentName) = New ObsaTo.Core.Colour(Colours.DepartmentColours(i).TextColour, Colours.DepartmentColours(i).FillColour)
                Next

                .OTCol.Clear()
                For i As Integer = 0 To Colours.OTColours.Count - 1
                    .OTCol(Colours.OTColours(i).OTCol) = Colours.OTColours(i).Colour
                Next

                ' PayGroupCol, Qual and Role are not cleared here, so keys already present but
                ' absent from the incoming lists keep their old colours.
                For i As Integer = 0 To Colours.PayGroupColColours.Count - 1
                    .PayGroupCol(Colours.PayGroupColColours(i).PayGroupColName) = New ObsaTo.Core.Colour(Colours.PayGroupColColours(i).TextColour, Colours.PayGroupColColours(i).FillColour)
                Next

                For i As Integer = 0 To Colours.QualificationColours.Count - 1
                    .Qual(Colours.QualificationColours(i).QualificationName) = New ObsaTo.Core.Colour(Colours.QualificationColours(i).TextColour, Colours.QualificationColours(i).FillColour)
                Next

                For i As Integer = 0 To Colours.RoleColours.Count - 1
                    .Role(Colours.RoleColours(i).RoleName) = New ObsaTo.Core.Colour(Colours.RoleColours(i).TextColour, Colours.RoleColours(i).FillColour)
                Next

                'standard
                .AltRowBG = Colours.Standard.AlternateRowBackColour
                .Err.BG = Colours.Standard.ErrorShiftFillColour
                .Err.FG = Colours.Standard.ErrorShiftTextColour
                .Standard.BG = Colours.Standard.StandardShiftFillColour
                .Standard.FG = Colours.Standard.StandardShiftTextColour
                .RepGenPrint.BG = Colours.Standard.ReportGenPrintTotalBackColor
                .RepGenPrint.FG = Colours.Standard.ReportGenPrintTotalTextColor
                .RepGenView.BG = Colours.Standard.ReportGenViewTotalBackColor
                .RepGenView.FG = Colours.Standard.ReportGenViewTotalTextColor
                .ClockIn = Colours.Standard.ClockInLineColor
                .ClockOut = Colours.Standard.ClockOutLineColor
                .ClockManual = Colours.Standard.ManualClockLineColor
                .RosterAltRow = Colours.Standard.NewLookAltBackColor

                ' Pastellise is copied after all the colour maps and the Standard fields.
                .Pastellise = Colours.Pastellise

            End With

        End Sub
#End Region

    End Module
End Namespace
