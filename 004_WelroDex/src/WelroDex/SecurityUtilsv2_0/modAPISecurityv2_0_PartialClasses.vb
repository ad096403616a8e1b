Imports System.Runtime.Serialization.Json

Imports System.Runtime.CompilerServices
Imports ObsaTo

Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.EncryptionUtilsv2_0.modEncryptionv2_0
Imports WelroDex.FileUtilsv2_0.modFileIO
Imports WelroDex.StringUtilsv2.modStringUtils
Imports System.Security.Cryptography
Imports WelroDex.modGlobals

Namespace WelroDex.SecurityUtilsv2_0
    Partial Public Module modAPISecurityv2_0

    End Module
End Namespace
