Namespace WelroDex.QRCoder
    Partial Public Class QRCodeGenerator

        ''' <summary>
        ''' The generator holds no files, handles or streams of its own, so there is nothing to
        ''' release; callers may still use it in a Using block.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class
End Namespace
