Namespace WelroDex
Partial Public Class ucChkcombo
#Region "Declarations"
  Inherits UserControl

  ''' <summary>
  ''' All four delegates share one signature, so a single handler method can be attached to any of
  ''' these events.
  ''' </summary>
  Public Delegate Sub CollapsedEventHandler(ByVal sender As Object, ByVal e As SelChangedEventArgs)
  Public Delegate Sub ExpandedEventHandler(ByVal sender As Object, ByVal e As SelChangedEventArgs)
  Public Delegate Sub ExpandedOrCollapsedEventHandler(ByVal sender As Object, ByVal e As SelChangedEventArgs)
  Public Delegate Sub SelectedIndexChangedEventHandler(ByVal sender As Object, ByVal e As SelChangedEventArgs)

  ''' <summary>
  ''' Fields are public and writable, so any handler can replace them or change the lists they hold.
  ''' </summary>
  Public Class SelChangedEventArgs
    Inherits EventArgs
    ''' <summary>Indicates the state of the list when the event is fired (ie True if 'Expanded' is fired)</summary>
    Public IsExpanded As Boolean
    Public InfoChanged As Boolean
    ''' <summary>Indicates which index is changing in SelectedIndexChanged event.</summary>
    Public WhichIndex As Integer
    ''' <summary>Provides a List(Of Object) list of SelectedItems.</summary>
    Public SelectedItems As List(Of Object)

    Public IndexOfSelectedItems As List(Of Integer)
  End Class
#End Region

End Class
End Namespace
