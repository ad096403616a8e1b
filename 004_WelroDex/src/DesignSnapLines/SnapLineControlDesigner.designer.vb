Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace DesignSnapLines
Friend Class SnapLineControlDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property SnapLines As System.Collections.IList
        Get
            Dim o As System.Collections.IList, f As ComponentModel.Design.IDesigner

            o = MyBase.SnapLines

            Dim tsk As WelroDex.uctDate = TryCast(MyBase.Control, WelroDex.uctDate)
            'If the associated control is of type uctDate...
            If tsk IsNot Nothing Then
                'Then create a designer for its TextControl...
                f = TypeDescriptor.CreateDesigner(tsk.TextControl(), GetType(ControlDesigner))
                If f Is Nothing Then
                    Return o
                End If
                'Initialize it...
                f.Initialize(tsk.TextControl)
                'And use the snap lines of its ControlDesigner
                Try
                    Dim bj As ControlDesigner = TryCast(f, ControlDesigner)
                    If bj Is Nothing Then
                        Return o
                    End If
                    For Each sl As System.Windows.Forms.Design.Behavior.SnapLine In bj.SnapLines
                        o.Add(sl)
                    Next
                Finally
                    If f IsNot Nothing Then
                        f.Dispose()
                    End If
                End Try
                Return o
            End If
            Return o
        End Get
    End Property
End Class
End Namespace
