' Holds one roster entry as a set of loosely typed values, each paired with a flag recording
' whether it was ever assigned. Every setter and property setter raises the flag before storing,
' so assigning Nothing still counts as set, while every getter returns the stored value without
' checking the flag. Only the two date-text getters consult the flag: they format a set date with
' a pattern looked up from the string table and return an empty string otherwise. No value is
' validated or converted when it is assigned.
Namespace Roster2
    <Serializable()> _
    Friend Class RosterRecord

        ''' <summary>
        ''' Each field is a structure stored inline in the record, so the setters below update it in
        ''' place; copying a field into a local variable gives an independent copy, and changes to
        ''' that copy do not reach the record.
        ''' </summary>
        Public PrimarySite As TrackedValue
        Public SiteCodeSlot As TrackedValue
        Public DepartmentSlot As TrackedValue
        Public RosterDateSlot As TrackedValue
        Public ShiftStart As TrackedValue
        Public ShiftEnd As TrackedValue
        Public BreakStart As TrackedValue
        Public BreakEnd As TrackedValue
        Public Supervisor As TrackedValue
        Public Notes As TrackedValue
        Public Hours As TrackedValue
        Public Overtime As TrackedValue
        Public Rate As TrackedValue
        Public Location As TrackedValue
        Public Status As TrackedValue
        Public StartDate As TrackedValue
        Public EndDate As TrackedValue

        ''' <summary>
        ''' Returns Nothing both for a slot that was never assigned and for one explicitly set to
        ''' Nothing; callers that need to tell these apart must read IsSet on the field.
        ''' </summary>
        Public Function GetPrimarySite() As Object
            Return PrimarySite.Value
        End Function

        ''' <summary>
        ''' Marks the slot as set whatever the value is, so passing Nothing is recorded as an
        ''' explicit assignment rather than leaving the slot unset.
        ''' </summary>
        Public Sub SetPrimarySite(ByVal value As Object)
            PrimarySite.IsSet = True
            PrimarySite.Value = value
        End Sub

        ''' <summary>
        ''' Follows the same pattern as the Get and Set method pairs, but exposes its own slot field
        ''' as a property.
        ''' </summary>
        Public Property SiteCode() As Object
            Get
                Return Me.SiteCodeSlot.Value
            End Get
            Set(ByVal value As Object)
                Me.SiteCodeSlot.IsSet = True
                Me.SiteCodeSlot.Value = value
            End Set
        End Property

        Public Property Department() As Object
            Get
                Return Me.DepartmentSlot.Value
            End Get
            Set(ByVal value As Object)
                Me.DepartmentSlot.IsSet = True
                Me.DepartmentSlot.Value = value
            End Set
        End Property

        Public Property RosterDate() As Object
            Get
                Return Me.RosterDateSlot.Value
            End Get
            Set(ByVal value As Object)
                Me.RosterDateSlot.IsSet = True
                Me.RosterDateSlot.Value = value
            End Set
        End Property

        Public Function GetShiftStart() As Object
            Return ShiftStart.Value
        End Function

        Public Sub SetShiftStart(ByVal value As Object)
            ShiftStart.IsSet = True
            ShiftStart.Value = value
        End Sub

        Public Function GetShiftEnd() As Object
            Return ShiftEnd.Value
        End Function

        Public Sub SetShiftEnd(ByVal value As Object)
            ShiftEnd.IsSet = True
            ShiftEnd.Value = value
        End Sub

        Public Function GetBreakStart() As Object
            Return BreakStart.Value
        End Function

        Public Sub SetBreakStart(ByVal value As Object)
            BreakStart.IsSet = True
            BreakStart.Value = value
        End Sub

        Public Function GetBreakEnd() As Object
            Return BreakEnd.Value
        End Function

        Public Sub SetBreakEnd(ByVal value As Object)
            BreakEnd.IsSet = True
            BreakEnd.Value = value
        End Sub

        Public Function GetSupervisor() As Object
            Return Supervisor.Value
        End Function

        Public Sub SetSupervisor(ByVal value As Object)
            Supervisor.IsSet = True
            Supervisor.Value = value
        End Sub

        Public Function GetNotes() As Object
            Return Notes.Value
        End Function

        Public Sub SetNotes(ByVal value As Object)
            Notes.IsSet = True
            Notes.Value = value
        End Sub

        Public Function GetHours() As Object
            Return Hours.Value
        End Function

        Public Sub SetHours(ByVal value As Object)
            Hours.IsSet = True
            Hours.Value = value
        End Sub

        Public Function GetOvertime() As Object
            Return Overtime.Value
        End Function

        Public Sub SetOvertime(ByVal value As Object)
            Overtime.IsSet = True
            Overtime.Value = value
        End Sub

        Public Function GetRate() As Object
            Return Rate.Value
        End Function

        Public Sub SetRate(ByVal value As Object)
            Rate.IsSet = True
            Rate.Value = value
        End Sub

        Public Function GetLocation() As Object
            Return Location.Value
        End Function

        Public Sub SetLocation(ByVal value As Object)
            Location.IsSet = True
            Location.Value = value
        End Sub

        Public Function GetStatus() As Object
            Return Status.Value
        End Function

        Public Sub SetStatus(ByVal value As Object)
            Status.IsSet = True
            Status.Value = value
        End Sub

        Public Function GetStartDateText() As Object
            If StartDate.IsSet Then
                ' CDate throws if the stored value cannot be converted to a date, for example
                ' arbitrary text, so a set but unconvertible value fails here rather than in the
                ' setter; the pattern is read from string table entry 34360 on every call.
                Return Format(CDate(StartDate.Value), CStr(StringTable.StringTable.GetMessageText(34360)))
            End If
            ' An unset start date yields an empty string rather than a formatted default date.
            Return ""
        End Function

        Public Sub SetStartDate(ByVal value As Object)
            StartDate.IsSet = True
            StartDate.Value = value
        End Sub

        Public Function GetEndDateText() As Object
            If EndDate.IsSet Then
                ' Uses the same pattern entry as the start date, so both dates are rendered in the
                ' same way.
                Return Format(CDate(EndDate.Value), CStr(StringTable.StringTable.GetMessageText(34360)))
            End If
            Return ""
        End Function

        Public Sub SetEndDate(ByVal value As Object)
            EndDate.IsSet = True
            EndDate.Value = value
        End Sub

        ''' <summary>
        ''' A default instance has IsSet False and Value Nothing, which is the state of every slot
        ''' until its setter runs.
        ''' </summary>
        Public Structure TrackedValue
            Public IsSet As Boolean
            Public Value As Object
        End Structure

    End Class
End Namespace
