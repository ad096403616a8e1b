Imports System.Xml.Serialization
Imports WelroDex.clsSiteFiles
Imports System.IO
Imports ObsaTo.Core
Imports ObsaTo.Extension

Namespace WelroDex
Partial Public Class clsSiteFiles

    '****************************
    '****************************
    '*****SUB CLASSES***
    '****************************
    '****************************

    Partial Public Class clCachedFunctionValues

    End Class

#Region "File Name constants"
    ''' <summary>
    ''' Members number from 0 in this order, so inserting or reordering changes any stored value.
    ''' </summary>
    <Serializable()> Public Enum eDownLoadItem
        StaffList
        Rosters
        PayGroups
        CustomisedAward
        GarviDex
        SiteSettings
        Submitted
        TimeSheets
        LeaveBookings
        ClockTimes
        Accruals
        Roles
        PayLevels
        PayLevelAutoAdjustments
    End Enum

    ''' <summary>
    ''' Shares names with eDownLoadItem but not numbers: Accruals is 10 there, 1 here. Map between
    ''' them by name, not by value.
    ''' </summary>
    Public Enum eGlobalFiles
        Access
        Accruals
        Availability
        Batches
        Depts
        GlobalSettings
        Groups
        CustomisedAward
        GarviDex
        PubHols
        SiteSettings
        Staff
        StaffExt
        PayLevels

    End Enum


#End Region

End Class
End Namespace
