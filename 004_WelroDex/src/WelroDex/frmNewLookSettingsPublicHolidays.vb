' Declares an empty public class with no members; both options forbid implicit narrowing
' conversions and undeclared variables.
Option Strict On
Option Explicit On


Namespace WelroDex
Public Class frmNewLookSettingsPublicHolidays

End Class
End Namespace
