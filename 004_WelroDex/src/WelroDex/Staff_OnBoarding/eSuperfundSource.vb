Namespace WelroDex.Staff_OnBoarding
''' <summary>
''' BridaTo_Portal is 0, so an unset field reads as that source.
''' </summary>
Public Enum eSuperfundSource
    BridaTo_Portal
    SuperFundLookup
End Enum
End Namespace
