' Defines a Windows Forms dialog that exposes a staff code and five time slots as public fields
' for callers to set and read. Dispose releases the designer's component container before the base
' form, and a shared helper fetches message text from a string table by id.
Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTimePicker
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _ownerForm As System.Windows.Forms.Form

    Public StaffCode As String
    ''' <summary>
    ''' Each of the five slots pairs a start and an end DateTime with a Boolean NextDay flag.
    ''' </summary>
    Public StartTime1 As DateTime
    Public EndTime1 As DateTime
    Public NextDay1 As Boolean
    Public StartTime2 As DateTime
    Public EndTime2 As DateTime
    Public NextDay2 As Boolean
    Public StartTime3 As DateTime
    Public EndTime3 As DateTime
    Public NextDay3 As Boolean
    Public StartTime4 As DateTime
    Public EndTime4 As DateTime
    Public NextDay4 As Boolean
    Public StartTime5 As DateTime
    Public EndTime5 As DateTime
    Public NextDay5 As Boolean

    Private Shared _defaultInstance As frmTimePicker

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not when called from the
            ' finalizer.
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the string table's message for id, typed as Object.
    ''' </summary>
    Friend Shared Function GetBoxedInt(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function
End Class
End Namespace
