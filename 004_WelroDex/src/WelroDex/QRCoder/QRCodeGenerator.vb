' Nests in the generator a private value type pairing an integer index with a list of points.
#Region "Imports"
Imports System.Collections.Generic
#End Region

Namespace WelroDex.QRCoder
    Partial Public Class QRCodeGenerator
        Implements IDisposable

        Private Structure PointGroup
            Public Index As Integer
            ''' <summary>
            ''' Copies of the structure share this list, since List is a reference type.
            ''' </summary>
            Public Points As List(Of Point)
        End Structure

    End Class
End Namespace
