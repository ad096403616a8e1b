' Shows an address lookup form that reuses the base lookup form's logic with a restyled set of
' controls. The constructor builds the base form and the designer controls, then calls
' ReplaceBaseControls to put each new-look control in place of its base counterpart, pair by pair,
' across labels, text boxes, buttons and the web browser. Only after that swap does it either fill
' in the address and run the search or, for an empty address, run the start lookup. When the form
' is shown, the main splitter is moved to a fixed position.
Namespace WelroDex
Public Class frmNewLookAddressLookup
    Inherits frmAddrLookup

    ''' <summary>
    ''' Opens the new-look lookup on an address. The new-look controls take the place of the base
    ''' ones first, so the search (or, with no address, the start page) shows in them.
    ''' </summary>
    Public Sub New(ByVal Address As String)
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' This must run after InitializeComponent, because both the base fields and the new-look
        ' fields must already hold controls before they can be paired.
        ReplaceBaseControls()

        ' An empty string takes the start-page branch. Nothing does too, since Visual Basic's <>
        ' treats Nothing as equal to "".
        If Address <> "" Then
            txtAddress.Text = Address
            ProcessSearchClicked()
        Else
            GoogleLookup()
        End If
    End Sub

    ''' <summary>
    ''' The same two locals are reused for every pair. Which one holds the base control alternates
    ''' from pair to pair, so each cast back must follow the variable, not its position in the
    ''' argument list.
    ''' </summary>
    Private Sub ReplaceBaseControls()
        Dim firstControl As System.Windows.Forms.Control
        Dim secondControl As System.Windows.Forms.Control

        firstControl = lblAddress
        secondControl = nllblAddress
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        ' Both locals are cast back into their fields after the call, so whatever ReplaceControl
        ' leaves in each variable is what the form refers to afterwards. If a variable ended up
        ' holding a control of another kind, CType would throw InvalidCastException.
        nllblAddress = CType(secondControl, NewLabel)
        lblAddress = CType(firstControl, Label)

        secondControl = lblPostcode
        firstControl = nllblPostcode
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nllblPostcode = CType(firstControl, NewLabel)
        lblPostcode = CType(secondControl, Label)

        firstControl = lblState
        secondControl = nllblState
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nllblState = CType(secondControl, NewLabel)
        lblState = CType(firstControl, Label)

        secondControl = lblCountry
        firstControl = nllblCountry
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nllblCountry = CType(firstControl, NewLabel)
        lblCountry = CType(secondControl, Label)

        firstControl = txtAddress
        secondControl = nltxtAddress
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nltxtAddress = CType(secondControl, NewTextBox)
        txtAddress = CType(firstControl, TextBox)

        secondControl = txtPostcode
        firstControl = nltxtPostcode
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nltxtPostcode = CType(firstControl, NewTextBox)
        txtPostcode = CType(secondControl, TextBox)

        firstControl = txtState
        secondControl = nltxtState
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nltxtState = CType(secondControl, NewTextBox)
        txtState = CType(firstControl, TextBox)

        secondControl = txtCountry
        firstControl = nltxtCountry
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nltxtCountry = CType(firstControl, NewTextBox)
        txtCountry = CType(secondControl, TextBox)

        firstControl = txtradd
        secondControl = nltxtOutputAddress
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nltxtOutputAddress = CType(secondControl, NewTextBox)
        txtradd = CType(firstControl, TextBox)

        secondControl = lblOutputAddress
        firstControl = nllblOutputAddress
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nllblOutputAddress = CType(firstControl, NewLabel)
        lblOutputAddress = CType(secondControl, Label)

        firstControl = btnFindGPS
        secondControl = nlbtnLookupAddress
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nlbtnLookupAddress = CType(secondControl, NewButton)
        btnFindGPS = CType(firstControl, Button)

        secondControl = btnManualInput
        firstControl = nlbtnManualInput
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nlbtnManualInput = CType(firstControl, NewButton)
        btnManualInput = CType(secondControl, Button)

        firstControl = txturl
        secondControl = nltxtURL
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nltxtURL = CType(secondControl, NewTextBox)
        txturl = CType(firstControl, TextBox)

        secondControl = lblGPSx
        firstControl = nllblGPSx
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nllblGPSx = CType(firstControl, NewLabel)
        lblGPSx = CType(secondControl, Label)

        firstControl = lblGPSy
        secondControl = nllblGPSy
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nllblGPSy = CType(secondControl, NewLabel)
        lblGPSy = CType(firstControl, Label)

        ' Unlike the other pairs, this one casts back to WebBrowser on both sides rather than to a
        ' new-look type.
        secondControl = wb
        firstControl = nlWB
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nlWB = CType(firstControl, WebBrowser)
        wb = CType(secondControl, WebBrowser)

        firstControl = btnDone
        secondControl = nbtDone
        AppSettings.ControlHelpers.ReplaceControl(firstControl, secondControl)
        nbtDone = CType(secondControl, NewButton)
        btnDone = CType(firstControl, Button)

        secondControl = btnCancel
        firstControl = nbtCancel
        AppSettings.ControlHelpers.ReplaceControl(secondControl, firstControl)
        nbtCancel = CType(firstControl, NewButton)
        btnCancel = CType(secondControl, Button)
    End Sub

    Private Sub frmNewLookAddressLookup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' This is set in Shown rather than in the constructor, so the value applies once the form
        ' has its displayed size. SplitterDistance is measured in pixels from the splitter's near
        ' edge, so the first panel starts 270 pixels wide or tall.
        nlSplitterMain.SplitterDistance = 270
    End Sub
End Class
End Namespace
