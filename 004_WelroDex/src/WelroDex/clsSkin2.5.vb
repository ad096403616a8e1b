' Gives buttons and radio buttons a flat "material" look by switching their border size between 0
' and 1 on hover and focus, and lets a form be resized by dragging its edges. AddMaterialHandlers
' wires one control's mouse and focus events to the MaterialButton handlers, and a form's
' AcceptButton is kept bordered in every path that would otherwise clear it. For resizing,
' AddResizeHandlers hooks a form's mouse events, the resizeDir property stores the current edge
' and sets the matching cursor on ThisForm, and a left mouse-down hands that edge to
' StartResizeDrag.
Option Explicit On


Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ListView
Imports System.Diagnostics.Eventing.Reader
Imports System.Runtime.Remoting.Messaging
Imports System.Security.Policy
Imports C1.Win.C1Command
Imports C1.Win.C1Schedule
Imports C1.C1Report

Namespace WelroDex
Partial Public Class clsSkin2

    ''' <summary>
    ''' Works only on a Button or RadioButton, since the handlers it attaches cast any non-Button
    ''' sender to RadioButton.
    ''' </summary>
    Public Sub AddMaterialHandlers(ByVal Item As System.Windows.Forms.Control)
        Try
            Dim tmpForm As System.Windows.Forms.Control
            tmpForm = Item.Parent

            If tmpForm Is Nothing Then
            Else
                ' Climbs the parent chain until it reaches the containing Form or runs out of
                ' parents, so a button nested in panels still finds its form.
                Do While (Not TypeOf (tmpForm) Is Form) AndAlso (Not (tmpForm Is Nothing))
                    tmpForm = tmpForm.Parent
                Loop
                If Not tmpForm Is Nothing Then
                    If Item Is CType(tmpForm, Form).AcceptButton Then
                        'the item is the form's accept button, give it a border
                        If TypeOf Item Is System.Windows.Forms.Button Then
                            CType(Item, Button).FlatAppearance.BorderSize = 1
                        ElseIf TypeOf Item Is RadioButton Then
                            CType(Item, RadioButton).FlatAppearance.BorderSize = 1
                        End If

                        ' Keeps the font family but forces 9 point and underline; the previous
                        ' size and style are not kept.
                        Dim tmpFont As System.Drawing.Font = Item.Font
                        Item.Font = New System.Drawing.Font(tmpFont.FontFamily, 9.0F, System.Drawing.FontStyle.Underline)
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        ' Each handler is removed before being added, so calling this again on the same control
        ' does not make it fire twice. The Catch above swallows any styling error, so these
        ' handlers are attached even if that part fails.
        RemoveHandler Item.MouseEnter, AddressOf MaterialButton_MouseEnter
        RemoveHandler Item.MouseLeave, AddressOf MaterialButton_MouseLeave
        AddHandler Item.MouseEnter, AddressOf MaterialButton_MouseEnter
        AddHandler Item.MouseLeave, AddressOf MaterialButton_MouseLeave

        RemoveHandler Item.Enter, AddressOf MaterialButton_Enter
        RemoveHandler Item.Leave, AddressOf MaterialButton_Leave
        AddHandler Item.Enter, AddressOf MaterialButton_Enter
        AddHandler Item.Leave, AddressOf MaterialButton_Leave

        ' Focus changes use the same handlers as Enter and Leave, so either pair of events sets
        ' the border.
        RemoveHandler Item.GotFocus, AddressOf MaterialButton_Enter
        RemoveHandler Item.LostFocus, AddressOf MaterialButton_Leave
        AddHandler Item.GotFocus, AddressOf MaterialButton_Enter
        AddHandler Item.LostFocus, AddressOf MaterialButton_Leave

    End Sub

    Public Sub MaterialButton_Enter(ByVal Sender As Object, ByVal e As System.EventArgs)
        'used to add a border to the buttons and radiobuttons when they receive the focus
        If TypeOf (Sender) Is Button Then
            CType(Sender, Button).FlatAppearance.BorderSize = 1
        Else
            CType(Sender, RadioButton).FlatAppearance.BorderSize = 1
        End If
    End Sub

    Public Sub MaterialButton_Leave(ByVal Sender As Object, ByVal e As System.EventArgs)
        'used to remove the border from the buttons and radiobuttons, the form's accept button keeps its border

        If TypeOf (Sender) Is Button Then
            Try
                Dim ActiveForm As Object = Sender.FindForm()

                ' FindForm returns either a Form or Nothing, so this loop normally ends at once;
                ' it only guards the cast below.
                Do While (Not TypeOf (ActiveForm) Is Form) AndAlso (Not (ActiveForm Is Nothing))
                    ActiveForm = ActiveForm.FindForm()
                Loop

                If Not (ActiveForm Is Nothing) Then
                    ' The accept button keeps a border of 1 after losing focus, which matches the
                    ' border it was given in AddMaterialHandlers.
                    If Sender Is CType(ActiveForm, Form).AcceptButton Then
                        CType(Sender, Button).FlatAppearance.BorderSize = 1
                    Else
                        CType(Sender, Button).FlatAppearance.BorderSize = 0
                    End If
                End If
            Catch ex As Exception

            End Try
        Else
            ' Radio buttons have no accept-button exception and always lose their border here.
            CType(Sender, RadioButton).FlatAppearance.BorderSize = 0
        End If

    End Sub

    ''' <summary>
    ''' Sets a property on the sender, whose name comes from string table entry 29440, to
    ''' GetCurrentState(); MaterialButton_MouseLeave resets that same property to Cursors.Default.
    ''' </summary>
    Public Sub MaterialButton_MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)

        'sets the bordersize of the hovered button to 1
        ' then a check of the caption is made to see if it overlaps the button
        CallByName(Sender, Global.StringTable.StringTable.GetMessageText(29440), CallType.Let, GetCurrentState())

        If TypeOf (Sender) Is Button Then
            Dim tmpButton As Button
            CType(Sender, Button).FlatAppearance.BorderSize = 1
            tmpButton = CType(Sender, Button)

            Dim size As SizeF
            ' The Graphics object is disposed by Using, and the measured text width is compared
            ' with the button's width.
            Using tmpGraphics As System.Drawing.Graphics = tmpButton.CreateGraphics()
                size = tmpGraphics.MeasureString(tmpButton.Text, tmpButton.Font)
            End Using

            If CInt(size.Width) > Sender.Width Then
            End If

            tmpButton = Nothing
        Else
            CType(Sender, RadioButton).FlatAppearance.BorderSize = 1
        End If
    End Sub

    ''' <summary>
    ''' Undoes MaterialButton_MouseEnter: the late-bound property is reset to Cursors.Default and
    ''' the border is cleared, even on the accept button.
    ''' </summary>
    Public Sub MaterialButton_MouseLeave(ByVal Sender As Object, ByVal e As System.EventArgs)
        'sets the border size of the un-pressed button to 0
        CallByName(Sender, Global.StringTable.StringTable.GetMessageText(29440), CallType.Let, Cursors.Default)

        If TypeOf (Sender) Is Button Then
            CType(Sender, Button).FlatAppearance.BorderSize = 0
        Else
            CType(Sender, RadioButton).FlatAppearance.BorderSize = 0
        End If

    End Sub


    ''' <summary>
    ''' Meant as a form Shown-type handler; the sender must be a Form. It borders the focused
    ''' control if it is a Button, and also the accept button.
    ''' </summary>
    Public Sub AddFormShowEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ActiveForm As Form
        ActiveForm = CType(sender, Form)
        If TypeOf (CType(ActiveForm, Form).ActiveControl) Is Button Then
            CType(CType(ActiveForm, Form).ActiveControl, Button).FlatAppearance.BorderSize = 1
        End If
        If Not (ActiveForm.AcceptButton Is Nothing) Then CType(ActiveForm.AcceptButton, Button).FlatAppearance.BorderSize = 1
        ActiveForm = Nothing

    End Sub


