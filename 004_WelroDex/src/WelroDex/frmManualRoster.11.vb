' Adds to the roster form a small value type that carries a background color and a foreground
' color together as one pair.
#Region " Imports "

Imports System.Drawing.Drawing2D
Imports ObsaTo
Imports ObsaTo.BridaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Imports ObsaTo.Context
Imports ObsaTo.Invoices
Imports ObsaTo.Resources
Imports ObsaTo.Forecasting
Imports ObsaTo.ProvidersExtensions
Imports Microsoft.VisualBasic
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Drawing.Printing

#End Region

Namespace WelroDex
Partial Class frmManualRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a Structure, a pair is copied on assignment, so changing one copy's colors leaves the
    ''' other unchanged.
    ''' </summary>
    Structure stColorPair

        Public BackGround As Color
        Public ForeGround As Color

    End Structure
End Class
End Namespace
