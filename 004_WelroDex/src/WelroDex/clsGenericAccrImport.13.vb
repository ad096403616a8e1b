' Lists three input file formats as an enum nested in the class, numbered from zero.
Namespace WelroDex
Partial Public Class clsGenericAccrImport

    Enum eFormatType
        DelimitedFile = 0
        XLFile        = 1
        XMLFile       = 2
    End Enum

End Class
End Namespace
