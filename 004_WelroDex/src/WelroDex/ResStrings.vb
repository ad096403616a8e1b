Namespace WelroDex
''' <summary>
''' The payroll window's message and title texts. Their resource file is not in this repository,
''' so each text is empty (a title format of "" formats dates in the general form).
''' </summary>
Friend Module ResStrings
    Friend ReadOnly Property strLoadDataNoStaffFound As String
        Get
            Return String.Empty
        End Get
    End Property

    Friend ReadOnly Property strLoadDataNoSitesSelectedCorrectly As String
        Get
            Return String.Empty
        End Get
    End Property

    Friend ReadOnly Property strNewMultiplePayslips As String
        Get
            Return String.Empty
        End Get
    End Property

    Friend ReadOnly Property strMultiPayslipTitleFormat As String
        Get
            Return String.Empty
        End Get
    End Property
End Module
End Namespace
