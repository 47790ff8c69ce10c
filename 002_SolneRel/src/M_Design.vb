' Applies the Krypton Office 2010 look to forms and gives standard WinForms controls matching
' fonts and colors. setDesignGlobal must run before setDesignload, because setDesignload reads
' every color and font from KM.GlobalPalette and KM stays Nothing until then. setDesignload sets
' the form's palette and walks the controls returned by M_CCollection.CollectedControls. It tints
' read-only Krypton text boxes and restyles plain controls by their type and by keywords in their
' Tag. SetKryptonListindex selects a combo box item by the ID held in its tag.
Imports ComponentFactory.Krypton.Toolkit


Module M_Design
    ''' <summary>
    ''' Shared manager whose GlobalPalette supplies the colors and fonts used by every styling step
    ''' below.
    ''' </summary>
    Public KM As KryptonManager
    Public Sub setDesignGlobal()
        KM = New KryptonManager
        KM.GlobalPaletteMode = PaletteModeManager.Office2010Silver

    End Sub
    Public Sub setDesignload(ByRef frm As KryptonForm)
        Dim ctrl As Control
        Dim blnbold As Boolean = False
        Dim blncolor As Boolean = False
        frm.PaletteMode = PaletteMode.Office2010Silver
        ' Only the first KryptonPanel found among the form's direct children is switched to the
        ' blue palette, because the loop exits after it.
        For Each x As Control In frm.Controls
            If TypeOf x Is KryptonPanel Then
                CType(x, KryptonPanel).PaletteMode = PaletteMode.Office2010Blue
                Exit For
            End If
        Next
        Select Case frm.Name.ToLower.Trim
            Case "form1"
            Case "form2"
            Case "form3"
            Case "formimpressum"
        End Select
        Try
            ' A failure on one control is caught by the inner Try so styling continues with the
            ' next control. A failure from the enumeration itself reaches the outer handler and is
            ' shown to the user.
            For Each x In M_CCollection.CollectedControls(frm)
                Try
                    Select Case True
                        ' Read-only Krypton text boxes get a back color from the global palette.
                        ' ctrl is set to Nothing here, so the second Select leaves them alone.
                        Case TypeOf x Is KryptonTextBox
                            If CType(x, KryptonTextBox).ReadOnly Then
                                CType(x, KryptonTextBox).StateActive.Back.Color1 = KM.GlobalPalette.GetBackColor1(CType(57, PaletteBackStyle), PaletteState.Normal)
                                ctrl = Nothing
                            End If
                        Case TypeOf x Is KryptonRichTextBox
                            If CType(x, KryptonRichTextBox).ReadOnly Then
                                CType(x, KryptonRichTextBox).StateActive.Back.Color1 = KM.GlobalPalette.GetBackColor1(CType(57, PaletteBackStyle), PaletteState.Normal)
                                ctrl = Nothing
                            End If
                        Case Else
                            Try
                                ctrl = x
                            Catch ex As Exception
                                ctrl = Nothing
                            End Try
                    End Select

                    ' Any type from a Krypton namespace, and any tool strip or status strip, is
                    ' cleared here. The second Select therefore styles only plain WinForms
                    ' controls. When ctrl is Nothing, no TypeOf test matches.
                    If x.GetType.Namespace.ToLower.Contains("krypton") Or x.GetType.FullName.ToLower.Contains("toolstrip") Or x.GetType.FullName.ToLower.Contains("statusstrip") Then
                        ctrl = Nothing

                    End If
                    ' The flags are reset for each control so a previous label's Tag keywords do
                    ' not carry over.
                    blnbold = False
                    blncolor = False
                    Select Case True
                        Case TypeOf ctrl Is GroupBox
                            CType(ctrl, GroupBox).ForeColor = Color.DarkBlue

                            CType(ctrl, GroupBox).Font = New Font(KM.GlobalPalette.ColorTable.MenuStripFont, FontStyle.Bold)
                            CType(ctrl, GroupBox).BackColor = Color.Transparent
                        ' LinkLabel must be tested before Label because it derives from Label and
                        ' would otherwise take the Label branch.
                        Case TypeOf ctrl Is LinkLabel
                            CType(ctrl, LinkLabel).Font = KM.GlobalPalette.ColorTable.MenuStripFont
                            CType(ctrl, LinkLabel).BackColor = Color.Transparent
                        Case TypeOf ctrl Is Label
                            ' A Tag containing "colorlabel" keeps the label's designer ForeColor,
                            ' and one containing "boldlabel" gives it a bold font. The check
                            ' ignores case and spacing.
                            If CType(ctrl, Label).Tag IsNot Nothing AndAlso TypeOf CType(ctrl, Label).Tag Is String Then
                                'colorlabel boldlabel Labels
                                If CType(CType(ctrl, Label).Tag, String).Trim.ToLower.Contains("colorlabel") Then
                                    blncolor = True
                                End If
                                If CType(CType(ctrl, Label).Tag, String).Trim.ToLower.Contains("boldlabel") Then
                                    blnbold = True
                                End If
                                ' Tags that start with a backslash and contain "__" are split on
                                ' "__". The fourth part is then checked for the keywords. For
                                ' example, "\a__b__c__boldlabel" splits into 4 parts, so the upper
                                ' bound is 3 and part (3) "boldlabel" sets blnbold.
                                If CType(CType(ctrl, Label).Tag, String).Trim.StartsWith("\") Then
                                    If CType(CType(ctrl, Label).Tag, String).Trim.Contains("__") Then
                                        If CType(CType(ctrl, Label).Tag, String).Trim.Split(New String() {"__"}, StringSplitOptions.None).GetUpperBound(0) > 2 Then
                                            If CType(CType(ctrl, Label).Tag, String).Trim.Split(New String() {"__"}, StringSplitOptions.None)(3).ToLower.Trim.Contains("colorlabel") Then
                                                blncolor = True

                                            End If
                                            If CType(CType(ctrl, Label).Tag, String).Trim.Split(New String() {"__"}, StringSplitOptions.None)(3).ToLower.Trim.Contains("boldlabel") Then
                                                blnbold = True
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                            CType(ctrl, Label).BackColor = Color.Transparent
                            If blncolor = False Then
                                CType(ctrl, Label).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText
                            End If
                            If blnbold = False Then
                                ctrl.Font = KM.GlobalPalette.ColorTable.MenuStripFont

                            Else
                                ctrl.Font = New Font(KM.GlobalPalette.ColorTable.MenuStripFont, FontStyle.Bold)
                            End If

                        ' A read-only TextBox, or one whose Tag is exactly "colorlabel", gets the
                        ' palette back color. Only the Tag case also changes the text color. Every
                        ' TextBox gets the menu strip font.
                        Case TypeOf ctrl Is TextBox
                            If CType(ctrl, TextBox).ReadOnly Then
                                CType(ctrl, TextBox).BackColor = KM.GlobalPalette.GetBackColor1(CType(44, PaletteBackStyle), PaletteState.Normal)

                            End If
                            'colorlabel boldlabel Labels
                            If CType(ctrl, TextBox).Tag IsNot Nothing AndAlso TypeOf CType(ctrl, TextBox).Tag Is String Then
                                If CType(CType(ctrl, TextBox).Tag, String).Trim.ToLower = "colorlabel" Then
                                    CType(ctrl, TextBox).BackColor = KM.GlobalPalette.GetBackColor1(CType(44, PaletteBackStyle), PaletteState.Normal)
                                    CType(ctrl, TextBox).ForeColor = KM.GlobalPalette.ColorTable.MenuStripText
                                End If
                            End If


                            CType(ctrl, TextBox).Font = KM.GlobalPalette.ColorTable.MenuStripFont
                        Case TypeOf ctrl Is CheckBox
                            CType(ctrl, CheckBox).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText
                            CType(ctrl, CheckBox).Font = KM.GlobalPalette.ColorTable.MenuStripFont
                            CType(ctrl, CheckBox).BackColor = Color.Transparent

                        Case TypeOf ctrl Is RadioButton
                            CType(ctrl, RadioButton).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText
                            CType(ctrl, RadioButton).BackColor = Color.Transparent
                            CType(ctrl, RadioButton).Font = KM.GlobalPalette.ColorTable.MenuStripFont


                        Case TypeOf ctrl Is TabPage
                            CType(ctrl, TabPage).BackColor = KM.GlobalPalette.GetBackColor1(CType(44, PaletteBackStyle), PaletteState.Normal)
                            CType(ctrl, TabPage).BorderStyle = BorderStyle.None
                        Case TypeOf ctrl Is TabControl
                            CType(ctrl, TabControl).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText

                        ' Buttons match here and are left unchanged. This stops them from reaching
                        ' any later case.
                        Case TypeOf ctrl Is Button


                        Case TypeOf ctrl Is ListView
                            CType(ctrl, ListView).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText
                            CType(ctrl, ListView).Font = New Font(KM.GlobalPalette.ColorTable.MenuStripFont, FontStyle.Regular)
                        Case TypeOf ctrl Is CheckedListBox
                            CType(ctrl, CheckedListBox).ForeColor = KM.GlobalPalette.ColorTable.MenuItemText
                            CType(ctrl, CheckedListBox).Font = KM.GlobalPalette.ColorTable.MenuStripFont
                    End Select

                Catch ex As Exception
                    ' The message is only stored in a local, so the loop goes on to the next
                    ' control without telling the user.
                    Dim messg = ex.Message
                End Try
            Next
        Catch ex As Exception
            MyMessagebox.Show(ex.Message, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the first KryptonListItem whose Tag, read as LI, has an ID equal to Value. Items
    ''' without a Tag are skipped. If nothing matches, the current selection stays as it was.
    ''' </summary>
    Public Sub SetKryptonListindex(ByRef CB As KryptonComboBox, Value As Integer)
        Dim i As Integer = 0
        For Each x As KryptonListItem In CB.Items
            If x.Tag IsNot Nothing AndAlso CType(x.Tag, LI).ID = Value Then
                CB.SelectedItem = x
                Exit For

            End If

        Next
    End Sub


End Module
