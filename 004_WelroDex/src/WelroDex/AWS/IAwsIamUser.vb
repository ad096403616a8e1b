' Declares string accessors for a bucket name and an access key pair.
Namespace WelroDex.AWS
Public Interface IAwsIamUser
    Function Bucket() As String
    Function AccessKeyID() As String
    Function AccessKey() As String
End Interface

End Namespace
