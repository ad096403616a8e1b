Namespace WelroDex.UserSettingsUtilsv2_0
''' <summary>
''' Column names of the table that orders departments by their display index.
''' </summary>
Friend Module MultilingualResources
    Public Const strUse As String = "Use"
    Public Const strDisplayIndex As String = "DisplayIndex"
End Module
End Namespace
