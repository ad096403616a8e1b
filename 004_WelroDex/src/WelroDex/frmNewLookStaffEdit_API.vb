Imports System.ServiceModel
Imports WelroDex.SharedBridaToFunctions
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.DateTimePickerFormat


Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

#Region "Fields"

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Shared, so this holds one value for the whole process, whichever form instance sets it. A
    ''' form stored here stays reachable until the field is replaced or cleared. It is not
    ''' WithEvents, so no Handles clause can attach to it.
    ''' </summary>
    Private Shared _activeInstance As frmNewLookStaffEdit_API

#End Region
End Class
End Namespace
