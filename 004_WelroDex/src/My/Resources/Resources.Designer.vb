Namespace My.Resources

    '''<summary>
    '''  The program's own strings and images (My.Resources.X and My.Resources.Resources.X).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _for() As String
            Get
                Return ResourceManager.GetString("_for", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AccrualsNotSaved() As String
            Get
                Return ResourceManager.GetString("AccrualsNotSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AccrualsSaved() As String
            Get
                Return ResourceManager.GetString("AccrualsSaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ACTUAL_WAGES() As String
            Get
                Return ResourceManager.GetString("ACTUAL_WAGES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppName() As String
            Get
                Return ResourceManager.GetString("AppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property By_End_Date() As String
            Get
                Return ResourceManager.GetString("By_End_Date", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Choose_location_of_SMARTLY_csv() As String
            Get
                Return ResourceManager.GetString("Choose_location_of_SMARTLY_csv", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClickOKToConfirmClickCancelToCancel() As String
            Get
                Return ResourceManager.GetString("ClickOKToConfirmClickCancelToCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CSV_file() As String
            Get
                Return ResourceManager.GetString("CSV_file", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dash() As String
            Get
                Return ResourceManager.GetString("Dash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataDirectory() As String
            Get
                Return ResourceManager.GetString("DataDirectory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefaultFontNormal() As String
            Get
                Return ResourceManager.GetString("DefaultFontNormal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Export_Part_Period_in_SMARTLY() As String
            Get
                Return ResourceManager.GetString("Export_Part_Period_in_SMARTLY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Export_Whole_Period_in_SMARTLY() As String
            Get
                Return ResourceManager.GetString("Export_Whole_Period_in_SMARTLY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Filter_By_Tab_c_Selection() As String
            Get
                Return ResourceManager.GetString("Filter_By_Tab_c_Selection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderClock() As String
            Get
                Return ResourceManager.GetString("FolderClock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderGlobal() As String
            Get
                Return ResourceManager.GetString("FolderGlobal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderImport() As String
            Get
                Return ResourceManager.GetString("FolderImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderRoster() As String
            Get
                Return ResourceManager.GetString("FolderRoster", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderSplitter() As String
            Get
                Return ResourceManager.GetString("FolderSplitter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FolderTS() As String
            Get
                Return ResourceManager.GetString("FolderTS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Font() As String
            Get
                Return ResourceManager.GetString("Font", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FONT_NAME() As String
            Get
                Return ResourceManager.GetString("FONT_NAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmRGTimesheetNotes_LoadSteps__2() As String
            Get
                Return ResourceManager.GetString("frmRGTimesheetNotes_LoadSteps__2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmRGTimesheetNotes_ReportData_ForDate() As String
            Get
                Return ResourceManager.GetString("frmRGTimesheetNotes_ReportData_ForDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmRGTimesheetNotes_ReportData_Notes() As String
            Get
                Return ResourceManager.GetString("frmRGTimesheetNotes_ReportData_Notes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FullStop() As String
            Get
                Return ResourceManager.GetString("FullStop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property KPA_COLUMN_NAME() As String
            Get
                Return ResourceManager.GetString("KPA_COLUMN_NAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Location_Date_Format2() As String
            Get
                Return ResourceManager.GetString("Location_Date_Format2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg_NewLook_Reminder() As String
            Get
                Return ResourceManager.GetString("Msg_NewLook_Reminder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewLineButton() As String
            Get
                Return ResourceManager.GetString("NewLineButton", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoClockTimesDay() As String
            Get
                Return ResourceManager.GetString("NoClockTimesDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Payroll_Code() As String
            Get
                Return ResourceManager.GetString("Payroll_Code", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlusSign() As String
            Get
                Return ResourceManager.GetString("PlusSign", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgressReportHeading() As String
            Get
                Return ResourceManager.GetString("ProgressReportHeading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PROJECTED_WAGES() As String
            Get
                Return ResourceManager.GetString("PROJECTED_WAGES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReportDef_Average_Hourly_Staff_Costs_Range_Report_tt() As String
            Get
                Return ResourceManager.GetString("ReportDef_Average_Hourly_Staff_Costs_Range_Report_tt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ret_VerifyDelete() As String
            Get
                Return ResourceManager.GetString("Ret_VerifyDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RetQuestionMark() As String
            Get
                Return ResourceManager.GetString("RetQuestionMark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RosterData_Loading_all_Employee_Details() As String
            Get
                Return ResourceManager.GetString("RosterData_Loading_all_Employee_Details", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Server() As String
            Get
                Return ResourceManager.GetString("Server", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkAdd() As String
            Get
                Return ResourceManager.GetString("SilkAdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkExceptionHeader() As String
            Get
                Return ResourceManager.GetString("SilkExceptionHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkFullName() As String
            Get
                Return ResourceManager.GetString("SilkFullName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkHeader() As String
            Get
                Return ResourceManager.GetString("SilkHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkID() As String
            Get
                Return ResourceManager.GetString("SilkID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkNewSiteCode() As String
            Get
                Return ResourceManager.GetString("SilkNewSiteCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SilkTerminationDate() As String
            Get
                Return ResourceManager.GetString("SilkTerminationDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SMARTLY() As String
            Get
                Return ResourceManager.GetString("SMARTLY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Smartly_() As String
            Get
                Return ResourceManager.GetString("Smartly_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Space() As String
            Get
                Return ResourceManager.GetString("Space", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Squote() As String
            Get
                Return ResourceManager.GetString("Squote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property src_garvidex() As String
            Get
                Return ResourceManager.GetString("src_garvidex", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StaffCountsGridItemText() As String
            Get
                Return ResourceManager.GetString("StaffCountsGridItemText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StaffCountsGridItemTextSplitter() As String
            Get
                Return ResourceManager.GetString("StaffCountsGridItemTextSplitter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Timesheet_A_copy_of_the_Smartly_timesheet_file_has_been_copied_to() As String
            Get
                Return ResourceManager.GetString("Timesheet_A_copy_of_the_Smartly_timesheet_file_has_been_copied_to", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VARIANCE() As String
            Get
                Return ResourceManager.GetString("VARIANCE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property yyyyMMdd() As String
            Get
                Return ResourceManager.GetString("yyyyMMdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alert() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Alert", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteIcon", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GreyRemove() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GreyRemove", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
