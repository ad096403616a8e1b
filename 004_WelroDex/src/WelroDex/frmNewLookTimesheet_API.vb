Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports C1.Win.C1Input

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet

    ''' <summary>
    ''' The delegate type comes from INewLookTimesheet so the signature matches the interface
    ''' member; any other type fails the Implements clause.
    ''' </summary>
    Public Event NeedsClose As INewLookTimesheet.NeedsCloseEventHandler Implements INewLookTimesheet.NeedsClose
End Class
End Namespace
