Option Strict Off
Option Explicit On

Imports WelroDex.Cloud

Namespace WelroDex
Partial Public Class RosterStrip
	Inherits System.Windows.Forms.UserControl

#Region "MODULE LEVEL CONSTANTS./VARIABLES"

#End Region

#Region "MODULE LEVEL PROPERTIES"

#End Region

#Region "SUBROUTINES AND FUNCTIONS"

	Public Sub RefreshDeptDetailsLinked(ByVal Depts() As String, ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color)
		'DESCRIPTION:	Refresh the Module variables and the right click menu to hold all the Department Information	'
		'INPUT:			Depts() = Array List of all the Departments														'
		Dim numSeparator As System.Windows.Forms.ToolStripSeparator
		Dim crndListItem As System.Windows.Forms.ToolStripMenuItem
		Dim ctypDeptsMenu As System.Windows.Forms.ToolStripMenuItem
		Dim crndRowItem As System.Windows.Forms.ToolStripMenuItem
		Dim arrRoleList As List(Of System.Windows.Forms.ToolStripItem)
		Dim iForEach1 As Integer
		Dim iRoleIndex As Integer
		Dim sRoleName As String
		Dim i As Integer

		With Me

			' A Nothing array leaves the department lists, colours and menu as they were.
			If Depts Is Nothing = True Then

			Else

				'28/07/12: Clear down all previous entries so there isnt any mixing and matching
				msDeptList.Clear()

				'28/07/12: Now add each of the Rostered User Depts which are allowed to be rostered and shown on the RosterStrip
				For iForEach1 = 0 To Depts.Length - 1
					' Names already held are not added again, so the list holds only this call's
					' departments without duplicates.
					If msDeptList.Contains(Depts(iForEach1)) = False Then
						msDeptList.Add(Depts(iForEach1))
					End If
				Next iForEach1

				'08/09/08, 03/09/08, 02/09/07: Create each of the barred arrays for the number of Departments within the Company
				ReDim mbDeptVisible(Depts.Length - 1)		'16/11/12: Add this array explicitly for the counting of visible roles - can't use DeptDetails count due to "restricted data"
				' ReDim without Preserve drops the colours from the last call.
				ReDim mcolDeptText(Depts.Length - 1)
				ReDim mcolDeptFill(Depts.Length - 1)

				For iForEach1 = 0 To Depts.Length - 1
					'12/10/09: first, set the bar details and visibility respectively
					mbDeptVisible(iForEach1) = True
					' Position i is set to Depts(i) so that the Tag i on each department item also
					' indexes this list.
					msDeptList(iForEach1) = Depts(iForEach1)

					'12/10/09, 07/01/09, 16/12/09, 12/09/09: display users Color details if required
					'1/10/09: Get the Users Department and Role Color details, do not read restricted col(s) in
					If DeptTextColours Is Nothing = True Then
						' A missing or short colour array falls back to black text and white fill.
						' For example, 3 departments with 2 text colours give black text to
						' department 2.
						mcolDeptText(iForEach1) = Color.Black
					Else
						If iForEach1 >= DeptTextColours.Length Then
							mcolDeptText(iForEach1) = Color.Black
						Else
							mcolDeptText(iForEach1) = DeptTextColours(iForEach1)
						End If
					End If

					If DeptFillColours Is Nothing = True Then
						mcolDeptFill(iForEach1) = Color.White
					Else
						If iForEach1 >= DeptFillColours.Length Then
							mcolDeptFill(iForEach1) = Color.White
						Else
							mcolDeptFill(iForEach1) = DeptFillColours(iForEach1)
						End If
					End If
				Next iForEach1

				'20/09/12: This is the command button and the quick column access menu section
				For i = mnuRightClick.Items.Count - 1 To 0 Step -1
					' The loop walks backwards so RemoveAt does not shift items not yet checked.
					' Every department item and separator below is named with this same prefix so
					' the next refresh removes them.
					If mnuRightClick.Items(i).Name.Substring(0, 1) = GetResourceString(23586) Then
						mnuRightClick.Items.RemoveAt(i)
					End If
				Next

				numSeparator = New System.Windows.Forms.ToolStripSeparator
				numSeparator.Name = GetResourceString(23586)
				mnuRightClick.Items.Add(numSeparator)

				' One user name gets the departments grouped under a single submenu. Every other
				' user gets them at the top level of the menu.
				If Session.modSession.Username <> GetResourceString(302538) Then
					For i = 0 To Depts.Length - 1
						crndListItem = New System.Windows.Forms.ToolStripMenuItem(Depts(i), Nothing, AddressOf tsmiDept_Click)
						crndListItem.ForeColor = mcolDeptText(i)
						crndListItem.BackColor = mcolDeptFill(i)
						' The Tag is the index into Depts and the department colour arrays, which
						' tsmiDept_Click receives through the sender.
						crndListItem.Tag = i
						crndListItem.Name = GetResourceString(23586) & i.ToString
						mnuRightClick.Items.Add(crndListItem)

						If DeptRoleLink.Contains(Depts(i)) Then
							' The property named by the resource string is read late-bound. When
							' it returns Nothing, the department gets no role submenu.
							If CallByName(DeptRoleLink(Depts(i)), GetResourceString(302632), CallType.Get) IsNot Nothing Then
								arrRoleList = New List(Of System.Windows.Forms.ToolStripItem)
								For Each sRoleName In CallByName(DeptRoleLink(Depts(i)), GetResourceString(302632), CallType.Get)
									' A result of -1 skips the role. Other results index
									' mcolRoleText/mcolRoleFill, which RefreshRoleDetailsLinked
									' sizes.
									iRoleIndex = GetRoleIndex(sRoleName)
									If iRoleIndex <> -1 Then
										crndRowItem = New System.Windows.Forms.ToolStripMenuItem(sRoleName, Nothing, AddressOf tsmiRole_Click)
										crndRowItem.ForeColor = mcolRoleText(iRoleIndex)
										crndRowItem.BackColor = mcolRoleFill(iRoleIndex)
										crndRowItem.Tag = iRoleIndex
										' The name holds the department index and then the role
										' index, for example department 2, role 5.
										crndRowItem.Name = GetResourceString(302658) & i.ToString & GetResourceString(32762) & iRoleIndex.ToString
										arrRoleList.Add(crndRowItem)
									End If
								Next
								mnuRightClick.Items.AddRange(arrRoleList.ToArray)
								crndListItem.DropDownItems.AddRange(arrRoleList.ToArray)
							End If
						End If
					Next i
				Else
					' An empty array adds no submenu, only the separator.
					If Depts.Length > 0 Then
						ctypDeptsMenu = New System.Windows.Forms.ToolStripMenuItem(CStr(GetResourceString(302606)), Nothing, Nothing, CStr(GetResourceString(302558)))
						mnuRightClick.Items.Add(ctypDeptsMenu)

						For i = 0 To Depts.Length - 1
							crndListItem = New System.Windows.Forms.ToolStripMenuItem(Depts(i), Nothing, AddressOf tsmiDept_Click)
							crndListItem.ForeColor = mcolDeptText(i)
							crndListItem.BackColor = mcolDeptFill(i)
							crndListItem.Tag = i
							crndListItem.Name = GetResourceString(23586) & i.ToString
							ctypDeptsMenu.DropDownItems.Add(crndListItem)

							If DeptRoleLink.Contains(Depts(i)) Then
								If CallByName(DeptRoleLink(Depts(i)), GetResourceString(302632), CallType.Get) IsNot Nothing Then
									arrRoleList = New List(Of System.Windows.Forms.ToolStripItem)
									For Each sRoleName In CallByName(DeptRoleLink(Depts(i)), GetResourceString(302632), CallType.Get)
										iRoleIndex = GetRoleIndex(sRoleName)
										If iRoleIndex <> -1 Then
											crndRowItem = New System.Windows.Forms.ToolStripMenuItem(sRoleName, Nothing, AddressOf tsmiRole_Click)
											crndRowItem.ForeColor = mcolRoleText(iRoleIndex)
											crndRowItem.BackColor = mcolRoleFill(iRoleIndex)
											crndRowItem.Tag = iRoleIndex
											crndRowItem.Name = GetResourceString(302658) & i.ToString & GetResourceString(32762) & iRoleIndex.ToString
											arrRoleList.Add(crndRowItem)
										End If
									Next
									mnuRightClick.Items.AddRange(arrRoleList.ToArray)
									crndListItem.DropDownItems.AddRange(arrRoleList.ToArray)
								End If
							End If
						Next i
					End If
				End If

			End If
		End With
	End Sub

	''' <summary>
	''' The colour lists must not be Nothing here, since .Count is read on them. A missing entry
	''' falls back to black text and white fill.
	''' </summary>
	Public Sub RefreshRoleDetailsLinked(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
		'DESCRIPTION:   This sub will now fill the top toolbar with a list of available roles the current user has available to them.
		Dim numSeparator As System.Windows.Forms.ToolStripSeparator
		Dim crndListItem As System.Windows.Forms.ToolStripMenuItem
		Dim i As Integer
		Dim colHeaderItems As List(Of ToolStripItem)
		Dim roleValidItems As List(Of ToolStripItem)
		Dim roleInvalidItems As List(Of ToolStripItem)

		'28/07/12: Clear down all previous entries so there isnt any mixing and matching
		msRoleList.Clear()

		' An empty Roles list leaves msRoleList cleared, but the colour arrays and the old menu
		' items stay as they were.
		If Roles.Count > 0 Then
			'07/10/14: Use Clone rather than straight equals
			msRoleList = Clone(Of List(Of RoleInfo))(Roles)

			'Second pass (loop) add all the Role(s) information to the Module properties
			ReDim mbRoleVisible(Roles.Count - 1)		'16/11/12: Add this array explicitly for the counting of visible roles - can't use DeptDetails count due to "restricted data"
			' These are sized to Roles.Count, so Tag values from 0 to Count-1 are always valid
			' indexes.
			ReDim mcolRoleText(Roles.Count - 1)
			ReDim mcolRoleFill(Roles.Count - 1)

			For i = 0 To Roles.Count - 1
				mbRoleVisible(i) = True

				'07/10/14: Use Clone rather than straight equals
				'27/09/08, 02/09/08, 22/08/07, 17/08/07: Create each of the barred arrays for the number of Roles within the Company
				msRoleList(i) = Clone(Of RoleInfo)(Roles(i))

				'27/09/08, 02/09/08, 22/08/07: first, set the bar details and visibility respectively
				'16/12/09, 12/09/09: display users Color details if required
				'1/10/09: Get the Users Department and Role Color details, do not read restricted col(s) in
				If i < RoleTextColours.Count Then
					mcolRoleText(i) = RoleTextColours(i)
				Else
					mcolRoleText(i) = Color.Black
				End If

				If i < RoleFillColours.Count Then
					mcolRoleFill(i) = RoleFillColours(i)
				Else
					mcolRoleFill(i) = Color.White
				End If
			Next i


			'13/05/12: Now set up the right click options to add all the individual Roles - there may be clearer code to do this but it would
			'          take more tracking data, so I am simply trying to organise from scratch
			'13/05/12: This is the command button and the quick column access menu section 
			'13/05/12: This is the command button access menu section
			'13/06/13: Now remove all toolstrip items that have the first character of 1
			For i = mnuRightClick.Items.Count - 1 To 0 Step -1
				' This removes the "1" separator, the "111" Not Rostered item and every "1"&index
				' role item from the last call.
				If mnuRightClick.Items(i).Name.Substring(0, 1) = "1" Then
					mnuRightClick.Items.RemoveAt(i)
				End If
			Next

			'04/02/14: Create the array to hold all the Roles for removal when the date changes.
			colHeaderItems = New List(Of ToolStripItem)
			numSeparator = New System.Windows.Forms.ToolStripSeparator
			numSeparator.Name = "1"
			colHeaderItems.Add(numSeparator)

			'06/06/12, 13/05/12: Now provide the Not Rostered option to each of the role menus
			crndListItem = New System.Windows.Forms.ToolStripMenuItem("Not Rostered", Nothing, AddressOf tsmiRole_Click)
			' A Tag of -1 tells tsmiRole_Click that no role was chosen.
			crndListItem.Tag = -1
			crndListItem.Name = "111"
			' Not Rostered is hidden while mbForceRoleSelect is True.
			crndListItem.Visible = mbForceRoleSelect = False
			colHeaderItems.Add(crndListItem)

			'05/02/10: Removed the "make visible and do not rearrange" options from the menu strip list
			''22/01/10: Re-organise the right click menu to group roles which do not directly impact on time and wages at the top of the list
			'04/02/14: Re-work this to create all three possible sets
			roleInvalidItems = New List(Of ToolStripItem)
			roleValidItems = New List(Of ToolStripItem)
			' The Tag stays the index into Roles even when linked roles are skipped, so the
			' indexes on the shown items can have gaps.
			For i = 0 To Roles.Count - 1
				'02/06 - Ignore any uncontrolled roles
				If RoleDeptLink.Contains(Roles(i).Name) = False Then
					'13/05/12: Now create each of the Role context menu (eg not rostered, hours, overtime, off etc) - Just code it
					'          all plain and easy to see what we are doing here
					crndListItem = New System.Windows.Forms.ToolStripMenuItem(Roles(i).Name, Nothing, AddressOf tsmiRole_Click)
					crndListItem.ForeColor = mcolRoleText(i)
					crndListItem.BackColor = mcolRoleFill(i)
					crndListItem.Tag = i
					crndListItem.Name = "1" & i.ToString

					'04/02/14: Sort this into either the ValidRole or InvalidRole lists
					If SiteSettings.Allowances.IndexOf(Roles(i).Name) <> -1 Then
						roleValidItems.Add(crndListItem)
					Else
						roleInvalidItems.Add(crndListItem)
					End If
				End If
			Next i

			colHeaderItems.AddRange(roleValidItems)
			' The divider is only added when both groups have items, so it never sits at an edge.
			If roleValidItems.Count > 0 AndAlso roleInvalidItems.Count > 0 Then
				'04/02/14: Insert a divider between any of the SORTED role collections
				numSeparator = New System.Windows.Forms.ToolStripSeparator
				numSeparator.Name = "4"
				colHeaderItems.Add(numSeparator)
			End If
			colHeaderItems.AddRange(roleInvalidItems)
			' The final order is separator, Not Rostered, allowance roles, divider, then other
			' roles, all added in one call.
			mnuRightClick.Items.AddRange(colHeaderItems.ToArray)
		End If
	End Sub

	''' <summary>
	''' This matches RefreshRoleDetailsLinked, but it lists every role and does not split allowance
	''' roles from the others.
	''' </summary>
	Private Sub RefreshRoleDetails(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
		'DESCRIPTION:   This sub will now fill the top toolbar with a list of available roles the current user has available to them.
		Dim numSeparator As System.Windows.Forms.ToolStripSeparator
		Dim crndListItem As System.Windows.Forms.ToolStripMenuItem
		Dim i As Integer
		Dim j As Integer

		'28/07/12: Clear down all previous entries so there isnt any mixing and matching
		msRoleList.Clear()

		If Roles.Count > 0 Then
			'First pass (loop) add the Role(s) available to the Company (must be > 0)
			For i = 0 To Roles.Count - 1
				' The caller's RoleInfo objects are stored here, not clones.
				msRoleList.Add(Roles(i))
			Next i


			'Second pass (loop) add all the Role(s) information to the Module properties
			ReDim mbRoleVisible(Roles.Count - 1)		'16/11/12: Add this array explicitly for the counting of visible roles - can't use DeptDetails count due to "restricted data"
			ReDim mcolRoleText(Roles.Count - 1)
			ReDim mcolRoleFill(Roles.Count - 1)

			For i = 0 To Roles.Count - 1
				mbRoleVisible(i) = True
				'27/09/08, 02/09/08, 22/08/07, 17/08/07: Create each of the barred arrays for the number of Roles within the Company
				msRoleList(i) = Roles(i)

				'27/09/08, 02/09/08, 22/08/07: first, set the bar details and visibility respectively
				'16/12/09, 12/09/09: display users Color details if required
				'1/10/09: Get the Users Department and Role Color details, do not read restricted col(s) in
				If i < RoleTextColours.Count Then
					mcolRoleText(i) = RoleTextColours(i)
				Else
					mcolRoleText(i) = Color.Black
				End If

				If i < RoleFillColours.Count Then
					mcolRoleFill(i) = RoleFillColours(i)
				Else
					mcolRoleFill(i) = Color.White
				End If
			Next i


			'13/05/12: Now set up the right click options to add all the individual Roles - there may be clearer code to do this but it would
			'          take more tracking data, so I am simply trying to organise from scratch
			'13/05/12: This is the command button and the quick column access menu section 
			'13/05/12: This is the command button access menu section
			'13/06/13: Now remove all toolstrip items that have the first character of 1
			For i = mnuRightClick.Items.Count - 1 To 0 Step -1
				' The same "1" prefix rule as the linked version, so either builder clears the
				' other's role items.
				If mnuRightClick.Items(i).Name.Substring(0, 1) = "1" Then
					mnuRightClick.Items.RemoveAt(i)
				End If
			Next

			numSeparator = New System.Windows.Forms.ToolStripSeparator
			numSeparator.Name = "1"
			mnuRightClick.Items.Add(numSeparator)

			'06/06/12, 13/05/12: Now provide the Not Rostered option to each of the role menus
			crndListItem = New System.Windows.Forms.ToolStripMenuItem("Not Rostered", Nothing, AddressOf tsmiRole_Click)
			crndListItem.Tag = -1
			crndListItem.Name = "111"
			' Not Rostered is hidden while mbForceRoleSelect is True.
			crndListItem.Visible = mbForceRoleSelect = False
			mnuRightClick.Items.Add(crndListItem)

			'05/02/10: Removed the "make visible and do not rearrange" options from the menu strip list
			For j = 0 To Roles.Count - 1
				crndListItem = New System.Windows.Forms.ToolStripMenuItem(Roles(j).Name, Nothing, AddressOf tsmiRole_Click)
				crndListItem.ForeColor = mcolRoleText(j)
				crndListItem.BackColor = mcolRoleFill(j)
				' The Tag is the index into Roles and the role colour arrays.
				crndListItem.Tag = j
				crndListItem.Name = "1" & j.ToString

				'13/05/12: Now create each of the Role context menu (eg not rostered, hours, overtime, off etc) - Just code it
				'          all plain and easy to see what we are doing here
				mnuRightClick.Items.Add(crndListItem)
			Next j
		End If
	End Sub

#End Region

End Class
End Namespace
