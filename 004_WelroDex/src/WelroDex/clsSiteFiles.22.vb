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

        ''' <summary>
        ''' The parameters by position, in the order CacheDirty compares them; Count is the number
        ''' of parameters the cache was made for.
        ''' </summary>
        Public ReadOnly Property CacheParameters As ParameterSlots
            Get
                Return New ParameterSlots(Me)
            End Get
        End Property

        <Serializable()>
        Public Class ParameterSlots
            Private ReadOnly mOwner As clCachedFunctionValues

            Public Sub New(ByVal Owner As clCachedFunctionValues)
                mOwner = Owner
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return mOwner.mNoParams
                End Get
            End Property

            ''' <summary>
            ''' Slot Index is the parameter named by its position; setting it first makes the slots
            ''' before it, so positions stay in order.
            ''' </summary>
            Default Public Property Item(ByVal Index As Integer) As Object
                Get
                    Return mOwner(CStr(Index))
                End Get
                Set(ByVal value As Object)
                    For i As Integer = 0 To Index - 1
                        If Not mOwner.mFunctionParams.ContainsKey(CStr(i)) Then mOwner(CStr(i)) = Nothing
                    Next
                    mOwner(CStr(Index)) = value
                End Set
            End Property
        End Class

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
