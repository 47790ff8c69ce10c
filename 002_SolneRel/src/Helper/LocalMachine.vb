Namespace Helper
''' <summary>
''' Local Windows System Helper Class
''' To help administrators create/manage groups and users in their local machine
''' 
''' Date: 08 - 02 - 2013
''' </summary>
''' <remarks></remarks>
Public Class LocalMachine

    ''' <summary>
    ''' Every public method returns a String: exactly this value on success, otherwise a fixed text
    ''' below or an exception message. Callers must compare against this value, since any other
    ''' string means the step did not complete.
    ''' </summary>
    Private Shared _operationSuccess As String = "success"
    Private Shared _operationFailed As String = "failed"
    Private Shared _operationUserNotExist As String = "Can not found the specified user"
    Private Shared _operationGroupNotExist As String = "Can not found the specified group"

    ''' <summary>
    ''' Return: Instance of DirectoryEntry, will be used to build user/group operations
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalMachineEntry() As DirectoryServices.DirectoryEntry
        Dim directoryEntry As DirectoryServices.DirectoryEntry = Nothing
        Try
            Dim path As String = "WinNT://" & Environment.MachineName & ",computer"
            directoryEntry = New DirectoryServices.DirectoryEntry(path)
        Catch
            ' Callers treat Nothing as "machine not reachable" and skip the operation, returning
            ' _operationFailed.
            directoryEntry = Nothing
        End Try
        Return directoryEntry
    End Function

    ''' <summary>
    ''' identity: It must sysbol_name, no space allowed
    ''' </summary>
    ''' <param name="userIdentity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UserExist(ByVal userIdentity As String) As Boolean
        ' Each check opens its own machine entry, so it can be called on its own outside any other
        ' operation.
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As Boolean = False
        If directoryEntry IsNot Nothing Then
            Try
                ' Children.Find throws when no child matches, so the Catch below is the usual
                ' not-found path, not only an error path.
                If directoryEntry.Children.Find(userIdentity, "user") IsNot Nothing Then
                    result = True
                End If
            Catch
                result = False
            End Try
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' identity:It must symbol_name, no space allowed
    ''' </summary>
    ''' <param name="groupIdentity">identity</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GroupExist(ByVal groupIdentity As String) As Boolean
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As Boolean = False
        If directoryEntry IsNot Nothing Then
            Try
                If directoryEntry.Children.Find(groupIdentity, "group") IsNot Nothing Then
                    result = True
                End If
            Catch
                result = False
            End Try
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()

        Return result
    End Function

    ''' <summary>
    ''' Operation:
    ''' Adding:User -> member of a Group
    ''' Condition: user and group must be existed
    ''' Result:Process Item At the End:
    ''' Flag Result: DOESN'T_MATTERT
    ''' Success: Operation_Success
    ''' Failed: Message of Exceptions
    ''' </summary>
    ''' <param name="groupIdentity">symbol_name</param>
    ''' <param name="userIdentity">symbol_name</param>
    ''' <returns>Process Item At the End</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateGroupAndAddUserToGroup(ByVal groupIdentity As String, ByVal groupDescription As String, ByVal userIdentity As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            'Step1: Check user status
            If UserExist(userIdentity) Then
                'Step2: Create Group
                result = CreateGroup(groupIdentity, groupDescription)
                'Step3: Check group status
                If result = _operationSuccess Then
                    ' The group is looked up again after creation so the membership step only runs
                    ' on a group that can be found.
                    If GroupExist(groupIdentity) Then
                        Try
                            Dim groupEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(groupIdentity, "group")
                            Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                            ' The WinNT group "Add" method takes the member's ADsPath string, not
                            ' the DirectoryEntry itself.
                            groupEntry.Invoke("Add", New Object() {userEntry.Path.ToString()})
                            groupEntry.CommitChanges()
                            result = _operationSuccess
                            groupEntry.Close()
                            groupEntry.Dispose()
                            userEntry.Close()
                            userEntry.Dispose()
                        Catch ex As Exception
                            result = ex.Message
                        End Try
                    Else
                        result = _operationGroupNotExist
                    End If
                End If
            Else
                ' Returned without creating the group, so nothing is left to undo.
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Set Local Machine Generic doesn't add User to the created group
    ''' Operation:
    ''' Adding:Group -> To be a part of the machine
    ''' Condition:
    ''' Result:Process Item At the End:
    ''' Flag Result: Group Description
    ''' Success: Operation_Success
    ''' Failed:Message of Exceptions
    ''' </summary>
    ''' <param name="groupIdentity">symbol_name</param>
    ''' <param name="groupDescription">description</param>
    ''' <returns>Process Item At the End</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateGroup(ByVal groupIdentity As String, ByVal groupDescription As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            If GroupExist(groupIdentity) = False Then
                Try
                    Dim groupEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Add(groupIdentity, "group")
                    ' The group is committed before its description is written, so a failure
                    ' writing the description still leaves the group on the machine.
                    directoryEntry.CommitChanges()
                    ' groupDescription must not be Nothing. Trim would throw after the group is
                    ' committed, and the exception message is returned.
                    If groupDescription.Trim <> "" Then
                        groupEntry.Invoke("Put", New Object() {"Description", groupDescription})
                        groupEntry.CommitChanges()
                    End If
                    result = _operationSuccess    'group becomes item at the end
                    groupEntry.Close()
                    groupEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'No Error: Once condition if Group Not Exist is not filled then Operation Ignored
                'return item at the end
                result = _operationGroupNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Operation:
    ''' Adding:User -> member of a Group
    ''' Condition: user and group must be existed
    ''' Result:Process Item At the End:
    ''' Flag Result: DOESN'T_MATTERT
    ''' Success: Operation_Success
    ''' Failed: Message of Exceptions
    ''' </summary>
    ''' <param name="userIdentity">symbol_name</param>
    ''' <param name="groupIdentity">symbol_name</param>
    ''' <returns>Process Item At the End</returns>
    ''' <remarks></remarks>
    Public Shared Function AddUserToGroup(ByVal userIdentity As String, ByVal groupIdentity As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            'Step1: Check user status
            'Step2: Check group status
            If UserExist(userIdentity) AndAlso GroupExist(groupIdentity) Then
                Try
                    'Step3: Execute
                    Dim groupEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(groupIdentity, "group")
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                    ' The WinNT group "Add" method takes the member's ADsPath string, not the
                    ' DirectoryEntry itself.
                    groupEntry.Invoke("Add", New Object() {userEntry.Path.ToString()})
                    ' CommitChanges follows the Invoke so the membership change is saved before
                    ' the entries are closed.
                    groupEntry.CommitChanges()
                    result = _operationSuccess
                    groupEntry.Close()
                    groupEntry.Dispose()
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'No Error Once Condition is not fulfilled operation is ignored
                'Return Item = Result
                result = _operationGroupNotExist + " " + _operationUserNotExist

            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' removing:User -> from a Group
    ''' User and group must be existed
    ''' </summary>
    ''' <param name="userIdentity">symbol_name</param>
    ''' <param name="groupIdentity">symbol_name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveUserFromGroup(ByVal userIdentity As String, ByVal groupIdentity As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            'Step1: Check user status
            'Step2: Check group status
            If UserExist(userIdentity) AndAlso GroupExist(groupIdentity) Then
                'Step3: Execute
                Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                Dim groupEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(groupIdentity, "group")
                Try
                    ' "Remove" takes the member's ADsPath, the same form used when adding.
                    groupEntry.Invoke("Remove", New Object() {userEntry.Path})
                    groupEntry.CommitChanges()
                    result = _operationSuccess
                    groupEntry.Close()
                    groupEntry.Dispose()
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'No Error Once Condition is not fulfilled operation is ignored
                'Return Item = Result
                result = _operationUserNotExist + " " + _operationGroupNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' symbol_name
    ''' </summary>
    ''' <param name="groupIdentity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DeleteGroup(ByVal groupIdentity As String) As String
        ' Only an existing group is deleted. A missing one returns the not-found text.
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            'Step1: Check group status
            If GroupExist(groupIdentity) Then
                Try
                    'Step2: Execute
                    Dim groupEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(groupIdentity, "group")
                    ' Removal goes through the parent container, which deletes the group from the
                    ' local machine. The group entry is closed afterwards.
                    directoryEntry.Children.Remove(groupEntry)
                    directoryEntry.CommitChanges()
                    result = _operationSuccess
                    groupEntry.Close()
                    groupEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'No Error Once Condition is not fulfilled operation is ignored
                'Return Item = Result
                result = _operationGroupNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Retrieve all members of a group
    ''' </summary>
    ''' <param name="groupIdentity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGroupMembers(ByVal groupIdentity As String) As String()
        Dim result() As String = Nothing
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        If directoryEntry IsNot Nothing Then
            If GroupExist(groupIdentity) Then
                Try
                    Dim grEntry As DirectoryServices.DirectoryEntry
                    grEntry = directoryEntry.Children.Find(groupIdentity, "group")
                    ' "members" returns a COM collection of member objects. Each one is wrapped in
                    ' its own DirectoryEntry to read its name.
                    Dim members As Object = grEntry.Invoke("members", Nothing)
                    Dim member As Object
                    Dim childDe As DirectoryServices.DirectoryEntry
                    For Each member In CType(members, System.Collections.IEnumerable)
                        childDe = New DirectoryServices.DirectoryEntry(member)
                        ' The array grows one slot per member, e.g. three members give bounds 0, 1
                        ' and 2. An empty group leaves result as Nothing, not a zero-length array.
                        If result Is Nothing Then
                            ReDim result(0)
                        Else
                            ReDim Preserve result(result.GetUpperBound(0) + 1)
                        End If
                        ' Name holds the member's account name, without the provider path.
                        result(result.GetUpperBound(0)) = childDe.Name
                        childDe.Close()
                        childDe.Dispose()
                    Next
                    grEntry.Close()
                    grEntry.Dispose()
                Catch
                    ' Nothing is returned for an empty group, a missing group and any failure
                    ' alike, so callers cannot tell these cases apart by the result.
                    result = Nothing
                End Try
            Else
                result = Nothing
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Operation:
    ''' Remarks: Default Group has specific meaning
    ''' Adding:User -> to be part of the machine
    ''' Condition: 
    ''' Result:Process Item At the End:
    ''' Flag Result: User Password
    ''' Success: Operation_Success
    ''' Failed:Message of Exceptions
    ''' </summary>
    ''' <param name="userIdentity">symbol_name</param>
    ''' <param name="userPassword"></param>
    ''' <param name="userDescription"></param>
    ''' <param name="accountActive"></param>
    ''' <param name="cannotChangePassword"></param>
    ''' <param name="passwordNeverExpires"></param>
    ''' <param name="defaultGroup">symbol_name</param>
    ''' <returns>Process Item At the End</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateUser(ByVal userIdentity As String, ByVal userPassword As String, ByVal userDescription As String, ByVal accountActive As Boolean, ByVal cannotChangePassword As Boolean, ByVal passwordNeverExpires As Boolean, ByVal defaultGroup As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            ' An existing user counts as success, and its password, description, flags and group
            ' are left untouched.
            If UserExist(userIdentity) = False Then
                Try
                    ' Creation runs in order: commit the account, then set the password,
                    ' description and flags, then add the group. The first non-success string
                    ' stops the chain and is returned, and the account stays created with whatever
                    ' was applied so far.
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Add(userIdentity, "user")
                    directoryEntry.CommitChanges()
                    userEntry.Close()
                    userEntry.Dispose()
                    result = SetUserPassword(userIdentity, userPassword)
                    If result = _operationSuccess Then
                        result = SetUserDescription(userIdentity, userDescription)
                        If result = _operationSuccess Then
                            result = SetUserFlags(userIdentity, cannotChangePassword, passwordNeverExpires, accountActive)
                            If result = _operationSuccess Then
                                ' defaultGroup must not be Nothing. Trim would throw after the
                                ' account already exists, and the exception message is returned.
                                ' An empty or blank name skips the group step.
                                If defaultGroup.Trim <> "" Then
                                    result = AddUserToGroup(userIdentity, defaultGroup)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'Not done as we can add an exist user to Local Machine and that's normal
                result = _operationSuccess
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Sets userFlags for an existing user. The result is _operationSuccess, the user-not-found
    ''' text, or an exception message.
    ''' </summary>
    Public Shared Function EnableDisableUser(ByVal userIdentity As String, ByVal accountActive As Boolean) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            If UserExist(userIdentity) Then
                Try
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                    Dim ADS_UF_NORMAL_ACCOUNT As Integer = &H200
                    Dim _userFlagLocal As Integer = ADS_UF_NORMAL_ACCOUNT
                    Dim ADS_UF_PASSWD_CANT_CHANGE As Integer = &H40
                    Dim ADS_UF_DONT_EXPIRE_PASSWD As Integer = &H10000

                    ' The current userFlags are kept with only &H2 cleared. Disabling adds &H2
                    ' back.
                    _userFlagLocal = CInt(userEntry.Properties("userFlags").Value) And Not &H2

                    If accountActive = False Then
                        'Disable the User Account.
                        Dim ADS_UF_ACCOUNTDISABLE As Integer = &H2
                        _userFlagLocal = _userFlagLocal Or ADS_UF_ACCOUNTDISABLE
                    End If

                    ' Put writes the whole userFlags value, built from the current one above.
                    userEntry.Invoke("Put", New Object() {"userFlags", _userFlagLocal})
                    userEntry.CommitChanges()
                    result = _operationSuccess
                    userEntry.Close()
                    userEntry.Dispose()

                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Operation:
    ''' Adding:New Password -> To be a user in the machine
    ''' Condition:
    ''' Result:Process Item At the End:
    ''' Flag Result:USER_NOT_EXIST
    ''' Success: Operation_Success
    ''' Failed:Message of Exceptions
    ''' </summary>
    ''' <param name="userIdentity">symbol_name //existing user</param>
    ''' <param name="newPassword">password //mostly an Encrypted Value or a Password</param>
    ''' <returns>Process Item At the End</returns>
    ''' <remarks></remarks>
    Public Shared Function SetUserPassword(ByVal userIdentity As String, ByVal newPassword As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            If UserExist(userIdentity) Then
                Try
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                    ' SetPassword applies the machine's password policy. A rejected password
                    ' raises an exception whose message is returned.
                    userEntry.Invoke("SetPassword", New Object() {newPassword})
                    userEntry.CommitChanges()
                    result = _operationSuccess
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Writes the Description property as given. A missing user returns the not-found text.
    ''' </summary>
    Public Shared Function SetUserDescription(ByVal userIdentity As String, ByVal userDescription As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            If UserExist(userIdentity) Then
                Try
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                    userEntry.Invoke("Put", New Object() {"Description", userDescription})
                    userEntry.CommitChanges()
                    result = _operationSuccess
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="userIdentity">symbol_name</param>
    ''' <param name="changeUserPassword">password</param>
    ''' <param name="newUserPassword">password</param>
    ''' <param name="userDescription"></param>
    ''' <param name="accountActive"></param>
    ''' <param name="cannotChangePassword"></param>
    ''' <param name="passwordNeverExpires"></param>
    ''' <param name="isGroupChanged"></param>
    ''' <param name="newGroup">symbol_name</param>
    ''' <param name="oldGroup">symbol_name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ModifyUser(ByVal userIdentity As String, ByVal changeUserPassword As Boolean,
                                      ByVal newUserPassword As String, ByVal userDescription As String,
                                      ByVal accountActive As Boolean, ByVal cannotChangePassword As Boolean,
                                      ByVal passwordNeverExpires As Boolean, ByVal isGroupChanged As Boolean,
                                      ByVal newGroup As String, ByVal oldGroup As String) As String
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        Dim result As String = _operationFailed
        If directoryEntry IsNot Nothing Then
            If changeUserPassword Then
                result = SetUserPassword(userIdentity, newUserPassword)
            Else
                result = _operationSuccess
            End If
            If result = _operationSuccess Then
                ' The user is added to the new group before leaving the old one, so a failed
                ' add leaves them in the old group rather than in none. Equal names are
                ' skipped so a user is not added to and then removed from the same group.
                If isGroupChanged AndAlso oldGroup <> newGroup Then
                    result = AddUserToGroup(userIdentity, newGroup)
                    If result = _operationSuccess Then
                        result = RemoveUserFromGroup(userIdentity, oldGroup)
                    End If
                End If
                If result = _operationSuccess Then
                    result = SetUserDescription(userIdentity, userDescription)
                    If result = _operationSuccess Then
                        result = SetUserFlags(userIdentity, cannotChangePassword, passwordNeverExpires, accountActive)
                    End If
                End If
            End If

        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds userFlags from the three options. The normal-account bit is always set, as the
    ''' comment below requires.
    ''' </summary>
    Public Shared Function SetUserFlags(ByVal userIdentity As String, ByVal cannotChangePassword As Boolean, ByVal passwordNeverExpires As Boolean, ByVal accountActive As Boolean) As String
        Dim result As String = _operationFailed
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        If directoryEntry IsNot Nothing Then
            'Step1 : Check user status
            If UserExist(userIdentity) Then
                'Step2 : Execute
                Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                'all users must have normal access which mean user/pass fullfilled
                Dim ADS_UF_NORMAL_ACCOUNT As Integer = &H200
                ' Worked values: both options give &H200 Or &H10000 Or &H40 = &H10240.
                ' Cannot-change alone gives &H240, never-expires alone gives &H10200, and neither
                ' gives &H200.
                Dim flags As Integer = ADS_UF_NORMAL_ACCOUNT
                Dim ADS_UF_PASSWD_CANT_CHANGE As Integer = &H40
                Dim ADS_UF_DONT_EXPIRE_PASSWD As Integer = &H10000

                If cannotChangePassword AndAlso passwordNeverExpires Then
                    flags = flags Or ADS_UF_DONT_EXPIRE_PASSWD Or ADS_UF_PASSWD_CANT_CHANGE
                ElseIf cannotChangePassword Then
                    flags = flags Or ADS_UF_PASSWD_CANT_CHANGE
                ElseIf passwordNeverExpires Then
                    flags = flags Or ADS_UF_DONT_EXPIRE_PASSWD
                End If

                ' Disabling adds &H2, e.g. &H200 becomes &H202 and &H10240 becomes &H10242.
                If accountActive = False Then
                    Dim ADS_UF_ACCOUNTDISABLE As Integer = &H2
                    flags = flags Or ADS_UF_ACCOUNTDISABLE
                End If
                Try
                    ' Put replaces the whole userFlags value, so any bit not built up above is
                    ' cleared on the account.
                    userEntry.Invoke("Put", New Object() {"userFlags", flags})
                    userEntry.CommitChanges()
                    result = _operationSuccess
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                'No Error Once Condition is not fulfilled operation is ignored
                'Return Item = Result
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Deletes a local user. A missing user returns the not-found text, and other failures return
    ''' the exception message.
    ''' </summary>
    Public Shared Function DeleteUser(ByVal userIdentity As String) As String
        Dim result As String = _operationFailed
        Dim directoryEntry As DirectoryServices.DirectoryEntry = GetLocalMachineEntry()
        If directoryEntry IsNot Nothing Then
            If UserExist(userIdentity) Then
                Try
                    Dim userEntry As DirectoryServices.DirectoryEntry = directoryEntry.Children.Find(userIdentity, "user")
                    ' Removal goes through the parent container, which deletes the account from
                    ' the local machine.
                    directoryEntry.Children.Remove(userEntry)
                    result = _operationSuccess
                    userEntry.Close()
                    userEntry.Dispose()
                Catch ex As Exception
                    result = ex.Message
                End Try
            Else
                result = _operationUserNotExist
            End If
        End If
        directoryEntry.Close()
        directoryEntry.Dispose()
        Return result
    End Function
End Class
End Namespace
