Imports WelroDex._comodFiles
Imports WelroDex._comodIOFile
Imports WelroDex._comodResources
Imports WelroDex._comodSerialise

Namespace WelroDex
Partial Public Module _comodMain

    Public Sub GetNewLookSetting()

        ' Failures are swallowed, so CaptureInProgress keeps its last value and start-up carries
        ' on.
        Try

            LoadLocationSettings()
            ' The Machine values read below come from this load.
            LoadMachineSettings()

            ' if user has set the setting, respect that

            If Machine.LegacyLookDisabledInGarviDexSettings Then
                'here we assume we are talking to a 2.3 or later client PLUS a 2.1 or later GarviDex
                ' if GarviDex itself set the setting, the ClientSettings will set
                AppSettings.ControlHelpers.CaptureInProgress = Machine.UseNewLook
                ' In this branch the new look is forced on at every start-up, and the auto-switch
                ' flag is left unchanged.
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    Machine.UseNewLook = True
                    AppSettings.ControlHelpers.CaptureInProgress = True
                    WriteMachineSettings()
                End If
            Else
                AppSettings.ControlHelpers.CaptureInProgress = Machine.UseNewLook
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    If Not Machine.NewLookHasBeenAutoSwitchedOn Then
                        'when here, the GarviDex installation we are talking to has either not
                        'RUN a 2.1 or later installation or a user has NOT
                        'ACTIVATED the setting

                        'so we ensure that the setting is on (legacy look disabled)
                        Machine.UseNewLook = True
                        ' Recording the auto-switch means that if the user later turns the new
                        ' look off, it stays off on later start-ups.
                        Machine.NewLookHasBeenAutoSwitchedOn = True
                        AppSettings.ControlHelpers.CaptureInProgress = True
                        SaveMachineSettings()
                    End If
                End If
            End If

        Catch pException As Exception
        End Try

    End Sub

End Module
End Namespace
