' Numbers two external systems and six import features from 0, with every value set explicitly.
Namespace WelroDex.ExternalInterfaces
Public Enum enExternalInterfaces
    SimpleSalon = 0
    Spike = 1
End Enum
Public Enum enSupportedFeatures
    StaffImport = 0
    RosterImport = 1
    DeptImport = 2
    RoleImport = 3
    SalesImport = 4
    ClockTimesImport = 5
End Enum
End Namespace
