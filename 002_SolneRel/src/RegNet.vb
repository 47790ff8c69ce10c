' Wraps Microsoft.Win32 registry access for three hives chosen by RegLoc: listing subkey names or
' value names, reading one value, writing a value, and deleting a value or a whole subkey tree.
' Each function opens one key, does a single operation, and releases its handles through CloseKeys
' on both the normal path and the error path. The readers can go through OpenRemoteBaseKey when
' Host is not empty, while the writers and deleters work only on the local machine. Errors are
' caught with On Error GoTo and become a fallback result: Nothing for the listings, False for
' writes and deletes, Vorgabe for REG_GetValue. No state is shared between calls.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Security.Permissions


Module RegNet

#Region "Funktionen"

    ''' <summary>
    ''' A value outside these three matches no Select Case branch, so KeyH stays Nothing; listings
    ''' then return Nothing, while REG_DELValue, REG_DELKey and REG_SetValue return True without
    ''' touching the registry.
    ''' </summary>
    Public Enum RegLoc
        HKEY_LOCAL_MACHINE = 0
        HKEY_CURRENT_USER = 1
        HKEY_CLASSESROOT = 2
    End Enum

    ''' <summary>
    ''' Closes the subkey before the base key it was opened from, and skips either one when it is
    ''' Nothing, so the error handlers can call it after opening failed partway.
    ''' </summary>
    Private Sub CloseKeys(ByVal KeyH As RegistryKey, ByVal BaseH As RegistryKey)
        If KeyH IsNot Nothing Then KeyH.Close()
        If BaseH IsNot Nothing Then BaseH.Close()
    End Sub


    ''' <summary>
    ''' Returns the names of the immediate subkeys of KeyPath, an empty array when the key has none,
    ''' and Nothing when the key is missing or any error occurs, such as a failed remote connection.
    ''' </summary>
    Public Function REG_GETSubKeys(ByVal Loc As RegLoc, ByVal KeyPath As String, Optional ByVal Host As String = "") As String()
        On Error GoTo errout
        Dim Result() As String = Nothing : Dim KeyH As RegistryKey = Nothing : Dim BaseH As RegistryKey = Nothing
        If Result IsNot Nothing Then
            Result = Nothing
        End If

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                If Host = "" Then
                    KeyH = Registry.CurrentUser.OpenSubKey(KeyPath)
                Else
                    ' The remote base key is kept in BaseH so CloseKeys can release it separately
                    ' from the subkey opened under it.
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.CurrentUser, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
            Case RegLoc.HKEY_LOCAL_MACHINE
                If Host = "" Then
                    KeyH = Registry.LocalMachine.OpenSubKey(KeyPath)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
            Case RegLoc.HKEY_CLASSESROOT
                If Host = "" Then
                    KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.ClassesRoot, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
        End Select

        ' OpenSubKey gives Nothing for a missing key, which leaves Result as Nothing.
        If KeyH IsNot Nothing Then Result = KeyH.GetSubKeyNames()
        CloseKeys(KeyH, BaseH)

        Return Result

errout:
        CloseKeys(KeyH, BaseH)
        If Result IsNot Nothing Then Result = Nothing
        Return Result
        Resume Next
    End Function

    ''' <summary>
    ''' Without IfValue, returns all value names of the key; with IfValue, returns only the names
    ''' whose data matches it. For example, values A="Yes", B=" yes " and C="no" with IfValue "YES"
    ''' give {"A","B"}. When the result would be Nothing and Vorgabe is given, Vorgabe is returned
    ''' instead.
    ''' </summary>
    Public Function REG_GETSubValues(ByVal Loc As RegLoc, ByVal KeyPath As String, Optional ByVal IfValue As String = "", Optional ByVal Host As String = "", Optional ByVal Vorgabe As Object = Nothing) As String()
        On Error GoTo errout
        Dim Result() As String = Nothing : Dim t As Integer = Nothing : Dim KeyH As RegistryKey = Nothing
        Dim keyvalues() As String = Nothing : Dim BaseH As RegistryKey = Nothing

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                If Host = "" Then
                    KeyH = Registry.CurrentUser.OpenSubKey(KeyPath)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.CurrentUser, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
            Case RegLoc.HKEY_LOCAL_MACHINE
                If Host = "" Then
                    KeyH = Registry.LocalMachine.OpenSubKey(KeyPath)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
            Case RegLoc.HKEY_CLASSESROOT
                If Host = "" Then
                    KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.ClassesRoot, Host) : KeyH = BaseH.OpenSubKey(KeyPath)
                End If
        End Select

        If KeyH IsNot Nothing Then
            keyvalues = KeyH.GetValueNames()

            ' A key with no values gives an empty name array, so the loop runs zero times, Result
            ' stays Nothing and Vorgabe can take its place.
            If IfValue <> "" And keyvalues IsNot Nothing Then
                For i As Integer = 0 To keyvalues.GetLength(0) - 1
                    ' The data is compared trimmed and lower-cased with the trimmed, lower-cased
                    ' IfValue, so the match ignores case and surrounding spaces.
                    If CStr(KeyH.GetValue(keyvalues(i), "")).Trim.ToLower = IfValue.Trim.ToLower Then
                        ' The array grows by one slot for each match; t counts the matches so far,
                        ' so Result always holds indices 0 to t-1.
                        ReDim Preserve Result(t)
                        Result(t) = keyvalues(i)
                        t += 1
                    End If
                Next
                CloseKeys(KeyH, BaseH)
                If Vorgabe IsNot Nothing Then If Result Is Nothing Then Result = Vorgabe
                Return Result
            Else
                CloseKeys(KeyH, BaseH)
                If Vorgabe IsNot Nothing Then If keyvalues Is Nothing Then keyvalues = Vorgabe
                Return keyvalues
            End If
        Else
            CloseKeys(KeyH, BaseH)
            ' With no key and no Vorgabe, control falls through to the final Return, which gives
            ' Nothing.
            If Vorgabe IsNot Nothing Then Return Vorgabe
        End If

        'Zuweisen und Beenden
        Return Result

errout:
        CloseKeys(KeyH, BaseH)
        If Result IsNot Nothing Then Result = Nothing
        Return Result
        Resume Next
    End Function


    ''' <summary>
    ''' Opens KeyPath writable and removes the named value. A missing KeyPath still gives True
    ''' because nothing is attempted, while a missing value makes DeleteValue raise an error, so the
    ''' result is False.
    ''' </summary>
    Public Function REG_DELValue(ByVal Loc As RegLoc, ByVal KeyPath As String, ByVal Keyname As String) As Boolean
        On Error GoTo errout
        Dim Result As Boolean = Nothing : Dim KeyH As RegistryKey = Nothing

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                KeyH = Registry.CurrentUser.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteValue(Keyname)
            Case RegLoc.HKEY_LOCAL_MACHINE
                KeyH = Registry.LocalMachine.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteValue(Keyname)
            Case RegLoc.HKEY_CLASSESROOT
                KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteValue(Keyname)
        End Select

        CloseKeys(KeyH, Nothing)
        Result = True

        Return Result

