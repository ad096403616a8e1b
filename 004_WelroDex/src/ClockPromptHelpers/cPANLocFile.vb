Namespace PANNameSpace
''' <summary>
''' The location file's time modes under the name the clock prompt reads them by: the location
''' options (clLocOpts) and their time settings, whose ClockingMethod is a modEnums.enmClockMethod.
''' </summary>
Public NotInheritable Class cPANLocFile
    Public NotInheritable Class TimeModes
        Public Enum eClockingMethod
            All = WelroDex.modEnums.enmClockMethod.All
        End Enum
    End Class
End Class
End Namespace
