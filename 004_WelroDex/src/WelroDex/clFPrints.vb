' Keeps a serializable list of per-staff biometric records, searched by staff code with linear
' scans. Each Entry holds fingerprint bytes, format strings, iris and face flags and a nested
' template pair. The Long-keyed methods add or find templates, while the String-keyed methods find
' or remove whole entries.
Namespace WelroDex
<Serializable()> _
Public Class clFPrints
    Inherits List(Of clFPrints.Entry)

    <Serializable()> _
    Public Class Entry
        Public StaffCode As String
        Public Fingerprint As Byte()
        Public Fingerprint2 As Byte()
        Public Fingerprint3 As Byte()
        Public Fingerprint4 As Byte()
        Public NewFormat As String
        Public NewFormat2 As String
        Public NewFormat3 As String
        Public NewFormat4 As String
        Public IsIris As Boolean
        Public IsFace As Boolean
        Public Templates As clFPrints.BiometricTemplates

        Public Sub New()
            IsIris = False
            ' Created here so AddHuGOTemplates and ContainsHuGOStaffId can use Templates fields
            ' without a null check.
            Templates = New clFPrints.BiometricTemplates()
            IsFace = False
        End Sub
    End Class

    <Serializable()> _
    Public Class BiometricTemplates
        Public IsSet As Boolean
        Public VideoTemplate As Byte()
        Public IRTemplate As Byte()

        Public Sub New()
            IsSet = False
        End Sub
    End Class

    Public Sub AddHuGOTemplates(ByVal StaffId As Long, ByVal VideoTemplate() As Byte, ByVal IRTemplate() As Byte)
        Dim c As Integer

        'check if entry is new or an edit
        For c = 0 To Me.Count - 1
            ' VB compares the String to the Long numerically, so a code of "042" matches StaffId
            ' 42. Only the first match is updated.
            If Me(c).StaffCode <> StaffId Then Continue For

            'entry is duplicate so edit 
            Me(c).Templates.VideoTemplate = VideoTemplate
            Me(c).Templates.IRTemplate = IRTemplate
            Me(c).Templates.IsSet = True
            Return
        Next c

        'entry is new
        Dim b As New clFPrints.Entry
        ' The Long is stored as its decimal text, so 42 becomes "42".
        b.StaffCode = StaffId
        b.Templates.VideoTemplate = VideoTemplate
        b.Templates.IRTemplate = IRTemplate
        b.Templates.IsSet = True
        Me.Add(b)
    End Sub

    Public Function ContainsHuGOStaffId(ByVal StaffId As Long) As Boolean
        Dim x As Integer
        For x = 0 To Me.Count - 1
            If Me(x).StaffCode <> StaffId Then Continue For
            ' A matching entry without templates does not end the scan, so a later entry with the
            ' same code can still return True.
            If Me(x).Templates.IsSet Then Return True
        Next x
        Return False
    End Function

    Public Overloads Function IndexOf(ByVal StaffCode As String) As Integer
        Dim c As Integer
        For c = 0 To Me.Count - 1
            If Me(c).StaffCode = StaffCode Then Return c
        Next c
        Return -1
    End Function

    Public Function Delete(ByVal StaffCode As String) As Boolean
        Dim x As Integer
        For x = 0 To Me.Count - 1
            If Me(x).StaffCode = StaffCode Then
                ' Returning straight after RemoveAt avoids walking over shifted items. Any later
                ' entries with the same code are kept.
                Me.RemoveAt(x)
                Return True
            End If
        Next x
        Return False
    End Function

End Class
End Namespace