errout:
        CloseKeys(KeyH, Nothing)
        Result = False
        Return Result
        Resume Next
    End Function

    ''' <summary>
    ''' Deletes the subkey Keyname under KeyPath together with all of its descendants. A missing
    ''' KeyPath returns True, and a missing Keyname makes DeleteSubKeyTree raise an error, giving
    ''' False.
    ''' </summary>
    Public Function REG_DELKey(ByVal Loc As RegLoc, ByVal KeyPath As String, ByVal Keyname As String) As Boolean
        On Error GoTo errout
        Dim Result As Boolean = Nothing : Dim KeyH As RegistryKey = Nothing

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                KeyH = Registry.CurrentUser.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteSubKeyTree(Keyname)
            Case RegLoc.HKEY_LOCAL_MACHINE
                KeyH = Registry.LocalMachine.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteSubKeyTree(Keyname)
            Case RegLoc.HKEY_CLASSESROOT
                KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath, True)
                If KeyH IsNot Nothing Then KeyH.DeleteSubKeyTree(Keyname)
        End Select

        CloseKeys(KeyH, Nothing)
        Result = True

        Return Result

errout:
        CloseKeys(KeyH, Nothing)
        Result = False
        Return Result
        Resume Next
    End Function

    ''' <summary>
    ''' Writes Value under Keyname, creating KeyPath first if it is missing. It returns False on any
    ''' error, for example when the key cannot be opened or created with write access.
    ''' </summary>
    Public Function REG_SetValue(ByVal Loc As RegLoc, ByVal KeyPath As String, ByVal Keyname As String, ByVal Value As Object, Optional ByVal Codiere As Boolean = False) As Boolean
        On Error GoTo errout
        Dim Result As Boolean = Nothing : Dim KeyH As RegistryKey = Nothing

        ' Only String values are encoded, so numbers and other types are stored unchanged even
        ' when Codiere is True.
        If Codiere And VarType(Value) = VariantType.String Then Value = CodierenUTF(CStr(Value))

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                KeyH = Registry.CurrentUser.OpenSubKey(KeyPath, True)
                ' CreateSubKey also creates any missing intermediate keys and returns a writable
                ' handle for SetValue.
                If KeyH Is Nothing Then KeyH = Registry.CurrentUser.CreateSubKey(KeyPath)
                KeyH.SetValue(Keyname, Value)
            Case RegLoc.HKEY_LOCAL_MACHINE
                KeyH = Registry.LocalMachine.OpenSubKey(KeyPath, True)
                If KeyH Is Nothing Then KeyH = Registry.LocalMachine.CreateSubKey(KeyPath)
                KeyH.SetValue(Keyname, Value)
            Case RegLoc.HKEY_CLASSESROOT
                KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath, True)
                If KeyH Is Nothing Then KeyH = Registry.ClassesRoot.CreateSubKey(KeyPath)
                KeyH.SetValue(Keyname, Value)
        End Select

        CloseKeys(KeyH, Nothing)
        Result = True

        Return Result

errout:
        CloseKeys(KeyH, Nothing)
        Result = False
        Return Result
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the stored value, or Vorgabe when the value is absent. If Codiere is True, string
    ''' results are passed through DeCodierenUTF, which is the counterpart of the encoding
    ''' REG_SetValue applies.
    ''' </summary>
    Public Function REG_GetValue(ByVal Loc As RegLoc, ByVal KeyPath As String, ByVal Keyname As String, Optional ByVal Vorgabe As Object = "", Optional ByVal Codiere As Boolean = False, Optional ByVal Host As String = "") As Object
        On Error GoTo errout
        Dim Result As Object = Nothing : Dim KeyH As RegistryKey = Nothing : Dim BaseH As RegistryKey = Nothing

        Select Case Loc
            Case RegLoc.HKEY_CURRENT_USER
                If Host = "" Then
                    KeyH = Registry.CurrentUser.OpenSubKey(KeyPath)
                    ' When OpenSubKey returns Nothing, this call raises an error, so a missing key
                    ' ends in errout and returns Vorgabe.
                    Result = KeyH.GetValue(Keyname)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.CurrentUser, Host) : KeyH = BaseH.OpenSubKey(KeyPath) : Result = KeyH.GetValue(Keyname)
                End If
            Case RegLoc.HKEY_LOCAL_MACHINE
                If Host = "" Then
                    KeyH = Registry.LocalMachine.OpenSubKey(KeyPath)
                    Result = KeyH.GetValue(Keyname)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, Host) : KeyH = BaseH.OpenSubKey(KeyPath) : Result = KeyH.GetValue(Keyname)
                End If

            Case RegLoc.HKEY_CLASSESROOT
                If Host = "" Then
                    KeyH = Registry.ClassesRoot.OpenSubKey(KeyPath)
                    Result = KeyH.GetValue(Keyname)
                Else
                    BaseH = RegistryKey.OpenRemoteBaseKey(RegistryHive.ClassesRoot, Host) : KeyH = BaseH.OpenSubKey(KeyPath) : Result = KeyH.GetValue(Keyname)
                End If
        End Select

        CloseKeys(KeyH, BaseH)
        ' Vorgabe is substituted before decoding, so when Codiere is True a string default also
        ' goes through DeCodierenUTF.
        If Result Is Nothing And Vorgabe IsNot Nothing Then Result = Vorgabe
        If Codiere And VarType(Result) = VariantType.String Then Result = DeCodierenUTF(CStr(Result))

        Return Result

errout:
        CloseKeys(KeyH, BaseH)
        ' On this path Vorgabe is returned as given, without decoding.
        Result = Vorgabe
        Return Result
        Resume Next
    End Function

    ''' <summary>
    ''' Removes every null character wherever it occurs, not just trailing ones: "ab" &amp;
    ''' vbNullChar &amp; "c" &amp; vbNullChar gives "abc". Mid is 1-based, so the loop runs from 1
    ''' to Len, and an input of Nothing has length 0 and yields "".
    ''' </summary>
    Public Function Cut0(ByVal cutstr As String) As String
        Dim h As String = ""
        For i As Integer = 1 To Len(cutstr)
            If Mid(cutstr, i, 1) <> vbNullChar Then h = h + (Mid(cutstr, i, 1))
        Next i
        Return (h)
    End Function

#End Region

End Module
