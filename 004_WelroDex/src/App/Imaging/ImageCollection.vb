' Provides a named image list type that keeps List(Of Image) behavior unchanged.
Imports System.Runtime.InteropServices, System.Collections.Generic, System.Drawing, System.Drawing.Imaging, System.Text, System.IO

Namespace App.Imaging

Friend Class ImageCollection
Inherits List(Of Image)

End Class
End Namespace
