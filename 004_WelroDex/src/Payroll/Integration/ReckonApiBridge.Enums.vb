Namespace Payroll.Integration
Partial Module ReckonApiBridge

    ''' <summary>
    ''' Which request a QBXML message carries. BuildHeaderValue adds its own element for the
    ''' vendor, employee, vehicle, billing, user and employee-activity requests; the query names
    ''' for vendors and employees are the same requests.
    ''' </summary>
    Public Enum MessagePart
        Vendor
        Emp
        Vehicle
        Billing
        User
        EmployeeActivities
        VendorQuery = Vendor
        EmployeeQuery = Emp
        CustomerQuery = 100
        ItemServiceQuery
        ClassQuery
        PayrollItemWageQuery
        XeroGetData
        Request
    End Enum

    ''' <summary>How a payroll request is sent and what is done with the reply.</summary>
    Public Enum SyncMode
        Post
        Query
        Synchronous
        QBXMLRq
        Hosted
        Import
    End Enum

End Module
End Namespace
