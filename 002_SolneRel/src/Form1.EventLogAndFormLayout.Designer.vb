Partial Class Form1
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'WICHTIG: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label21.Location = New System.Drawing.Point(17, 320)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(151, 20)
        Me.Label21.TabIndex = 35
        Me.Label21.Tag = "\__Empfänger Mailadresse 2:__Receiver email address 2:"
        Me.Label21.Values.Text = "Empfänger Mailadresse 2:"
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(17, 285)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(151, 20)
        Me.Label20.TabIndex = 34
        Me.Label20.Tag = "\__Empfänger Mailadresse 1:__Receiver email address 1:"
        Me.Label20.Values.Text = "Empfänger Mailadresse 1:"
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(17, 250)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(133, 20)
        Me.Label19.TabIndex = 33
        Me.Label19.Tag = "\__Absender Mailadresse:__Sender email address:"
        Me.Label19.Values.Text = "Absender Mailadresse:"
        Me.TB_smtp_absender.Location = New System.Drawing.Point(303, 250)
        Me.TB_smtp_absender.Name = "TB_smtp_absender"
        Me.TB_smtp_absender.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_absender.TabIndex = 32
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(17, 143)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(68, 20)
        Me.Label18.TabIndex = 30
        Me.Label18.Values.Text = "Smtp Port:"
        Me.TB_smtp_server.Location = New System.Drawing.Point(303, 108)
        Me.TB_smtp_server.Name = "TB_smtp_server"
        Me.TB_smtp_server.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_server.TabIndex = 29
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(17, 108)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(79, 20)
        Me.Label17.TabIndex = 27
        Me.Label17.Values.Text = "Smtp Server:"
        Me.RB_EM1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EM1.Location = New System.Drawing.Point(17, 39)
        Me.RB_EM1.Name = "RB_EM1"
        Me.RB_EM1.Size = New System.Drawing.Size(196, 20)
        Me.RB_EM1.TabIndex = 26
        Me.RB_EM1.Tag = "\__nur bei Fehlern benachrichtigen__Notification only in the case of errors"
        Me.RB_EM1.Values.Text = "nur bei Fehlern benachrichtigen"
        Me.RB_EM2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EM2.Location = New System.Drawing.Point(17, 58)
        Me.RB_EM2.Name = "RB_EM2"
        Me.RB_EM2.Size = New System.Drawing.Size(149, 20)
        Me.RB_EM2.TabIndex = 25
        Me.RB_EM2.Tag = "\__immer benachrichtigen__Always notification"
        Me.RB_EM2.Values.Text = "immer benachrichtigen"
        Me.RB_EM0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EM0.Location = New System.Drawing.Point(17, 19)
        Me.RB_EM0.Name = "RB_EM0"
        Me.RB_EM0.Size = New System.Drawing.Size(150, 20)
        Me.RB_EM0.TabIndex = 24
        Me.RB_EM0.Tag = "\__keine Benachrichtigung__No notification"
        Me.RB_EM0.Values.Text = "keine Benachrichtigung"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RB_EE2)
        Me.GroupBox8.Controls.Add(Me.RB_EE1)
        Me.GroupBox8.Controls.Add(Me.RB_EE0)
        Me.GroupBox8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox8.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(824, 89)
        Me.GroupBox8.TabIndex = 25
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Tag = "\__Ereignisprotokoll__Event Logs"
        Me.GroupBox8.Text = "Ereignisprotokoll"
        Me.RB_EE2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EE2.Location = New System.Drawing.Point(17, 57)
        Me.RB_EE2.Name = "RB_EE2"
        Me.RB_EE2.Size = New System.Drawing.Size(158, 20)
        Me.RB_EE2.TabIndex = 26
        Me.RB_EE2.Tag = "\__nur Fehler protokollieren__Only log errors"
        Me.RB_EE2.Values.Text = "nur Fehler protokollieren"
        Me.RB_EE1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EE1.Location = New System.Drawing.Point(17, 38)
        Me.RB_EE1.Name = "RB_EE1"
        Me.RB_EE1.Size = New System.Drawing.Size(196, 20)
        Me.RB_EE1.TabIndex = 25
        Me.RB_EE1.Tag = "\__alles protokollieren (empfohlen)__Everything log (recommended setting)"
        Me.RB_EE1.Values.Text = "alles protokollieren (empfohlen)"
        Me.RB_EE0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RB_EE0.Location = New System.Drawing.Point(17, 19)
        Me.RB_EE0.Name = "RB_EE0"
        Me.RB_EE0.Size = New System.Drawing.Size(100, 20)
        Me.RB_EE0.TabIndex = 24
        Me.RB_EE0.Tag = "\__keine Einträge__Don't use"
        Me.RB_EE0.Values.Text = "keine Einträge"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(859, 666)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.TAB)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ContextMenuStrip4.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.TAB.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ComboBoxInstance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.PanelServer2.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.ComboBoxInstance_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.PanelServer3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.ComboBoxInstance_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.PanelServer4.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.ComboBoxInstance_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.PanelPlanung.ResumeLayout(False)
        Me.GroupBox_Wartung.ResumeLayout(False)
        Me.GroupBox_Wartung.PerformLayout()
        CType(Me.GV_Wartung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Wartung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Diff.ResumeLayout(False)
        Me.GroupBox_Diff.PerformLayout()
        CType(Me.GV_Diff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Diff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Gesamt.ResumeLayout(False)
        Me.GroupBox_Gesamt.PerformLayout()
        CType(Me.GV_Gesamt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Gesamt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