#Region "Resize"

    ''' <summary>
    ''' The new value is stored even when ThisForm is Nothing, but the cursor is only updated once a
    ''' form is assigned.
    ''' </summary>
    Public Property resizeDir() As ResizeDirection
        Get
            Return _resizeDirection
        End Get
        Set(ByVal value As ResizeDirection)

            _resizeDirection = value
            If ThisForm Is Nothing Then
                'no form object assigned
                Exit Property
            End If
            Select Case value

                Case ResizeDirection.Left, ResizeDirection.Right
                    ThisForm.Cursor = Cursors.SizeWE
                ' Diagonal pairs share a cursor: TopLeft and BottomRight use SizeNWSE, while
                ' TopRight and BottomLeft use SizeNESW. Any other value gives the default cursor.
                Case ResizeDirection.TopLeft
                    ThisForm.Cursor = Cursors.SizeNWSE
                Case ResizeDirection.Top, ResizeDirection.Bottom
                    ThisForm.Cursor = Cursors.SizeNS
                Case ResizeDirection.BottomLeft
                    ThisForm.Cursor = Cursors.SizeNESW
                Case ResizeDirection.TopRight
                    ThisForm.Cursor = Cursors.SizeNESW
                Case ResizeDirection.BottomRight
                    ThisForm.Cursor = Cursors.SizeNWSE
                Case Else
                    ThisForm.Cursor = Cursors.Default
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Translates an edge into the code sent with the window message below. An edge with no match
    ''' leaves direction at -1, and the method returns before capture is released.
    ''' </summary>
    Private Sub StartResizeDrag(ByVal resizeEdge As ResizeDirection)
        Dim direction As Integer = -1

        Select Case resizeEdge
            Case ResizeDirection.Left
                direction = 10
            Case ResizeDirection.TopLeft
                direction = 13
            Case ResizeDirection.Top
                direction = 12
            Case ResizeDirection.TopRight
                direction = 14
            Case ResizeDirection.Right
                direction = 11
            Case ResizeDirection.BottomRight
                direction = 17
            Case ResizeDirection.Bottom
                direction = 15
            Case ResizeDirection.BottomLeft
                direction = 16
        End Select

        If direction = -1 Then Exit Sub

        ' Mouse capture is released first so the form no longer holds the mouse when the message
        ' is sent to its handle.
        ReleaseCapture()
        SendMessage(ThisForm.Handle, &HA1, direction, 0)
    End Sub

    ''' <summary>
    ''' Handlers are added without first removing them, so calling this twice on one form attaches
    ''' each one twice.
    ''' </summary>
    Public Sub AddResizeHandlers(ByVal thisform As System.Windows.Forms.Form)

        AddHandler thisform.MouseDown, AddressOf OnFormMouseDown
        AddHandler thisform.MouseMove, AddressOf DetermineResizeEdge
        AddHandler thisform.MouseLeave, AddressOf ResetResizeEdge

    End Sub

    Private Sub OnFormMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A drag starts only on the left button, when the late-bound window-state property (named
        ' by string table entry 29440) is not Maximized, and when each dimension is within
        ' MaximumSize, where 0 means no limit. For example, with a maximum height of 600 and a
        ' height of 650, nothing happens. And does not short-circuit, so every condition is
        ' evaluated.
        If e.Button = MouseButtons.Left And CallByName(sender, Global.StringTable.StringTable.GetMessageText(29470), CallType.Get) <> FormWindowState.Maximized _
            And (CType(sender, Form).MaximumSize.Height = 0 OrElse CType(sender, Form).Height <= CType(sender, Form).MaximumSize.Height) _
            And (CType(sender, Form).MaximumSize.Width = 0 OrElse Not (CType(sender, Form).Width > CType(sender, Form).MaximumSize.Width)) Then
            ' Uses the edge last stored in resizeDir, so that property must be set before the
            ' button is pressed.
            StartResizeDrag(resizeDir)
        End If
    End Sub


#End Region


End Class
End Namespace
