' Defines interchangeable IAwsIamUser implementations, each returning a fixed bucket name, access
' key ID and secret access key from parameterless methods with no state. A module picks one
' implementation and copies its three values into fields that other code reads directly. Those
' fields are filled once, in declaration order, when the module is first used.
Imports System.Net.Security
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Namespace WelroDex.AWS
    ' Production
    Public Class VALLANIXProdS3ReadOnlyReleasesClientApps
        Implements IAwsIamUser
        Public Function Bucket() As String Implements IAwsIamUser.Bucket
            Return "suXWJD#fZ6fF%$$y+j%vuKJuU3$E^@H0NdSD$d-xA6$$+z8kH8#"
        End Function
        Public Function AccessKeyID() As String Implements IAwsIamUser.AccessKeyID
            Return "YOUR_ACCESS_KEY_ID"
        End Function
        Public Function AccessKey() As String Implements IAwsIamUser.AccessKey
            Return "YOUR_SECRET_ACCESS_KEY"
        End Function
    End Class
    ''' <summary>
    ''' Same shape as the class above, so any of these classes can be assigned to ActiveUser without
    ''' other changes.
    ''' </summary>
    Public Class S3ReadOnlyInternalUpgrade
        Implements IAwsIamUser
        Public Function Bucket() As String Implements IAwsIamUser.Bucket
            Return "EwHYQ)9jRUt.AH0V7u4{~(hc9eEs;)e&7~(Iv2x3/eeM5eK6dQV.Z_OfX/vihK"
        End Function
        Public Function AccessKeyID() As String Implements IAwsIamUser.AccessKeyID
            Return "YOUR_ACCESS_KEY_ID"
        End Function
        Public Function AccessKey() As String Implements IAwsIamUser.AccessKey
            Return "YOUR_SECRET_ACCESS_KEY"
        End Function
    End Class
    Public Class VALLANIXProdS3FullAccessDataStorageClientApps
        Implements IAwsIamUser
        Public Function Bucket() As String Implements IAwsIamUser.Bucket
            Return "YOUR_BUCKET_NAME"
        End Function
        Public Function AccessKeyID() As String Implements IAwsIamUser.AccessKeyID
            Return "YOUR_ACCESS_KEY_ID"
        End Function
        Public Function AccessKey() As String Implements IAwsIamUser.AccessKey
            Return "YOUR_SECRET_ACCESS_KEY"
        End Function
    End Class
    Public Class S3FullAccessWLStorage
        Implements IAwsIamUser
        Public Function Bucket() As String Implements IAwsIamUser.Bucket
            Return ""
        End Function
        Public Function AccessKeyID() As String Implements IAwsIamUser.AccessKeyID
            Return ""
        End Function
        Public Function AccessKey() As String Implements IAwsIamUser.AccessKey
            Return ""
        End Function
    End Class
End Namespace
Namespace AwsCredentials

    Friend Module CredentialLoader

        ''' <summary>
        ''' Swapping the class created here changes the values of all three fields below.
        ''' </summary>
        Friend ActiveUser As WelroDex.AWS.IAwsIamUser = New WelroDex.AWS.VALLANIXProdS3ReadOnlyReleasesClientApps
        ''' <summary>
        ''' Module fields initialize in declaration order, so ActiveUser must stay above these
        ''' lines, or it would still be Nothing here and the call would throw a
        ''' NullReferenceException.
        ''' </summary>
        Friend AccessKeyId As String = ActiveUser.AccessKeyID
        ''' <summary>
        ''' This is a one-time string copy, so reassigning ActiveUser later does not update this
        ''' field or its neighbours.
        ''' </summary>
        Friend AccessKey As String = ActiveUser.AccessKey
        Friend BucketName As String = ActiveUser.Bucket

    End Module

End Namespace
