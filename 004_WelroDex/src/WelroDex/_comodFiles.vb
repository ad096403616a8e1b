Namespace WelroDex
''' <summary>
''' Shared state for the whole application: settings, staff and roster data, and the file names they
''' are stored under. Each field holds one instance used everywhere.
''' </summary>
Public Module _comodFiles
    '' These paths are where the files will be stored on the shared network driver.

    'Master Copy of System Settings
    Public GarviDex As clGarviDexSettings
    '  Master Copy of Staff
    Public StaffAPI As ObsaTo.Core.StaffList
    ' Master Copy of Leave
    Public Const STAFF_FILENAME As String = "Staff.dta"

    ''' <summary>
    ''' Unlike the other file names this is a variable, so it holds Nothing until it is assigned at
    ''' run time.
    ''' </summary>
    Public LEAVE_FILENAME As String

    ' Master Copy of Leave
    Public Const ACCRUALS_FILENAME As String = "Accruals.dta"

    ' Master Copy of Site Settings
    Public SiteSettings As clSiteSettings

    ' Department
    Public Depts As clDepartments
    '' Global Settings
    Public GlobalSettings As clGlobalSettings

    ' Batches
    Public Batches As clBatches

    ' Groups
    Public Groups As clGroups
    Public Const PAY_GROUPS_FILENAME As String = "Groups.dta"

    ' PayLevels
    Public PayLevels As clPayLevels
    Public Const PAY_LEVELS_FILENAME As String = "Levels.dta"

    ' FinalisedRosters
    Public FinalisedRosters As clFinalisedRosters
    Public Const FINALISED_ROSTERS_FILENAME As String = "FinalisedRosters.dta"

    ' Pay Level Auto Adjust
    Public PayLevelAutoAdjust As clQualifications
    ''' <summary>
    ''' "Qualification.dta" differs from QUALIFICATIONS_FILENAME by one letter, and the two files
    ''' must stay distinct.
    ''' </summary>
    Public Const PAY_LEVEL_AUTO_ADJUST_FILENAME As String = "Qualification.dta"

    ' Pub Hols
    Public PubHols As clPubHols
    Public Const PUBLIC_HOLIDAYS_FILENAME As String = "PubHols.dta"

    ''' <summary>
    ''' This uses the same type as PubHols but is stored in its own file.
    ''' </summary>
    Public LocHols As clPubHols
    Public Const LOCAL_PUBLIC_HOLIDAYS_FILENAME As String = "LocHols.dta"

    'Availability
    Public Avail As clAvailability
    Public Const AVAILABILITY_FILENAME As String = "Avail.dta"

    ' Colours file
    Public Colours As clColours
    Public Const COLOURS_FILENAME As String = "Colours.dta"

    ' Machine Settings
    Public Machine As clMachineSettings
    ''' <summary>
    ''' The machine settings file (Settings.wms), as a path part that follows the folder above the
    ''' program's own.
    ''' </summary>
    Public Const sMachineSettingsFile As String = "\Settings.wms"
    ''' <summary>
    ''' The login location file in the user's application data folder (its development-mode
    ''' counterpart is DevelopmentLocationV2.xml).
    ''' </summary>
    Public Const sLocationFile As String = "LocationV2.xml"

    Public Paths As New clPaths

    Public AppCredentials As clLocation

    Public LocOpts As clLocOpts

    Public Access As clAccess


    ''' NEW ROSTERING SYSTEM BELOW HERE!
    ''' 16th DECEMBER 2011

    ' Qualifications
    Public Qualification As clQualification
    Public Const QUALIFICATIONS_FILENAME As String = "Qualifications.dta"

    Public Notes As clNotes
    Public Const NOTES_FILENAME As String = "Notes.dta"

    Public NotesSeen As clNotesSeen
    Public Const NOTESSEEN_FILENAME As String = "NotesSeen.dta"

    Public UserSettings As ObsaTo.Core.UserSettings

    Public CustomisedAwardBatches As New ObsaTo.Core.CustomisedAwardBatches

End Module
End Namespace
