' Declares nested types for a partial form class: two enumerations numbered from 1, and a
' structure of three integers.
Imports clGarviDexSettings
Imports System.Windows.Forms
Imports C1.Win.C1Report
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members start at 1, so an uninitialised variable of this type holds 0, which matches no
    ''' named member.
    ''' </summary>
    Enum tEditActions
        Add = 1
        remove = 2
    End Enum

    Enum tUserView
        DepartmentTree = 1
        RoleTree = 2
    End Enum

    Public Structure tWhichImages
        Public Normal As Integer
        Public _tvSelect As Integer
        Public Open As Integer
    End Structure


End Class
End Namespace
