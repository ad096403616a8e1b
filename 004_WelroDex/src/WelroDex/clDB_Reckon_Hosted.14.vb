' Defines XML-serializable classes for an employee modification request, in which EmployeeModRq
' wraps EmployeeMod, which carries an EmployeePayrollInfoMod. It also defines clEmpLines, a
' serializable per-employee accumulator of hours. Each clMap row in an employee's Map is one
' distinct combination of payroll category, two jobs and service item, with a fourteen-slot Hours
' array. AddMap merges new hours into a matching row or appends a new row.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Mime.MediaTypeNames

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

    ' Repeats the XmlRoot attribute of EmployeePayrollInfoMod in clDB_Reckon_Hosted.13.vb (line 144), which is built.
#If False Then
    <XmlRoot(ElementName:="EmployeePayrollInfoMod")>
#End If
    Partial Public Class EmployeePayrollInfoMod

        ''' <summary>
        ''' Kept as a String, so the serializer writes whatever text is assigned, with no boolean
        ''' conversion.
        ''' </summary>
        <XmlElement(ElementName:="IsUsingTimeDataToCreatePaychecks")>
        Public Property IsUsingTimeDataToCreatePaychecks() As String
            Get
                Return _isUsingTimeData
            End Get
            Set(value As String)
                _isUsingTimeData = value
            End Set
        End Property
    End Class

    <XmlRoot(ElementName:="EmployeeMod")>
    Public Class EmployeeMod
        <XmlElement(ElementName:="ListID")>
        Public Property ListID() As String
        <XmlElement(ElementName:="EditSequence")>
        Public Property EditSequence() As String
        <XmlElement(ElementName:="EmployeePayrollInfoMod")>
        Public Property EmployeePayrollInfoMod() As EmployeePayrollInfoMod
    End Class

    <XmlRoot(ElementName:="EmployeeModRq")>
    Public Class EmployeeModRq
        <XmlElement(ElementName:="EmployeeMod")>
        Public Property EmployeeMod() As EmployeeMod
        ''' <summary>
        ''' Serialized as a requestID attribute on the EmployeeModRq element rather than as a child
        ''' element.
        ''' </summary>
        <XmlAttribute(AttributeName:="requestID")>
        Public Property RequestID() As String
    End Class

    <Serializable()> Public Class clEmpLines
        Public UID As String
        Public FullName As String
        Public IsSupplier As Boolean

        <Serializable()> Public Class clMap
            Public PayrollCategoryUID As String
            Public PayrollCategoryName As String
            Public Job1UID As String
            Public Job1Name As String
            Public Job2UID As String
            Public Job2Name As String
            ''' <summary>
            ''' Declared with upper bound 13, giving slots 0 through 13 that AddMap indexes by
            ''' DayIndex.
            ''' </summary>
            Public Hours(13) As Single
            Public ServiceItemUID As String
            Public ServiceItemName As String
        End Class
        ''' <summary>
        ''' Created with the object, so AddMap can run without setup; rows keep first-seen order.
        ''' </summary>
        Public Map As New List(Of clMap)

        ''' <summary>
        ''' Adding Hours 3.5 and then 4 on DayIndex 2 with identical fields leaves one row with
        ''' Hours(2) = 7.5. A DayIndex outside 0 to 13 throws IndexOutOfRangeException.
        ''' </summary>
        Public Sub AddMap(ByVal DayIndex As Integer, ByVal PayrollCategoryUID As String, ByVal PayrollCategoryName As String, ByVal Job1UID As String, ByVal Job1Name As String, ByVal Job2UID As String, ByVal Job2Name As String, ByVal Hours As Single, ByVal ServiceItemUID As String, ByVal ServiceItemName As String)
            Dim D As clMap
            For I As Integer = 0 To Map.Count - 1
                With Map(I)
                    ' Hours is left out of the match, and VB string equality treats Nothing and an
                    ' empty string as equal.
                    If .PayrollCategoryUID = PayrollCategoryUID AndAlso .PayrollCategoryName = PayrollCategoryName AndAlso .Job1UID = Job1UID AndAlso .Job1Name = Job1Name AndAlso .Job2UID = Job2UID AndAlso .Job2Name = Job2Name AndAlso .ServiceItemUID = ServiceItemUID AndAlso .ServiceItemName = ServiceItemName Then
                        .Hours(DayIndex) += Hours
                        Exit Sub
                    End If
                End With
            Next

            ' A new row's other day slots start at zero.
            D = New clMap
            D.PayrollCategoryUID = PayrollCategoryUID
            D.PayrollCategoryName = PayrollCategoryName
            D.Job1UID = Job1UID
            D.Job1Name = Job1Name
            D.Job2UID = Job2UID
            D.Job2Name = Job2Name
            D.Hours(DayIndex) = Hours
            D.ServiceItemUID = ServiceItemUID
            D.ServiceItemName = ServiceItemName
            Map.Add(D)
        End Sub
    End Class

End Class
End Namespace
