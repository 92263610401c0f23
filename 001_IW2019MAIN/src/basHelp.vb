' Maps form types to topic pages in the compiled help file that sits beside the application, and
' opens that help either directly for a form or through a HelpProvider attached to a control. Both
' the form and provider entry points build the map on first use. A form missing from the map falls
' back to the table of contents when shown directly, or to the index when wired to a provider.
#Region "Imports"

Imports System.Windows.Forms
Imports System.Reflection
Imports System.Collections
Imports System.IO

#End Region

Module basHelp

    Private m_HelpTopics As Hashtable

    ''' <summary>
    ''' Keys are exact runtime types, so a subclass of a listed form finds no entry. Hashtable.Add
    ''' throws on a repeated key, and only the callers' Nothing check keeps this from running twice.
    ''' </summary>
    Private Sub Help_Init()
        m_HelpTopics = New Hashtable
        m_HelpTopics.Add(GetType(frmAutomation), "html\main_window.htm")
        m_HelpTopics.Add(GetType(frmMain), "html\main_window.htm")
        m_HelpTopics.Add(GetType(frmImport), "html\errors.htm")
        m_HelpTopics.Add(GetType(frmImportPreview), "html\errors.htm")
        m_HelpTopics.Add(GetType(frmEditFormula), "html\formulas.htm")
        m_HelpTopics.Add(GetType(frmSWRegister), "html\order.htm")
        m_HelpTopics.Add(GetType(frmNew), "html\import_select.htm")
        m_HelpTopics.Add(GetType(iwiFixed_frmDesign), "html\import_fixed.htm")
        m_HelpTopics.Add(GetType(iwiDelim_frmDesign), "html\import_delim.htm")
        m_HelpTopics.Add(GetType(iwiExcel_frmDesign), "html\import_excel.htm")
        m_HelpTopics.Add(GetType(iwiHtml_frmDesign), "html\import_html.htm")
        m_HelpTopics.Add(GetType(iwiXml_frmDesign), "html\import_xml.htm")
        m_HelpTopics.Add(GetType(iwiWhole_frmDesign), "html\import_whole.htm")
        m_HelpTopics.Add(GetType(frmSWSplash), "html\order.htm")
    End Sub

    ''' <summary>
    ''' A missing file only shows a message box; the path is still returned, so the help call goes
    ''' ahead.
    ''' </summary>
    Friend Function Help_FileWarn() As String
        Dim helpfile As String = Help_File()
        Dim fi As New System.IO.FileInfo(helpfile)
        If Not fi.Exists Then
            IW_MsgBx("Help file not found." & vbNewLine & vbNewLine & helpfile)
        End If
        Return helpfile
    End Function

    Friend Function Help_File() As String
        Return AppPath("ImportWizard.chm")
    End Function

    Friend Sub Help_ShowIndex(ByVal ctl As Control)
        Help.ShowHelp(ctl, Help_FileWarn(), HelpNavigator.Index)
    End Sub

    Friend Sub Help_ShowToc(ByVal ctl As Control)
        Help.ShowHelp(ctl, Help_FileWarn(), HelpNavigator.TableOfContents)
    End Sub

    Friend Sub Help_ShowTopic(ByVal ctl As Control, ByVal topicfile As String)
        Help.ShowHelp(ctl, Help_FileWarn(), HelpNavigator.Topic, topicfile)
    End Sub

    Friend Sub Help_ShowForForm(ByVal frm As Form)
        If m_HelpTopics Is Nothing Then Help_Init()
        If (m_HelpTopics.Contains(frm.GetType)) Then
            Help_ShowTopic(frm, m_HelpTopics.Item(frm.GetType))
        Else
            Help_ShowToc(frm)
        End If
    End Sub

    Friend Sub Help_ProviderSetup(ByVal ctl As Control, ByVal helpprov As HelpProvider)
        If m_HelpTopics Is Nothing Then Help_Init()
        helpprov.HelpNamespace = Help_File()
        If (m_HelpTopics.Contains(ctl.GetType)) Then
            helpprov.SetHelpKeyword(ctl, m_HelpTopics.Item(ctl.GetType))
            helpprov.SetHelpNavigator(ctl, HelpNavigator.Topic)
            helpprov.SetShowHelp(ctl, True)
        Else
            helpprov.SetHelpNavigator(ctl, HelpNavigator.Index)
            helpprov.SetShowHelp(ctl, True)
        End If
    End Sub

    ''' <summary>
    ''' Sets no HelpNamespace and does not build the map, so the provider needs a namespace already,
    ''' such as the one Help_ProviderSetup assigns.
    ''' </summary>
    Friend Sub Help_ProviderSetTopic(ByVal ctl As Control, ByVal helpprov As HelpProvider, ByVal TopicFile As String)
        helpprov.SetHelpKeyword(ctl, TopicFile)
        helpprov.SetHelpNavigator(ctl, HelpNavigator.Topic)
        helpprov.SetShowHelp(ctl, True)
    End Sub

End Module
