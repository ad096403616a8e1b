' Answers yes/no questions about the current import by combining the shared settings object's
' department and role flags, its job mapping and the IncludeRoles property. When both department
' and role imports are on, each answer comes only from how IncludeRoles pairs with the job
' mapping. Otherwise each function falls back to a single setting or to False. The functions only
' read state, so they can be called in any order.
Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits Form

#Region "Variables"

#End Region

#Region "Procedures"

    Private Function ShouldPromptForCredentials() As Boolean
        ' Example: with both flags on, IncludeRoles True and mapping DeptAsClassOrProject, this
        ' returns True; outside that mode it returns the inverse of PromptCred.
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            Return (IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (Not IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject)
        Else
            Return Not _myobSettings.PromptCred
        End If
    End Function

    Private Function ResolveCredentialPromptSetting() As Boolean
        ' Mirrors ShouldPromptForCredentials: the pairings are swapped, and the fallback returns
        ' PromptCred unchanged rather than inverted.
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            Return (Not IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject)
        End If
        Return _myobSettings.PromptCred
    End Function

    Private Function IsTimesheetStatusCleared() As Boolean
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            Return (IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (Not IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject)
        End If
        Return _myobSettings.TimesheetStatus = StringResources2.StringTable.GetMessageText(156184)
    End Function

    Private Function CanUseTimesheetStatus() As Boolean
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            ' Uses <> so that, in combined mode, the result is True unless the mapping equals the
            ' one paired with the current IncludeRoles value; with IncludeRoles True and
            ' RoleAsClassOrProject it returns True.
            Return (IncludeRoles AndAlso _myobSettings.JobMapping <> modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (Not IncludeRoles AndAlso _myobSettings.JobMapping <> modEnums.enmJobMapping.RoleAsClassOrProject)
        End If
        Return _myobSettings.TimesheetStatus = GetLocalisedString(156204)
    End Function

    Private Function IsRoleJobMapping() As Boolean
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            Return (IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (Not IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject)
        End If
        ' Outside combined department-and-role mode, neither this nor IsDepartmentFilterActive
        ' returns True.
        Return False
    End Function

    Private Function IsDepartmentFilterActive() As Boolean
        If _myobSettings.ByDepartment AndAlso _myobSettings.ByRole Then
            Return (Not IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject) OrElse
                    (IncludeRoles AndAlso _myobSettings.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject)
        End If
        Return False
    End Function

#End Region

End Class
End Namespace
