Namespace My.Resources

    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class R_GE

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SolneRel.R_GE", GetType(R_GE).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ABOUT_BESCHREIBUNG() As String
            Get
                Return ResourceManager.GetString("ABOUT_BESCHREIBUNG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ABOUT_BESCHREIBUNG_CT() As String
            Get
                Return ResourceManager.GetString("ABOUT_BESCHREIBUNG_CT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property backup_con_err() As String
            Get
                Return ResourceManager.GetString("backup_con_err", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property backup_entry() As String
            Get
                Return ResourceManager.GetString("backup_entry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property backup_entry_ftp() As String
            Get
                Return ResourceManager.GetString("backup_entry_ftp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property backup_start_backup() As String
            Get
                Return ResourceManager.GetString("backup_start_backup", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property backup_start_wartung() As String
            Get
                Return ResourceManager.GetString("backup_start_wartung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Change_smtpport() As String
            Get
                Return ResourceManager.GetString("Change_smtpport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_AES_encrypt() As String
            Get
                Return ResourceManager.GetString("db_backup_AES_encrypt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_error() As String
            Get
                Return ResourceManager.GetString("db_backup_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_error1() As String
            Get
                Return ResourceManager.GetString("db_backup_error1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_FTP_Upload() As String
            Get
                Return ResourceManager.GetString("db_backup_FTP_Upload", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_GSA() As String
            Get
                Return ResourceManager.GetString("db_backup_GSA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_option() As String
            Get
                Return ResourceManager.GetString("db_backup_option", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_option_auto_diff() As String
            Get
                Return ResourceManager.GetString("db_backup_option_auto_diff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_option_auto_full() As String
            Get
                Return ResourceManager.GetString("db_backup_option_auto_full", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_path() As String
            Get
                Return ResourceManager.GetString("db_backup_path", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_running() As String
            Get
                Return ResourceManager.GetString("db_backup_running", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_backup_yes() As String
            Get
                Return ResourceManager.GetString("db_backup_yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_changed() As String
            Get
                Return ResourceManager.GetString("db_file_changed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_changed_not() As String
            Get
                Return ResourceManager.GetString("db_file_changed_not", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_encrypt() As String
            Get
                Return ResourceManager.GetString("db_file_encrypt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_encrypt_error() As String
            Get
                Return ResourceManager.GetString("db_file_encrypt_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_encrypt_not() As String
            Get
                Return ResourceManager.GetString("db_file_encrypt_not", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_file_is_notvalid() As String
            Get
                Return ResourceManager.GetString("db_file_is_notvalid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_savefiles_error() As String
            Get
                Return ResourceManager.GetString("db_savefiles_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_savefiles_error1() As String
            Get
                Return ResourceManager.GetString("db_savefiles_error1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_savefiles_yes() As String
            Get
                Return ResourceManager.GetString("db_savefiles_yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_task_running() As String
            Get
                Return ResourceManager.GetString("db_task_running", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_tasknach_error() As String
            Get
                Return ResourceManager.GetString("db_tasknach_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_tasknach_no() As String
            Get
                Return ResourceManager.GetString("db_tasknach_no", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_tasknach_yes() As String
            Get
                Return ResourceManager.GetString("db_tasknach_yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_taskvor_error() As String
            Get
                Return ResourceManager.GetString("db_taskvor_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_taskvor_no() As String
            Get
                Return ResourceManager.GetString("db_taskvor_no", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_taskvor_yes() As String
            Get
                Return ResourceManager.GetString("db_taskvor_yes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_wartung_index() As String
            Get
                Return ResourceManager.GetString("db_wartung_index", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_wartung_index_not() As String
            Get
                Return ResourceManager.GetString("db_wartung_index_not", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_wartung_keinbedarf1() As String
            Get
                Return ResourceManager.GetString("db_wartung_keinbedarf1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_wartung_keinbedarf2() As String
            Get
                Return ResourceManager.GetString("db_wartung_keinbedarf2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property db_wartung_running() As String
            Get
                Return ResourceManager.GetString("db_wartung_running", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DIALOG_FILE_TITEL() As String
            Get
                Return ResourceManager.GetString("DIALOG_FILE_TITEL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property endAbfrage() As String
            Get
                Return ResourceManager.GetString("endAbfrage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property error_LIZ() As String
            Get
                Return ResourceManager.GetString("error_LIZ", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property error_reg_rights() As String
            Get
                Return ResourceManager.GetString("error_reg_rights", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property error_task_auto() As String
            Get
                Return ResourceManager.GetString("error_task_auto", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property form2_name() As String
            Get
                Return ResourceManager.GetString("form2_name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property form3_name() As String
            Get
                Return ResourceManager.GetString("form3_name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMARCHIV_TEXT() As String
            Get
                Return ResourceManager.GetString("FORMARCHIV_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMIP_TEXT() As String
            Get
                Return ResourceManager.GetString("FORMIP_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMLOGIN_TEXT() As String
            Get
                Return ResourceManager.GetString("FORMLOGIN_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMLOGIN_TIP() As String
            Get
                Return ResourceManager.GetString("FORMLOGIN_TIP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMPATH_TEXT() As String
            Get
                Return ResourceManager.GetString("FORMPATH_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMTITEL_TEXT() As String
            Get
                Return ResourceManager.GetString("FORMTITEL_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FTP_nicht_erreichbar() As String
            Get
                Return ResourceManager.GetString("FTP_nicht_erreichbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property index_entry() As String
            Get
                Return ResourceManager.GetString("index_entry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Absender() As String
            Get
                Return ResourceManager.GetString("isMail_Absender", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Empfänger_da() As String
            Get
                Return ResourceManager.GetString("isMail_Empfänger_da", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Empfänger1Check() As String
            Get
                Return ResourceManager.GetString("isMail_Empfänger1Check", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Empfänger2Check() As String
            Get
                Return ResourceManager.GetString("isMail_Empfänger2Check", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_notsave() As String
            Get
                Return ResourceManager.GetString("isMail_notsave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_notsend() As String
            Get
                Return ResourceManager.GetString("isMail_notsend", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Port() As String
            Get
                Return ResourceManager.GetString("isMail_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Portcheck() As String
            Get
                Return ResourceManager.GetString("isMail_Portcheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_Server() As String
            Get
                Return ResourceManager.GetString("isMail_Server", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property isMail_subject_Mail() As String
            Get
                Return ResourceManager.GetString("isMail_subject_Mail", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property keineDatenbankwartung() As String
            Get
                Return ResourceManager.GetString("keineDatenbankwartung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property keineDifferentielleSicherung() As String
            Get
                Return ResourceManager.GetString("keineDifferentielleSicherung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property keineGesamtsicherung() As String
            Get
                Return ResourceManager.GetString("keineGesamtsicherung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIST_FILL() As String
            Get
                Return ResourceManager.GetString("LIST_FILL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_ABOUT_LABEL() As String
            Get
                Return ResourceManager.GetString("LIZ_ABOUT_LABEL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_ABOUT_LABEL_CT() As String
            Get
                Return ResourceManager.GetString("LIZ_ABOUT_LABEL_CT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_ABOUT_LABEL1() As String
            Get
                Return ResourceManager.GetString("LIZ_ABOUT_LABEL1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_ERROR() As String
            Get
                Return ResourceManager.GetString("LIZ_ERROR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_TEXT() As String
            Get
                Return ResourceManager.GetString("LIZ_TEXT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_TEXT_CT() As String
            Get
                Return ResourceManager.GetString("LIZ_TEXT_CT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LIZ_TEXT_FORM_CT() As String
            Get
                Return ResourceManager.GetString("LIZ_TEXT_FORM_CT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property load_con_err() As String
            Get
                Return ResourceManager.GetString("load_con_err", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Mail_nodirectanswer() As String
            Get
                Return ResourceManager.GetString("Mail_nodirectanswer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Mail_test_erfolg_body() As String
            Get
                Return ResourceManager.GetString("Mail_test_erfolg_body", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MailSubject() As String
            Get
                Return ResourceManager.GetString("MailSubject", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPENFILE_filter() As String
            Get
                Return ResourceManager.GetString("OPENFILE_filter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPENFILE_Title() As String
            Get
                Return ResourceManager.GetString("OPENFILE_Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PNAME_ON_NET() As String
            Get
                Return ResourceManager.GetString("PNAME_ON_NET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ready() As String
            Get
                Return ResourceManager.GetString("Ready", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property REM_INSTALL() As String
            Get
                Return ResourceManager.GetString("REM_INSTALL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property REM_INSTALL_ERR() As String
            Get
                Return ResourceManager.GetString("REM_INSTALL_ERR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property REMOTE_CONNECT_NO() As String
            Get
                Return ResourceManager.GetString("REMOTE_CONNECT_NO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_BEGIN() As String
            Get
                Return ResourceManager.GetString("RESTORE_BEGIN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_DESTDIR() As String
            Get
                Return ResourceManager.GetString("RESTORE_DESTDIR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_FALSE() As String
            Get
                Return ResourceManager.GetString("RESTORE_FALSE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_FTPDL_BEGIN() As String
            Get
                Return ResourceManager.GetString("RESTORE_FTPDL_BEGIN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_MAX1() As String
            Get
                Return ResourceManager.GetString("RESTORE_MAX1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_MIN1() As String
            Get
                Return ResourceManager.GetString("RESTORE_MIN1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_ONLYFULL() As String
            Get
                Return ResourceManager.GetString("RESTORE_ONLYFULL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_RUNNING() As String
            Get
                Return ResourceManager.GetString("RESTORE_RUNNING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_SELECTATFIRST() As String
            Get
                Return ResourceManager.GetString("RESTORE_SELECTATFIRST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_SELECTATFIRST1() As String
            Get
                Return ResourceManager.GetString("RESTORE_SELECTATFIRST1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_SELECTGUELTIG() As String
            Get
                Return ResourceManager.GetString("RESTORE_SELECTGUELTIG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_TRUE() As String
            Get
                Return ResourceManager.GetString("RESTORE_TRUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_ÜBERSCHREIBEN() As String
            Get
                Return ResourceManager.GetString("RESTORE_ÜBERSCHREIBEN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_ÜBERSCHREIBEN1() As String
            Get
                Return ResourceManager.GetString("RESTORE_ÜBERSCHREIBEN1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RESTORE_ÜBERSCHREIBEN2() As String
            Get
                Return ResourceManager.GetString("RESTORE_ÜBERSCHREIBEN2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpeichernAbfrage() As String
            Get
                Return ResourceManager.GetString("SpeichernAbfrage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status_Text() As String
            Get
                Return ResourceManager.GetString("Status_Text", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Task_comment_diff() As String
            Get
                Return ResourceManager.GetString("Task_comment_diff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Task_comment_full() As String
            Get
                Return ResourceManager.GetString("Task_comment_full", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Task_comment_wartung() As String
            Get
                Return ResourceManager.GetString("Task_comment_wartung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Task_norights() As String
            Get
                Return ResourceManager.GetString("Task_norights", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Test_conn_false() As String
            Get
                Return ResourceManager.GetString("Test_conn_false", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Test_conn_true() As String
            Get
                Return ResourceManager.GetString("Test_conn_true", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Test_ftp_false() As String
            Get
                Return ResourceManager.GetString("Test_ftp_false", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Test_ftp_write_false() As String
            Get
                Return ResourceManager.GetString("Test_ftp_write_false", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Test_ftp_write_true() As String
            Get
                Return ResourceManager.GetString("Test_ftp_write_true", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Verzeichnis_auswählen() As String
            Get
                Return ResourceManager.GetString("Verzeichnis_auswählen", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
