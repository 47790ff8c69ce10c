''' <summary>
''' Translates user-interface text. Localised strings come either from resources or from control
''' tags. GetResstring and GetResstringByLang read a named string from the German or English
''' resource set and fill its "%%"-delimited placeholders, in order, from the arguments.
''' CollectedControls and AddContainedControls flatten a control tree, including tool strip items
''' and list view columns, into one list. SetLanguage and SetLanguageControls walk that list and
''' rewrite the Text of every element whose Tag holds a "\"-prefixed, "__"-separated set of
''' translations. The module-level Lang drives both resource selection and tag segment choice, so it
''' must be set before these routines are called.
''' </summary>
Module M_CCollection
    ''' <summary>
    ''' 0 selects the German resources; any other value selects English. In tags it is used as the
    ''' index Lang + 1, so 0 takes segment 1 and 1 takes segment 2; a larger value makes tag lookups
    ''' fail.
    ''' </summary>
    Public Lang As Integer = 1
    ''' <summary>
    ''' Values of Lang and of GetResstringByLang's Language, under the names the callers use.
    ''' </summary>
    Public Enum LANGUAGE
        de_DE = 0
        en_EN = 1
        ''' <summary>
        ''' These names repeat the values of de_DE and en_EN, so either spelling compares equal to
        ''' the same Lang value.
        ''' </summary>
        Deutsch = 0
        English = 1
    End Enum
    ''' <summary>
    ''' Language 0 reads R_GE and any other value reads R_EN, independent of Lang. A missing
    ''' resource name makes GetString return Nothing, and the following Replace then throws, so the
    ''' result is "". Example: "Copy %%n%% of %%m%%" splits into {"Copy ", "n", " of ", "m", ""},
    ''' and with PA = ("3", "5") it becomes "Copy 3 of 5".
    ''' </summary>
    Public Function GetResstringByLang(ByVal Language As Integer, ByVal NameRes As String, ByVal ParamArray PA() As String) As String
        Dim _ret As String = ""
        Dim iP As Integer
        Try
            If Language = 0 Then
                _ret = My.Resources.R_GE.ResourceManager.GetString(NameRes).Replace("%vbcrlf%", vbCrLf)
            Else
                _ret = My.Resources.R_EN.ResourceManager.GetString(NameRes).Replace("%vbcrlf%", vbCrLf)
            End If
            ' Without a placeholder the arguments are ignored entirely, even if some were passed.
            If Not _ret.Contains("%%") Then Return _ret
            Dim SP() As String = _ret.Split(New String() {"%%"}, StringSplitOptions.None)
            _ret = ""
            ' Even segments are literal text. Odd segments are placeholder names whose text is
            ' discarded, so arguments are consumed strictly by position, not by name.
            For i As Integer = 0 To SP.GetUpperBound(0)
                If i Mod 2 = 0 Then
                    _ret += SP(i)
                Else
                    ' Too few arguments raises IndexOutOfRangeException here, and the whole result
                    ' becomes "" rather than a partial string.
                    _ret += PA(iP)
                    iP += 1
                End If
            Next
        Catch ex As Exception
            ' Any failure, whether a missing resource or too few arguments, produces an empty
            ' string and never an exception to the caller.
            _ret = ""
        End Try
        Return _ret
    End Function
    ''' <summary>
    ''' Same lookup and placeholder filling as GetResstringByLang, except that the language comes
    ''' from the shared Lang field.
    ''' </summary>
    Public Function GetResstring(ByVal NameRes As String, ByVal ParamArray PA() As String) As String
        Dim _ret As String = ""
        Dim iP As Integer
        Try
            If Lang = 0 Then
                _ret = My.Resources.R_GE.ResourceManager.GetString(NameRes).Replace("%vbcrlf%", vbCrLf)
            Else
                _ret = My.Resources.R_EN.ResourceManager.GetString(NameRes).Replace("%vbcrlf%", vbCrLf)
            End If
            If Not _ret.Contains("%%") Then Return _ret
            Dim SP() As String = _ret.Split(New String() {"%%"}, StringSplitOptions.None)
            _ret = ""
            For i As Integer = 0 To SP.GetUpperBound(0)
                If i Mod 2 = 0 Then
                    _ret += SP(i)
                Else
                    _ret += PA(iP)
                    iP += 1
                End If
            Next
        Catch ex As Exception
            _ret = ""
        End Try
        Return _ret
    End Function
    ''' <summary>
    ''' Returns the descendants in depth-first pre-order; the object passed in is not itself part of
    ''' the list.
    ''' </summary>
    Public Function CollectedControls(ByVal cntrl As Object) As ArrayList
        Dim collCtrls As ArrayList = New ArrayList
        AddContainedControls(cntrl, collCtrls)
        Return collCtrls
    End Function
    ''' <summary>
    ''' Each child is added before its own children are visited, which gives parents-first order.
    ''' ToolStrip is tested ahead of the general Control case so that a strip's Items are walked
    ''' instead of its Controls collection. For a ListView, only its column headers are collected.
    ''' Objects matching no case, such as plain ToolStripItems or ColumnHeaders, end the recursion.
    ''' </summary>
    Public Sub AddContainedControls(ByVal Container As Object, ByVal CollControls As ArrayList)
        Select Case True
            Case TypeOf Container Is Windows.Forms.Control
                Select Case True
                    Case TypeOf Container Is ToolStrip
                        For Each ctl As ToolStripItem In CType(Container, ToolStrip).Items
                            CollControls.Add(ctl)
                            AddContainedControls(ctl, CollControls)
                        Next
                    Case TypeOf Container Is ContextMenuStrip
                        For Each ctl As ToolStripItem In CType(Container, ContextMenuStrip).Items
                            CollControls.Add(ctl)
                            AddContainedControls(ctl, CollControls)
                        Next
                    Case TypeOf Container Is ListView
                        For Each ctl As ColumnHeader In CType(Container, ListView).Columns
                            CollControls.Add(ctl)
                            AddContainedControls(ctl, CollControls)
                        Next
                    Case Else
                        For Each ctl As Windows.Forms.Control In CType(Container, Windows.Forms.Control).Controls
                            CollControls.Add(ctl)
                            AddContainedControls(ctl, CollControls)
                        Next
                End Select
            ' Drop-down buttons and menu items are not Controls. They are reached through the
            ' Items of a strip and then recursed into through their DropDownItems, which is how
            ' nested menus are covered.
            Case TypeOf Container Is ToolStripDropDownButton
                For Each ctl As ToolStripItem In CType(Container, ToolStripDropDownButton).DropDownItems
                    CollControls.Add(ctl)
                    AddContainedControls(ctl, CollControls)
                Next
            Case TypeOf Container Is ToolStripMenuItem
                For Each ctl As ToolStripItem In CType(Container, ToolStripMenuItem).DropDownItems
                    CollControls.Add(ctl)
                    AddContainedControls(ctl, CollControls)
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Extra containers are processed first and the form afterwards; the form object itself is
    ''' never retitled, because CollectedControls leaves out the root. Example: Tag "\__Datei__File"
    ''' trims and splits into {"\", "Datei", "File"}. With Lang 1 the Text becomes "File", and
    ''' %PNAME% and %MNAME% are then replaced with M_Functions.PNAME and M_Functions.MNAME.
    ''' </summary>
    Public Sub SetLanguage(ByVal F As Form, ByVal ParamArray ZusatzControls() As Object)
        Try
            ' Called without extra arguments, the ParamArray is an empty array whose upper bound
            ' is -1, so this loop does not run.
            If Not ZusatzControls Is Nothing Then
                For i As Integer = 0 To ZusatzControls.GetUpperBound(0)
                    For Each svalue As Object In CollectedControls(ZusatzControls(i))
                        ' Each element has its own Try, so a tag with too few "__" segments only
                        ' leaves that element unchanged instead of stopping the pass.
                        Try
                            Select Case True
                                Case TypeOf svalue Is Windows.Forms.Control
                                    Select Case True
                                        Case TypeOf svalue Is ToolStrip
                                            ' Continue For inside the Try moves on to the next
                                            ' collected element; a Tag not starting with "\" is
                                            ' likewise left alone by the If below.
                                            If CType(svalue, ToolStrip).Tag Is Nothing Then Continue For
                                            If CType(svalue, ToolStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStrip).Text = _
                                            CType(svalue, ToolStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                        Case TypeOf svalue Is ContextMenuStrip
                                            If CType(svalue, ContextMenuStrip).Tag Is Nothing Then Continue For
                                            If CType(svalue, ContextMenuStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ContextMenuStrip).Text = _
                                            CType(svalue, ContextMenuStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                        Case Else
                                            If CType(svalue, Windows.Forms.Control).Tag Is Nothing Then Continue For
                                            If CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, Windows.Forms.Control).Text = _
                                            CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                    End Select
                                ' ToolStripItem and ColumnHeader do not derive from Control, so
                                ' they need their own branches to have their Text set.
                                Case TypeOf svalue Is ToolStripItem
                                    If CType(svalue, ToolStripItem).Tag Is Nothing Then Continue For
                                    If CType(svalue, ToolStripItem).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStripItem).Text = _
                                    CType(svalue, ToolStripItem).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                Case TypeOf svalue Is ColumnHeader
                                    If CType(svalue, ColumnHeader).Tag Is Nothing Then Continue For
                                    If CType(svalue, ColumnHeader).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ColumnHeader).Text = _
                                    CType(svalue, ColumnHeader).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                            End Select
                        Catch ex As Exception
                        End Try
                    Next
                Next
            End If
            ' Second pass over the form's own tree, using the same tag rules as the extra
            ' containers above.
            For Each svalue As Object In CollectedControls(F)
                Try
                    Select Case True
                        Case TypeOf svalue Is Windows.Forms.Control
                            Select Case True
                                Case TypeOf svalue Is ToolStrip
                                    If CType(svalue, ToolStrip).Tag Is Nothing Then Continue For
                                    If CType(svalue, ToolStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStrip).Text = _
                                    CType(svalue, ToolStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                Case TypeOf svalue Is ContextMenuStrip
                                    If CType(svalue, ContextMenuStrip).Tag Is Nothing Then Continue For
                                    If CType(svalue, ContextMenuStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ContextMenuStrip).Text = _
                                    CType(svalue, ContextMenuStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                Case Else
                                    If CType(svalue, Windows.Forms.Control).Tag Is Nothing Then Continue For
                                    If CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, Windows.Forms.Control).Text = _
                                    CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                            End Select
                        Case TypeOf svalue Is ToolStripItem
                            If CType(svalue, ToolStripItem).Tag Is Nothing Then Continue For
                            If CType(svalue, ToolStripItem).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStripItem).Text = _
                            CType(svalue, ToolStripItem).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                        Case TypeOf svalue Is ColumnHeader
                            If CType(svalue, ColumnHeader).Tag Is Nothing Then Continue For
                            If CType(svalue, ColumnHeader).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ColumnHeader).Text = _
                            CType(svalue, ColumnHeader).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                    End Select
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works without a form. For each argument, its own Text is rewritten only if it is a
    ''' KryptonButton, and then all of its descendants are handled with the same tag rules as
    ''' SetLanguage.
    ''' </summary>
    Public Sub SetLanguageControls(ByVal ParamArray ZusatzControls() As Object)
        Try
            If Not ZusatzControls Is Nothing Then
                For i As Integer = 0 To ZusatzControls.GetUpperBound(0)
                    Try
                        ' Arguments of any other type keep their own Text; only the elements
                        ' inside them are translated.
                        If TypeOf ZusatzControls(i) Is ComponentFactory.Krypton.Toolkit.KryptonButton Then
                            If Not CType(ZusatzControls(i), Windows.Forms.Control).Tag Is Nothing Then
                                If CType(ZusatzControls(i), Windows.Forms.Control).Tag.ToString.Trim.StartsWith("\") Then CType(ZusatzControls(i), Windows.Forms.Control).Text = _
                                CType(ZusatzControls(i), Windows.Forms.Control).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' Runs even when translating the argument itself failed, because that step has
                    ' its own Try.
                    For Each svalue As Object In CollectedControls(ZusatzControls(i))
                        Try
                            Select Case True
                                Case TypeOf svalue Is Windows.Forms.Control
                                    Select Case True
                                        Case TypeOf svalue Is ToolStrip
                                            If CType(svalue, ToolStrip).Tag Is Nothing Then Continue For
                                            If CType(svalue, ToolStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStrip).Text = _
                                            CType(svalue, ToolStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                        Case TypeOf svalue Is ContextMenuStrip
                                            If CType(svalue, ContextMenuStrip).Tag Is Nothing Then Continue For
                                            If CType(svalue, ContextMenuStrip).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ContextMenuStrip).Text = _
                                            CType(svalue, ContextMenuStrip).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                        Case Else
                                            If CType(svalue, Windows.Forms.Control).Tag Is Nothing Then Continue For
                                            If CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, Windows.Forms.Control).Text = _
                                            CType(svalue, Windows.Forms.Control).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                    End Select
                                Case TypeOf svalue Is ToolStripItem
                                    If CType(svalue, ToolStripItem).Tag Is Nothing Then Continue For
                                    If CType(svalue, ToolStripItem).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ToolStripItem).Text = _
                                    CType(svalue, ToolStripItem).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                                Case TypeOf svalue Is ColumnHeader
                                    If CType(svalue, ColumnHeader).Tag Is Nothing Then Continue For
                                    If CType(svalue, ColumnHeader).Tag.ToString.Trim.StartsWith("\") Then CType(svalue, ColumnHeader).Text = _
                                    CType(svalue, ColumnHeader).Tag.ToString.Trim.Split(New String() {"__"}, StringSplitOptions.None)(Lang + 1).Replace("%PNAME%", M_Functions.PNAME).Replace("%MNAME%", M_Functions.MNAME)
                            End Select
                        Catch ex As Exception
                        End Try
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
