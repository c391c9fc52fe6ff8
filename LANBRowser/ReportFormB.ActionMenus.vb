' Builds the form's two action menus, Actions_Top and ToolsMenu, so that the commands offered fit
' the current ReportType. CreateUserMenu empties both menus and upper-cases ReportType. A single
' Select Case then adds entries in pairs, one to each menu, both pointing at the same handler.
' Some pairs are gated by Haspermissions with a ChangePerms value, and submenus are built once and
' cloned so that each menu owns its own copy. Every path then runs GetToolsList and appends a
' fresh clone of mytools_main to both menus, so the tools list ends each menu.
Imports System.Resources
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO
Imports System.BitConverter
Imports System.Threading.timer
Imports System.Text.RegularExpressions
Imports System.Management
Imports Microsoft.Win32
Imports ADODB
Partial Public Class ReportFormB : Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Rebuilds both menus from scratch on each call, so running it again after ReportType changes
    ''' leaves no entries from the previous report. The order of the Add calls sets the order of
    ''' entries, and the two menus do not always list the same entries in the same order.
    ''' </summary>
    Private Sub CreateUserMenu()
        ' These two Clear calls give every branch a clean start. The Clear calls repeated inside
        ' single branches act on menus that are already empty and change nothing. The IIS and
        ' EVENTLOG branches have no Clear of their own and depend on these alone.
        ToolsMenu.MenuItems.Clear()
        Actions_Top.MenuItems.Clear()
        ' ToUpper makes the match case-insensitive: a ReportType of "Local Users" becomes "LOCAL
        ' USERS" and selects that branch. Some reports are accepted under two spellings in one
        ' Case, such as "LOCALGROUPS" and "LOCAL GROUPS". Any value that matches no label falls
        ' through to Case Else.
        Select Case ReportType.ToUpper
            ' This branch wires ModifyUsers, DeleteUserS, EnableUsers, DisableUsers and
            ' ResetPWUsers, whereas the local and domain user branches use ModifyUser, DeleteUser
            ' and the other singular handlers. Only Modify, Delete and Reset Password are gated
            ' here.
            Case "USERS"
                Actions_Top.MenuItems.Clear()
                ' Each gated pair goes into both menus or into neither, so the two menus always
                ' agree on what the same right allows.
                If Haspermissions(ChangePerms.Modifyusers) Then
                    ' The & in a caption marks the next letter as the keyboard access key, so
                    ' "&Modify User" is reached with M while the menu is open.
                    Actions_Top.MenuItems.Add("&Modify User", AddressOf ModifyUsers)
                    ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyUsers)
                End If

                If Haspermissions(ChangePerms.Deleteusers) Then
                    Actions_Top.MenuItems.Add("&Delete User", AddressOf DeleteUserS)
                    ToolsMenu.MenuItems.Add("&Delete", AddressOf DeleteUserS)
                End If
                ' Enable and Disable are added for any user, whatever rights Haspermissions
                ' reports.
                Actions_Top.MenuItems.Add("&Enable User", AddressOf EnableUsers)
                ToolsMenu.MenuItems.Add("&Enable", AddressOf EnableUsers)
                Actions_Top.MenuItems.Add("D&isable User", AddressOf DisableUsers)
                ToolsMenu.MenuItems.Add("&Disable", AddressOf DisableUsers)
                ' In this branch Rename is not tied to any right, and it uses RenameGENUser as its
                ' handler.
                Actions_Top.MenuItems.Add("Rena&me", AddressOf RenameGENUser)
                ToolsMenu.MenuItems.Add("Rena&me", AddressOf RenameGENUser)
                ' Reset Password checks the Resetpasswords right, which is separate from the
                ' modify and delete rights above.
                If Haspermissions(ChangePerms.Resetpasswords) Then
                    Actions_Top.MenuItems.Add("&Reset Password", AddressOf ResetPWUsers)
                    ToolsMenu.MenuItems.Add("&Reset Password", AddressOf ResetPWUsers)
                End If
                ' Unlock account and Add to Favorites are added unconditionally, after all the
                ' gated entries.
                Actions_Top.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                ToolsMenu.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' With none of the checked rights, this branch leaves four entries in each menu
            ' (Enable, Disable, Unlock account and Add to Favorites), followed by the tools clone
            ' that is appended after End Select.
            Case "LOCAL USERS"
                Actions_Top.MenuItems.Clear()
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Actions_Top.MenuItems.Add("&Modify User", AddressOf ModifyUser)
                    ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyUser)
                End If
                If Haspermissions(ChangePerms.Deleteusers) Then
                    Actions_Top.MenuItems.Add("&Delete User", AddressOf DeleteUser)
                    ToolsMenu.MenuItems.Add("&Delete", AddressOf DeleteUser)
                End If
                Actions_Top.MenuItems.Add("&Enable User", AddressOf EnableUser)
                ToolsMenu.MenuItems.Add("&Enable", AddressOf EnableUser)
                Actions_Top.MenuItems.Add("D&isable User", AddressOf DisableUser)
                ToolsMenu.MenuItems.Add("&Disable", AddressOf DisableUser)

                If Haspermissions(ChangePerms.Resetpasswords) Then
                    Actions_Top.MenuItems.Add("&Reset Password", AddressOf ResetPWUser)
                    ToolsMenu.MenuItems.Add("&Reset Password", AddressOf ResetPWUser)
                End If
                ' One Modifyusers check covers six pairs: logon script, profile path, expire and
                ' unexpire password, and granting and removing dial-in access.
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Actions_Top.MenuItems.Add("&Change Script", AddressOf ChgScriptUser)
                    ToolsMenu.MenuItems.Add("&Change Script", AddressOf ChgScriptUser)
                    Actions_Top.MenuItems.Add("Cha&nge profile path", AddressOf ChgProfilePathUser)
                    ToolsMenu.MenuItems.Add("Cha&nge profile path", AddressOf ChgProfilePathUser)
                    Actions_Top.MenuItems.Add("E&xpire password", AddressOf ChgUserExpirePassword)
                    ToolsMenu.MenuItems.Add("E&xpire password", AddressOf ChgUserExpirePassword)
                    Actions_Top.MenuItems.Add("Unex&pire password", AddressOf ChgUserUnExpirePassword)
                    ToolsMenu.MenuItems.Add("Unex&pire password", AddressOf ChgUserUnExpirePassword)
                    Actions_Top.MenuItems.Add("Gr&ant Dialin Access", AddressOf ChgDomUserGrantDialin)
                    ToolsMenu.MenuItems.Add("Gr&ant Dialin Access", AddressOf ChgDomUserGrantDialin)
                    Actions_Top.MenuItems.Add("Remo&ve Dialin Access", AddressOf ChgDomUserdenyDialin)
                    ToolsMenu.MenuItems.Add("Remo&ve Dialin Access", AddressOf ChgDomUserdenyDialin)
                End If
                Actions_Top.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                ToolsMenu.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                ' Rename is checked against Modifyusers apart from the block above, so it lands
                ' after Unlock account rather than among the other modify entries.
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Actions_Top.MenuItems.Add("Re&name", AddressOf RenameLocalUser)
                    ToolsMenu.MenuItems.Add("Re&name", AddressOf RenameLocalUser)
                End If
                ' Both submenus exist only for users with the modify right; without it, neither
                ' Home Directories nor Terminal Services appears in either menu.
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Dim HomeDirmenu1 As System.Windows.Forms.MenuItem
                    Dim HomeDirmenu2 As System.Windows.Forms.MenuItem
                    HomeDirmenu1 = New MenuItem
                    HomeDirmenu1.Text = "Home Directories"
                    HomeDirmenu1.MenuItems.Add("Home Drive", AddressOf ChgHomeDirDriveUser)
                    HomeDirmenu1.MenuItems.Add("Home Directory", AddressOf ChgHomeDirectoryUser)
                    ' A MenuItem can belong to only one parent menu, so the submenu is cloned.
                    ' CloneMenu carries over the child items and their handlers, and the original
                    ' and the copy go to different menus.
                    HomeDirmenu2 = HomeDirmenu1.CloneMenu()
                    ToolsMenu.MenuItems.Add(HomeDirmenu2)
                    Actions_Top.MenuItems.Add(HomeDirmenu1)

                    Dim TermServMenu1 As System.Windows.Forms.MenuItem
                    Dim TermServMenu2 As System.Windows.Forms.MenuItem
                    ' Groups the seven Terminal Services settings under one parent entry; each
                    ' child item calls its own handler.
                    TermServMenu1 = New MenuItem
                    TermServMenu1.Text = "Terminal Services"
                    TermServMenu1.MenuItems.Add("Profile Path", AddressOf TermServ_Profpath)
                    TermServMenu1.MenuItems.Add("Home Drive", AddressOf TermServ_Homedrive)
                    TermServMenu1.MenuItems.Add("Home Directory", AddressOf TermServ_homedir)
                    TermServMenu1.MenuItems.Add("Initial Program", AddressOf TermServ_StartProgram)
                    TermServMenu1.MenuItems.Add("Initial Program working directory", AddressOf TermServ_StartProgramInitialDirectory)
                    TermServMenu1.MenuItems.Add("Allow Terminal Services access", AddressOf AllowTSAccess)
                    TermServMenu1.MenuItems.Add("Deny Terminal Services access", AddressOf DisAllowTSAccess)
                    TermServMenu2 = TermServMenu1.CloneMenu()
                    ' Here the original goes to ToolsMenu and the clone to Actions_Top, the
                    ' reverse of the Home Directories arrangement above; both copies hold the same
                    ' seven entries.
                    ToolsMenu.MenuItems.Add(TermServMenu1)
                    Actions_Top.MenuItems.Add(TermServMenu2)
                End If
                ' Add to Favorites comes last among the report entries, just before the tools
                ' clone.
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Serves both the domain user list and the single-user properties view. The entries
            ' match the local user branch with two differences: Rename (RenameDomainUser) joins
            ' Modify under the first check, and Move is offered for the list only.
            Case "DOMAINUSERS", "DOMAIN USER PROPERTIES"
                Actions_Top.MenuItems.Clear()
                ' Example: ReportType "DomainUsers" with the modify right but not the delete or
                ' reset rights gives Actions_Top, in order: Modify User, Rename, Enable User,
                ' Disable User, Change Script, Change profile path, Expire password, Unexpire
                ' password, Grant Dialin Access, Remove Dialin Access, Unlock account, Move, Home
                ' Directories, Terminal Services, Add to Favorites, then the tools clone.
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Actions_Top.MenuItems.Add("&Modify User", AddressOf ModifyUser)
                    ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyUser)
                    Actions_Top.MenuItems.Add("Rena&me", AddressOf RenameDomainUser)
                    ToolsMenu.MenuItems.Add("Rena&me", AddressOf RenameDomainUser)
                End If
                If Haspermissions(ChangePerms.Deleteusers) Then
                    Actions_Top.MenuItems.Add("&Delete User", AddressOf DeleteUser)
                    ToolsMenu.MenuItems.Add("&Delete", AddressOf DeleteUser)

                End If
                ' As in the local branch, Enable and Disable are not gated.
                Actions_Top.MenuItems.Add("&Enable User", AddressOf EnableUser)
                ToolsMenu.MenuItems.Add("&Enable", AddressOf EnableUser)
                Actions_Top.MenuItems.Add("D&isable User", AddressOf DisableUser)
                ToolsMenu.MenuItems.Add("&Disable", AddressOf DisableUser)
                If Haspermissions(ChangePerms.Resetpasswords) Then
                    Actions_Top.MenuItems.Add("&Reset Password", AddressOf ResetPWUser)
                    ToolsMenu.MenuItems.Add("&Reset Password", AddressOf ResetPWUser)
                End If
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Actions_Top.MenuItems.Add("&Change Script", AddressOf ChgScriptUser)
                    ToolsMenu.MenuItems.Add("&Change Script", AddressOf ChgScriptUser)
                    Actions_Top.MenuItems.Add("Cha&nge profile path", AddressOf ChgProfilePathUser)
                    ToolsMenu.MenuItems.Add("Cha&nge profile path", AddressOf ChgProfilePathUser)
                    Actions_Top.MenuItems.Add("E&xpire password", AddressOf ChgUserExpirePassword)
                    ToolsMenu.MenuItems.Add("E&xpire password", AddressOf ChgUserExpirePassword)
                    Actions_Top.MenuItems.Add("Unex&pire password", AddressOf ChgUserUnExpirePassword)
                    ToolsMenu.MenuItems.Add("Unex&pire password", AddressOf ChgUserUnExpirePassword)
                    Actions_Top.MenuItems.Add("Gr&ant Dialin Access", AddressOf ChgDomUserGrantDialin)
                    ToolsMenu.MenuItems.Add("Gr&ant Dialin Access", AddressOf ChgDomUserGrantDialin)
                    Actions_Top.MenuItems.Add("Remo&ve Dialin Access", AddressOf ChgDomUserdenyDialin)
                    ToolsMenu.MenuItems.Add("Remo&ve Dialin Access", AddressOf ChgDomUserdenyDialin)
                End If
                ' Unlock account is offered regardless of rights and comes before the Move and
                ' submenu entries.
                Actions_Top.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                ToolsMenu.MenuItems.Add("Unloc&k account", AddressOf UnlocAcct)
                ' The string is compared again because this branch covers two report types. The
                ' list view gets Move, and the check on the modify right is not applied to it. The
                ' properties view adds nothing here, since its Rename entry is added above.
                If ReportType.ToUpper = "DOMAINUSERS" Then
                    Actions_Top.MenuItems.Add("M&ove", AddressOf DomainUser_Move)
                    ToolsMenu.MenuItems.Add("M&ove", AddressOf DomainUser_Move)
                End If
                If Haspermissions(ChangePerms.Modifyusers) Then
                    Dim HomeDirmenu1 As System.Windows.Forms.MenuItem
                    Dim HomeDirmenu2 As System.Windows.Forms.MenuItem
                    HomeDirmenu1 = New MenuItem
                    HomeDirmenu1.Text = "Home Directories"
                    HomeDirmenu1.MenuItems.Add("Home Drive", AddressOf ChgHomeDirDriveUser)
                    HomeDirmenu1.MenuItems.Add("Home Directory", AddressOf ChgHomeDirectoryUser)
                    ' Same clone arrangement as in the local user branch, for the same one-parent
                    ' rule.
                    HomeDirmenu2 = HomeDirmenu1.CloneMenu()
                    ToolsMenu.MenuItems.Add(HomeDirmenu2)
                    Actions_Top.MenuItems.Add(HomeDirmenu1)

                    Dim TermServMenu1 As System.Windows.Forms.MenuItem
                    Dim TermServMenu2 As System.Windows.Forms.MenuItem
                    TermServMenu1 = New MenuItem
                    TermServMenu1.Text = "Terminal Services"
                    TermServMenu1.MenuItems.Add("Profile Path", AddressOf TermServ_Profpath)
                    TermServMenu1.MenuItems.Add("Home Drive", AddressOf TermServ_Homedrive)
                    TermServMenu1.MenuItems.Add("Home Directory", AddressOf TermServ_homedir)
                    TermServMenu1.MenuItems.Add("Initial Program", AddressOf TermServ_StartProgram)
                    TermServMenu1.MenuItems.Add("Initial Program working directory", AddressOf TermServ_StartProgramInitialDirectory)
                    TermServMenu1.MenuItems.Add("Allow Terminal Services access", AddressOf AllowTSAccess)
                    TermServMenu1.MenuItems.Add("Deny Terminal Services access", AddressOf DisAllowTSAccess)
                    TermServMenu2 = TermServMenu1.CloneMenu()
                    ToolsMenu.MenuItems.Add(TermServMenu1)
                    Actions_Top.MenuItems.Add(TermServMenu2)
                End If
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Disk reports get Explore and Send to DEVWatch with no permission checks. The menus
            ' order them differently: Actions_Top lists Explore, Send, Favorites, while ToolsMenu
            ' lists Send, Explore, Favorites.
            Case "DISK INFORMATION"
                Actions_Top.MenuItems.Clear()

                Actions_Top.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Both spellings of the local group report share this branch. All five group commands
            ' sit behind Modifygroups, so without that right each menu holds only Add to Favorites
            ' plus the tools clone. Delete and Rename call the same handlers as the group
            ' information report.
            Case "LOCALGROUPS", "LOCAL GROUPS"
                Actions_Top.MenuItems.Clear()
                If Haspermissions(ChangePerms.Modifygroups) Then
                    Actions_Top.MenuItems.Add("&Modify", AddressOf ModifyLocalGroups)
                    Actions_Top.MenuItems.Add("&Delete", AddressOf DeleteGlobalGroups)
                    Actions_Top.MenuItems.Add("&Rename", AddressOf RenameGlobalGroups)
                    Actions_Top.MenuItems.Add("Add &to group", AddressOf Addtogroup)
                    Actions_Top.MenuItems.Add("&Remove from group", AddressOf RemoveFromgroup)
                End If
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ' The same right is checked a second time to fill ToolsMenu, so Actions_Top
                ' receives all of its entries before ToolsMenu gets any.
                If Haspermissions(ChangePerms.Modifygroups) Then
                    ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyLocalGroups)
                    ToolsMenu.MenuItems.Add("&Delete", AddressOf DeleteGlobalGroups)
                    ToolsMenu.MenuItems.Add("&Rename", AddressOf RenameGlobalGroups)
                    ToolsMenu.MenuItems.Add("Add &to group", AddressOf Addtogroup)
                    ToolsMenu.MenuItems.Add("&Remove from group", AddressOf RemoveFromgroup)
                End If
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Unlike the local group branch, this one offers Move and has no Add to group or
            ' Remove from group entries. Delete shares the single Modifygroups check with Modify,
            ' Rename and Move.
            Case "GROUPINFORMATION"
                Actions_Top.MenuItems.Clear()
                If Haspermissions(ChangePerms.Modifygroups) Then
                    Actions_Top.MenuItems.Add("&Modify", AddressOf ModifyGlobalGroups)
                    Actions_Top.MenuItems.Add("&Rename", AddressOf RenameGlobalGroups)
                    Actions_Top.MenuItems.Add("M&ove", AddressOf MoveGlobalGroups)
                    ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyGlobalGroups)
                    ToolsMenu.MenuItems.Add("&Rename", AddressOf RenameGlobalGroups)
                    ToolsMenu.MenuItems.Add("M&ove", AddressOf MoveGlobalGroups)


                    Actions_Top.MenuItems.Add("&Delete", AddressOf DeleteGlobalGroups)
                    ToolsMenu.MenuItems.Add("&Delete", AddressOf DeleteGlobalGroups)
                End If
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Disconnect is added without any permission check.
            Case "CONNECTIONINFORMATION"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Disconnect", AddressOf DisconectUser)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                ToolsMenu.MenuItems.Add("&Disconnect", AddressOf DisconectUser)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' The five IIS control entries (Browse, Start, Stop, Pause and Continue) are each
            ' paired across both menus and are not gated.
            Case "IIS", "IIS INFORMATION"
                ToolsMenu.MenuItems.Add("&Browse", AddressOf BrowseIIS)
                Actions_Top.MenuItems.Add("&Browse", AddressOf BrowseIIS)
                ToolsMenu.MenuItems.Add("&Start", AddressOf StartIIS)
                Actions_Top.MenuItems.Add("&Start", AddressOf StartIIS)
                ToolsMenu.MenuItems.Add("S&top", AddressOf StopIIS)
                Actions_Top.MenuItems.Add("S&top", AddressOf StopIIS)
                ToolsMenu.MenuItems.Add("&Pause", AddressOf PauseIIS)
                Actions_Top.MenuItems.Add("&Pause", AddressOf PauseIIS)
                ToolsMenu.MenuItems.Add("&Continue", AddressOf ContIIS)
                Actions_Top.MenuItems.Add("&Continue", AddressOf ContIIS)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case "EVENTLOG"
                ' Clear is offered for the event log with no Haspermissions check.
                ToolsMenu.MenuItems.Add("&Clear", AddressOf ClearEventlog)
                Actions_Top.MenuItems.Add("&Clear", AddressOf ClearEventlog)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Share reports offer New Share, Stop Share, Explore and Properties, none of them
            ' gated.
            Case "SHARE INFORMATION"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&New Share", AddressOf NewShare)
                Actions_Top.MenuItems.Add("&New Share", AddressOf NewShare)
                Actions_Top.MenuItems.Add("&Stop Share", AddressOf StopShare)
                ToolsMenu.MenuItems.Add("&Stop Share", AddressOf StopShare)
                Actions_Top.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("P&roperties", AddressOf Shareprops)
                Actions_Top.MenuItems.Add("P&roperties", AddressOf Shareprops)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Reports without actions of their own still receive the Favorites pair, so both menus
            ' hold at least that entry and the tools clone.
            Case "NETWORKINFORMATION"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case "OPENFILES"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

                ' Close File is listed after Send to DEVWatch in both menus.
                Actions_Top.MenuItems.Add("&Close File", AddressOf OcloseFile)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Close File", AddressOf OcloseFile)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Same Favorites-only result as the network report.
            Case "INSTALLEDAPPS"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case "PROGRAM SEARCH"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Scheduled jobs get Add and Delete. "&Add" and "&Add to Favorites" share the access
            ' key A in both menus.
            Case "SCHEDULEDJOBS"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add", AddressOf AddJob)
                ToolsMenu.MenuItems.Add("&Add", AddressOf AddJob)
                Actions_Top.MenuItems.Add("&Delete", AddressOf Deletejob)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Delete", AddressOf Deletejob)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case "LOGGEDONLOCALLY"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                ' Send Message is the only user-directed command in this branch, and it comes
                ' after Send to DEVWatch.
                ToolsMenu.MenuItems.Add("Send &Message", AddressOf SendMessageToUser)
                Actions_Top.MenuItems.Add("Send &Message", AddressOf SendMessageToUser)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Two labels lead to the same process entries. Actions_Top lists Kill, Start Process,
            ' Favorites, Send, while ToolsMenu lists Kill, Start Process, Favorites and then Send.
            Case "PROCESSINFORMATION", "PROCESSES"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Kill", AddressOf killprocess)
                ToolsMenu.MenuItems.Add("&Kill", AddressOf killprocess)
                Actions_Top.MenuItems.Add("&Start Process", AddressOf Startprocess)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Start Process", AddressOf Startprocess)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

            ' Service reports get seven control entries plus DEVWatch and Favorites, none of them
            ' gated. Remove and Modify appear in opposite orders in the two menus, and Add to
            ' Favorites comes before Send to DEVWatch in Actions_Top but after it in ToolsMenu.
            Case "SERVICES"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Stop", AddressOf StopService)
                ToolsMenu.MenuItems.Add("&Stop", AddressOf StopService)
                Actions_Top.MenuItems.Add("&Start", AddressOf StartService)
                ToolsMenu.MenuItems.Add("&Start", AddressOf StartService)
                Actions_Top.MenuItems.Add("&Pause", AddressOf PauseService)
                ToolsMenu.MenuItems.Add("&Pause", AddressOf PauseService)
                Actions_Top.MenuItems.Add("&Resume", AddressOf ResumeService)
                ToolsMenu.MenuItems.Add("&Resume", AddressOf ResumeService)
                Actions_Top.MenuItems.Add("&Restart", AddressOf RestartService)
                ToolsMenu.MenuItems.Add("&Restart", AddressOf RestartService)
                Actions_Top.MenuItems.Add("&Install", AddressOf InstallService)
                ToolsMenu.MenuItems.Add("&Install", AddressOf InstallService)
                Actions_Top.MenuItems.Add("&Remove", AddressOf RemoveService)
                Actions_Top.MenuItems.Add("&Modify", AddressOf ModifyService)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Modify", AddressOf ModifyService)
                ToolsMenu.MenuItems.Add("&Remove", AddressOf RemoveService)

                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' This branch and several after it also clear ToolsMenu. Both menus are already empty
            ' at this point, so the result is only the Favorites pair.
            Case "WMIQUERY"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case "DISPLAYHOTFIX"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            Case "SEARCHFORHOTFIX"
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' Both security report labels use Exploreit2 for Explore, not the Exploreit handler
            ' used by the disk, share and file content reports.
            Case "NTFSPERMS", "FILESECURITY"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                Actions_Top.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                ToolsMenu.MenuItems.Add("&Explore", AddressOf Exploreit2)
                Actions_Top.MenuItems.Add("&Explore", AddressOf Exploreit2)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            ' Same entries as the security reports, plus Send to DEVWatch added last.
            Case "FILEPROPERTIES"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                Actions_Top.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                ToolsMenu.MenuItems.Add("&Explore", AddressOf Exploreit2)
                Actions_Top.MenuItems.Add("&Explore", AddressOf Exploreit2)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
            ' File content adds Open with Notepad. Here Explore uses Exploreit, not the Exploreit2
            ' handler used by the two branches above.
            Case "FILECONTENT"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                Actions_Top.MenuItems.Add("&Properties", AddressOf ShowFileProps)
                ToolsMenu.MenuItems.Add("&Open with Notepad", AddressOf Notepadit)
                Actions_Top.MenuItems.Add("&Open with Notepad", AddressOf Notepadit)

                Actions_Top.MenuItems.Add("E&xplore", AddressOf Exploreit)
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("E&xplore", AddressOf Exploreit)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)

            Case "SEARCH REGISTRY"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            ' PING UTILITIES and SHUTDOWN are the only branches that add no Add to Favorites
            ' entry; this one offers Explore alone.
            Case "PING UTILITIES"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("E&xplore", AddressOf Exploreit)

            Case "REMOTETIME"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            Case "COMPLIANCE"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            ' CPU reports offer Processes, which calls ShowProcesses, alongside the DEVWatch and
            ' Favorites pairs.
            Case "CPU UTILIZATION"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Processes", AddressOf ShowProcesses)
                ToolsMenu.MenuItems.Add("&Processes", AddressOf ShowProcesses)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            ' Both terminal services labels get the same entries. Favorites is listed first,
            ' followed by the session commands Disconnect, Logoff and Send Message.
            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                Actions_Top.MenuItems.Add("&Disconnect", AddressOf DisconnectTermServ)
                Actions_Top.MenuItems.Add("&Logoff", AddressOf LogoffTermServ)
                Actions_Top.MenuItems.Add("&Send Message", AddressOf msgTermServ)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Disconnect", AddressOf DisconnectTermServ)
                ToolsMenu.MenuItems.Add("&Logoff", AddressOf LogoffTermServ)
                ToolsMenu.MenuItems.Add("&Send Message", AddressOf msgTermServ)

            Case "SYSTEM UPTIME"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
            ' Shutdown reports offer Abort and Send to DEVWatch only, with no Favorites entry.
            Case "SHUTDOWN"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()
                Actions_Top.MenuItems.Add("A&bort", AddressOf AbortShutdown)
                ToolsMenu.MenuItems.Add("A&bort", AddressOf AbortShutdown)
                ToolsMenu.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
                Actions_Top.MenuItems.Add("&Send to DEVWatch", AddressOf SendtoDW)
            Case "DOMAINCOMPUTERS", "COMPUTERS"
                Actions_Top.MenuItems.Clear()
                ToolsMenu.MenuItems.Clear()

                ' Only DOMAINCOMPUTERS gets Move. The Else is empty, so COMPUTERS ends up with Add
                ' to Favorites alone before the tools clone.
                If ReportType.ToUpper = "DOMAINCOMPUTERS" Then
                    Actions_Top.MenuItems.Add("M&ove", AddressOf DomainComputer_Move)
                    ToolsMenu.MenuItems.Add("M&ove", AddressOf DomainComputer_Move)
                Else
                End If


                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)

            Case Else
                ' An unmatched ReportType is shown in a modal message box that blocks until it is
                ' dismissed. The method then still builds a fallback of Explore and Add to
                ' Favorites, so neither menu is left with only the tools clone.
                MsgBox("CreateuserMenu ReportType " & ReportType & " not found")
                Actions_Top.MenuItems.Clear()
                Actions_Top.MenuItems.Add("E&xplore", AddressOf Exploreit)

                Actions_Top.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
                ToolsMenu.MenuItems.Add("E&xplore", AddressOf Exploreit)
                ToolsMenu.MenuItems.Add("&Add to Favorites", AddressOf AddFavorite)
        End Select

        ' GetToolsList runs after the report entries and before mytools_main is cloned, so the
        ' clones reflect mytools_main as it stands once that call returns.
        GetToolsList()
        ' mytools_main is not added directly here. Each menu gets its own clone because a MenuItem
        ' can have only one parent, and this clone is the last entry in both menus.
        ToolsMenu.MenuItems.Add(mytools_main.CloneMenu)

        Actions_Top.MenuItems.Add(mytools_main.CloneMenu)

    End Sub
#End Region

End Class
