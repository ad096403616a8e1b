Imports System.Security.Cryptography
Imports WelroDex.clStaff.Entry

Namespace StaffRoster
Partial Class StaffListForm
    Inherits Form
    Implements WelroDex.frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector


    <Serializable()>
    Protected Class StoreItem
        Public Value As String
        Public Caption As String

        Public ReadOnly Property DisplayText As String
            Get
                ' In VB, comparing to "" is also true when Caption is Nothing, so an unset caption
                ' shows Value.
                If Caption = "" Then
                    Return Value
                Else
                    Return Caption
                End If
            End Get
        End Property

        Public Sub New(ByVal NewValue As String, ByVal NewCaption As String)
            Value = NewValue
            Caption = NewCaption
        End Sub

        ' The store is known by its site user name (Value); Caption holds the main site whose
        ' payroll it feeds, when it has one.

        ''' <summary>The store's site user name.</summary>
        Public ReadOnly Property Username As String
            Get
                Return Value
            End Get
        End Property

        ''' <summary>The store's site code, its site user name.</summary>
        Public ReadOnly Property Storecode As String
            Get
                Return Value
            End Get
        End Property

        Public ReadOnly Property Code As String
            Get
                Return Value
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                Return Value
            End Get
        End Property

        ''' <summary>The main site whose payroll the store feeds, or "" for its own.</summary>
        Public ReadOnly Property Source As String
            Get
                Return Caption
            End Get
        End Property

        Public Function GetUsername() As String
            Return Value
        End Function

        Public Function GetSiteCode() As String
            Return Value
        End Function

        ''' <summary>The key the store's staff files are kept under: its site user name.</summary>
        Public Function GetStoreKey() As String
            Return Value
        End Function
    End Class

#Region "STAFF ROSTER: REPEATED"


    Public Class ColumnSortRequest
        Implements IComparer
        ''' <summary>
        ''' Column 1 is used unless a column is given.
        ''' </summary>
        Private ColumnIndex As Int32 = 1

        Public Sub New()
        End Sub
        Public Sub New(ByVal NewValue As Int32)
            ColumnIndex = NewValue
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements IComparer.Compare
            Try
                ' Any exception here, such as a row without that column, is swallowed and Compare
                ' returns 0, so both rows rank as equal.
                Return String.Compare(x.Cells(ColumnIndex).Value, y.Cells(ColumnIndex).Value)
            Catch
            End Try
        End Function

    End Class
#End Region

    Private Class RowBodyComparer
        Implements IComparer(Of WelroDex.clPrintData.RowDetail)

        Public Function Compare(ByVal x As WelroDex.clPrintData.RowDetail, ByVal y As WelroDex.clPrintData.RowDetail) As Int32 Implements IComparer(Of WelroDex.clPrintData.RowDetail).Compare
            ' Only the first cell's text sets the order, compared culture-sensitively.
            Return String.Compare(x.Cells(0).Body.Text, y.Cells(0).Body.Text)
        End Function
    End Class


End Class

End Namespace
