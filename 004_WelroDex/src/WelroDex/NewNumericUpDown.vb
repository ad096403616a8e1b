' Wraps a NumericUpDown around an embedded editor, C1NumericEdit1, which takes the input while the
' base control holds Value. Each shadowed setter keeps a private copy and also passes the setting
' to the editor or the base. Editor text flows into MyBase.Value, and the base ValueChanged and
' TextChanged handlers copy Value back. CheckMinMaxLimits clamps the editor to the private Min and
' Max on key-up, handle creation, focus loss and numeric text changes.
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class NewNumericUpDown
    Inherits NumericUpDown

    Private m_Font As Font
    Public Shadows Property Font As Font
        Get
            Return m_Font
        End Get
        Set(fnt As Font)
            AppSettings.ControlHelpers.EnsureMontserratFont(fnt)
            m_Font = fnt
            C1NumericEdit1.Font = m_Font
            ' The base control gets the same family and style but 8.5 points larger, so a 9 pt
            ' font becomes 17.5 pt, while the getter returns the font as given.
            MyBase.Font = New Font(m_Font.FontFamily, m_Font.Size + 8.5F, m_Font.Style)
        End Set
    End Property


    Private DecP As Integer

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    EditorBrowsable(EditorBrowsableState.Always),
    Browsable(True)>
    Public Overloads Property DecimalPlaces() As Integer
        Get
            Return DecP
        End Get
        Set(value As Integer)
            DecP = value
            ' A nonzero DecP converts to True, so 2 gives the format #,###,###,###,##0.00 and 0
            ' gives a whole-number format.
            If DecP Then C1NumericEdit1.CustomFormat = "#,###,###,###,##0." & New String("0", DecP) Else C1NumericEdit1.CustomFormat = "#,###,###,###,##0"
            MyBase.DecimalPlaces() = DecP
        End Set
    End Property

    ''' <summary>
    ''' Min and Max are the bounds that CheckMinMaxLimits reads, and they start at 0 and 100.
    ''' </summary>
    Private Min As Decimal

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    EditorBrowsable(EditorBrowsableState.Always),
    Browsable(True)>
    Public Shadows Property Minimum() As Decimal
        Get
            Return Min
        End Get
        Set(value As Decimal)
            Min = value
            MyBase.Minimum = Min
        End Set
    End Property

    Private Max As Decimal = 100D

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    EditorBrowsable(EditorBrowsableState.Always),
    Browsable(True)>
    Public Shadows Property Maximum() As Decimal
        Get
            Return Max
        End Get
        Set(value As Decimal)
            Max = value
            MyBase.Maximum() = Max

        End Set
    End Property

    Private Sub CheckMinMaxLimits()
        Dim Num As Decimal
        Dim IsNum As Boolean
        If C1NumericEdit1.Text <> "" Then
            Num = 0D
            Try
                ' Text that fails to convert leaves Num at 0, which is then clamped like any other
                ' value.
                Num = C1NumericEdit1.Text
            Catch
            End Try

            IsNum = False
            If Num < Min Then
                Num = Min
                IsNum = True
            End If
            If Num > Max Then
                Num = Max
                IsNum = True
            End If
            ' Only an out-of-range value is written back, so with Min 5 and Max 100 the text 250
            ' becomes 100.
            If IsNum Then
                C1NumericEdit1.Text = Num
                C1NumericEdit1.Value = Num
            End If

        ElseIf Min > 0 Then
            ' An empty editor is filled with Min only when Min is positive.
            C1NumericEdit1.Text = Min
            C1NumericEdit1.Value = Min
        End If
    End Sub

    Private Sub C1NumericEdit1_ValueChanged(sender As Object, e As EventArgs) Handles C1NumericEdit1.ValueChanged
        ' Empty text puts 0 into the base range instead, so a Minimum of 5 gives 5 and a range of
        ' -10 to -2 gives -2.
        If C1NumericEdit1.Text = "" Then MyBase.Value = Math.Min(Math.Max(0D, MyBase.Minimum), MyBase.Maximum) : Exit Sub
        MyBase.ResetText()
        MyBase.Value = C1NumericEdit1.Text

    End Sub

    Private Sub C1NumericEdit1_TextChanged(sender As Object, e As EventArgs) Handles C1NumericEdit1.TextChanged
        ' The guard keeps partial entries, such as a lone minus sign, from reaching the conversion
        ' below.
        If IsNumeric(C1NumericEdit1.Text) Then
            CheckMinMaxLimits()
            MyBase.Value = C1NumericEdit1.Text
        End If

    End Sub

    Private Sub C1NumericEdit1_KeyUp(sender As Object, e As KeyEventArgs) Handles C1NumericEdit1.KeyUp
        CheckMinMaxLimits()
    End Sub

    Private Sub C1NumericEdit1_HandleCreated(sender As Object, e As EventArgs) Handles C1NumericEdit1.HandleCreated
        CheckMinMaxLimits()
    End Sub

    Private Sub NewNumericUpDown_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        C1NumericEdit1.ReadOnly() = Not Enabled
    End Sub

    Private Sub C1NumericEdit1_UpDownButtonClick(sender As Object, e As C1.Win.C1Input.UpDownButtonClickEventArgs) Handles C1NumericEdit1.UpDownButtonClick
        ' The buttons act only on an empty editor: up loads a value from the message table, and
        ' down loads 0.
        If C1NumericEdit1.Text <> "" Then Exit Sub
        If e.Delta = 1 Then
            C1NumericEdit1.Text = StringTable.StringTable.GetMessageText(50742)
            C1NumericEdit1.Value = StringTable.StringTable.GetMessageText(50742)
            Exit Sub
        End If
        C1NumericEdit1.Text = "0"
        C1NumericEdit1.Value = "0"
    End Sub

    Private Sub NewNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
        ' Copies the base value back so the editor shows what the base control holds.
        C1NumericEdit1.Value = Me.Value
    End Sub

    Private Sub NewNumericUpDown_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged
        C1NumericEdit1.Value = Me.Value
    End Sub

    Private Sub NewNumericUpDown_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        CheckMinMaxLimits()
    End Sub

End Class
End Namespace
