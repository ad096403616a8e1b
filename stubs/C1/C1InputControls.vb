' Stand-in for the input controls of the C1.Win.C1Input library that the program compiles against:
' C1TextBox (a text box with a Value, raising ValueChanged as the text changes), C1DateEdit (a date
' value) and C1NumericEdit (a number with up/down keys). Format settings are kept; CustomFormat is used
' to show a value that is set.
Imports System.Globalization

Namespace C1.Win.C1Input

    ''' <summary>
    ''' C1TextBox keeps its value only as text. Value reads the text through the overridable
    ''' ParseValue and writes it through FormatValue, and _settingValue stops OnTextChanged from
    ''' raising ValueChanged a second time during a set. The date and numeric edits parse to a Date
    ''' or Decimal when they can and step that value on the Up and Down keys.
    ''' </summary>
    Public Enum VisualStyle
        Custom
        System
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2010Blue
        Office2010Silver
        Office2010Black
    End Enum

    Public Enum VerticalAlignEnum
        Top
        Middle
        Center
        Bottom
    End Enum

    Public Enum FormatTypeEnum
        DefaultFormat
        GeneralNumber
        ShortDate
        LongDate
        ShortTime
        LongTime
        CustomFormat
    End Enum

    <Flags()>
    Public Enum FormatInfoInheritFlags
        None = 0
        FormatType = 1
        CustomFormat = 2
        NullText = 4
        EmptyAsNull = 8
        TrimStart = 16
        TrimEnd = 32
        All = 63
    End Enum

    <Flags()>
    Public Enum DropDownControlButtonFlags
        None = 0
        DropDown = 1
        UpDown = 2
        Modal = 4
    End Enum

    Public Class FormatInfo
        Public Property FormatType As FormatTypeEnum = FormatTypeEnum.DefaultFormat
        Public Property CustomFormat As String = ""
        Public Property Inherit As FormatInfoInheritFlags = FormatInfoInheritFlags.All
        Public Property TrimStart As Boolean
        Public Property TrimEnd As Boolean
        Public Property NullText As String = ""
        Public Property EmptyAsNull As Boolean
    End Class

    ' What the edit mask leaves of the text.
    Public Class MaskInfo
        Private ReadOnly _owner As C1TextBox

        Friend Sub New(owner As C1TextBox)
            _owner = owner
        End Sub

        Public ReadOnly Property EffectiveText As String
            Get
                Return _owner.Text
            End Get
        End Property
    End Class

    Public Class CalendarSettings
        Public Property CurrentCulture As CultureInfo = CultureInfo.CurrentCulture
        Public Property DayNameLength As Integer
        Public Property Font As Font
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property VisualStyleBaseStyle As VisualStyle = VisualStyle.Custom
    End Class

    Public Class C1TextBox
        Inherits TextBox
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly _maskInfo As MaskInfo
        Private _settingValue As Boolean

        Public Event ValueChanged As EventHandler

        Public Sub New()
            _maskInfo = New MaskInfo(Me)
        End Sub

        Public Property VerticalAlign As VerticalAlignEnum = VerticalAlignEnum.Top
        Public Property BorderColor As Color = SystemColors.WindowFrame
        ''' <summary>
        ''' EditMask, DisplayFormat and EditFormat are stored but never applied in this stub.
        ''' MaskInfo.EffectiveText returns the raw text, unlike the library, which applies the mask
        ''' and formats.
        ''' </summary>
        Public Property EditMask As String
        Public Property CustomFormat As String = ""
        Public Property FormatType As FormatTypeEnum = FormatTypeEnum.DefaultFormat
        Public Property DisplayFormat As New FormatInfo()
        Public Property EditFormat As New FormatInfo()
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property VisualStyleBaseStyle As VisualStyle = VisualStyle.Custom
        Public Property ImagePadding As Padding
        Public Property DataType As Type = GetType(String)

        Public ReadOnly Property MaskInfo As MaskInfo
            Get
                Return _maskInfo
            End Get
        End Property

        ' The text read as the control's data type; "" while the text is empty.
        Public Property Value As Object
            Get
                Return ParseValue(Text)
            End Get
            Set(value As Object)
                Dim before As String = Text
                _settingValue = True
                Try
                    Text = FormatValue(value)
                Finally
                    _settingValue = False
                End Try
                ' Raised only when the value changes, so a handler that sets it back ends there.
                If Text <> before Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Designer code brackets its settings with these; nothing here waits for the end.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overridable Function ParseValue(text As String) As Object
            Return text
        End Function

        Protected Overridable Function FormatValue(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If TypeOf value Is IFormattable AndAlso Not String.IsNullOrEmpty(CustomFormat) Then
                Return DirectCast(value, IFormattable).ToString(CustomFormat, CultureInfo.CurrentCulture)
            End If
            Return value.ToString()
        End Function

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not _settingValue Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class C1DateEdit
        Inherits C1TextBox

        Private ReadOnly _calendar As New CalendarSettings()

        Public Sub New()
            DataType = GetType(Date)
        End Sub

        Public ReadOnly Property Calendar As CalendarSettings
            Get
                Return _calendar
            End Get
        End Property

        Public Property AllowSpinLoop As Boolean = True
        ''' <summary>
        ''' This stub shows no drop-down calendar or buttons, whatever VisibleButtons holds, and
        ''' ignores AllowSpinLoop. Only the Up and Down keys step the date, by one day each.
        ''' </summary>
        Public Property VisibleButtons As DropDownControlButtonFlags = DropDownControlButtonFlags.DropDown

        ' A date once the text reads as one; else the text.
        Protected Overrides Function ParseValue(text As String) As Object
            Dim d As Date
            If text.Trim() <> "" AndAlso Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
            If text.Trim() <> "" AndAlso Not String.IsNullOrEmpty(CustomFormat) AndAlso
               Date.TryParseExact(text, CustomFormat, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
            Return text
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down Then Return
            Dim v As Object = Value
            If Not TypeOf v Is Date Then Return
            Value = CDate(v).AddDays(If(e.KeyCode = Keys.Up, 1, -1))
            e.Handled = True
        End Sub
    End Class

    Public Class UpDownButtonClickEventArgs
        Inherits EventArgs
        Private ReadOnly _delta As Integer

        Public Sub New(delta As Integer)
            _delta = delta
        End Sub

        Public ReadOnly Property Delta As Integer
            Get
                Return _delta
            End Get
        End Property

        Public Property Done As Boolean
    End Class

    Public Delegate Sub UpDownButtonClickEventHandler(sender As Object, e As UpDownButtonClickEventArgs)

    Public Class C1NumericEdit
        Inherits C1TextBox

        Public Event UpDownButtonClick As UpDownButtonClickEventHandler

        Public Sub New()
            DataType = GetType(Decimal)
            TextAlign = HorizontalAlignment.Right
        End Sub

        Public Property Increment As Decimal = 1

        ' A number once the text reads as one; else the text.
        Protected Overrides Function ParseValue(text As String) As Object
            Dim d As Decimal
            If Decimal.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
            Return text
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down Then Return
            Dim delta As Integer = If(e.KeyCode = Keys.Up, 1, -1)
            Dim ue As New UpDownButtonClickEventArgs(delta)
            RaiseEvent UpDownButtonClick(Me, ue)
            e.Handled = True
            If ue.Done Then Return
            Dim v As Object = Value
            Value = If(TypeOf v Is Decimal, CDec(v), 0D) + delta * Increment
        End Sub
    End Class

End Namespace
