' Supplies the Reckon Hosted answers to the payroll exporter's app-info interface and defines
' classes that map a PayrollItemWageRet XML element onto objects. Most of the interface members
' return fixed values: the export button labels, a true settings-button flag, an empty accrual
' title, and no accrual refresh. The progress member is the one with a side effect, because it
' keeps the caller's progress delegate in _progressCallback. The nested classes tie each property
' to an element name, so XmlSerializer can fill a PayrollItemWageRet, including its
' ExpenseAccountRef child, from XML.
Option Strict On

Imports System.Xml.Serialization

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

#Region " Interface Implementation"

    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' The flag only picks the label, so True gives "Export Part Week Payroll Data" and False
        ' gives "Export Week Payroll Data".
        If ForPartPeriod = True Then Return "Export Part Week Payroll Data" Else Return "Export Week Payroll Data"
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Reckon Hosted"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' FreeText is ByRef but is never assigned here, so the caller's value comes back unchanged
    ''' along with an empty title.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns True without assigning outAccruals, so the caller's list stays exactly as it was
    ''' passed in, and Form, Mappings and SiteName are not read.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Keeps a reference to the caller's delegate rather than calling it. The ByRef variable is not
    ''' reassigned, and FullSiteName is not used. Returning True reports that this class updates
    ''' progress itself.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Me._progressCallback = ChangeProgress
        Return True ' can update internally
    End Function

#End Region

#Region " Objects and Subs specific to Reckon Hosted "

    '======================================================================================================================
    '                                              Un - Common 
    '======================================================================================================================

    <System.Xml.Serialization.XmlRoot("ExpenseAccountRef")>
    Public Class ExpenseAccountRef
        ''' <summary>
        ''' Both values stay Nothing when the matching element is absent, because XmlSerializer
        ''' leaves unset properties untouched.
        ''' </summary>
        Private _listId As String
        Private _fullName As String

        <XmlElement("ListID")>
        Public Property ListID() As String
            Get
                Return _listId
            End Get
            Set(value As String)
                _listId = value
            End Set
        End Property

        <XmlElement("FullName")>
        Public Property FullName() As String
            Get
                Return _fullName
            End Get
            Set(value As String)
                _fullName = value
            End Set
        End Property
    End Class

    <System.Xml.Serialization.XmlRoot("PayrollItemWageRet")>
    Partial Public Class PayrollItemWageRet
        ''' <summary>
        ''' Every value is held as a raw string, including the two times and IsActive, so
        ''' deserializing does no date or boolean parsing and any conversion is left to the code
        ''' that reads these properties.
        ''' </summary>
        Private _listId As String
        Private _timeCreated As String
        Private _timeModified As String
        Private _editSequence As String
        Private _name As String
        Private _isActive As String
        Private _wageType As String
        ''' <summary>
        ''' Filled from the ExpenseAccountRef child element, and Nothing when the record has no such
        ''' child.
        ''' </summary>
        Private _expenseAccountRef As clDB_Reckon_Hosted.ExpenseAccountRef


        <XmlElement("ListID")>
        Public Property ListID() As String
            Get
                Return _listId
            End Get
            Set(value As String)
                _listId = value
            End Set
        End Property

        <XmlElement("TimeCreated")>
        Public Property TimeCreated() As String
            Get
                Return _timeCreated
            End Get
            Set(value As String)
                _timeCreated = value
            End Set
        End Property

        <XmlElement("TimeModified")>
        Public Property TimeModified() As String
            Get
                Return _timeModified
            End Get
            Set(value As String)
                _timeModified = value
            End Set
        End Property

        <XmlElement("EditSequence")>
        Public Property EditSequence() As String
            Get
                Return _editSequence
            End Get
            Set(value As String)
                _editSequence = value
            End Set
        End Property

        <XmlElement("Name")>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        <XmlElement("IsActive")>
        Public Property IsActive() As String
            Get
                Return _isActive
            End Get
            Set(value As String)
                _isActive = value
            End Set
        End Property

        <XmlElement("WageType")>
        Public Property WageType() As String
            Get
                Return _wageType
            End Get
            Set(value As String)
                _wageType = value
            End Set
        End Property

        ''' <summary>
        ''' The XmlElement name decides the element here, so the XmlRoot on ExpenseAccountRef only
        ''' matters when that class is serialized on its own.
        ''' </summary>
        <XmlElement("ExpenseAccountRef")>
        Public Property ExpenseAccountRef() As clDB_Reckon_Hosted.ExpenseAccountRef
            Get
                Return _expenseAccountRef
            End Get
            Set(value As clDB_Reckon_Hosted.ExpenseAccountRef)
                _expenseAccountRef = value
            End Set
        End Property

    End Class

    '======================================================================================================================
    '                                              Common 
    '======================================================================================================================

#End Region

End Class

End Namespace
