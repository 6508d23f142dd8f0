' Runs the application's startup steps in a fixed order. It appends the assembly version to
' CONSTVER, reads the font and language from settings, builds the language folder's file paths,
' loads both XML files, and fills m_MessageHashtable from the messages file. The file names must
' be set before loading, and the messages must be loaded before the duplicate-instance check,
' because that check's text comes from GetXMLMessage. MessageOutPut routes each message according
' to its flag.
Imports System.Xml

Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' Messages document, filled by loadXmlFile and read only by SetXMLMessage.
        ''' </summary>
        Private xmlMessagesDoc As XmlDocument
        ''' <summary>
        ''' messages XML
        ''' </summary>
        Private m_xmlMessagesFileName As String = ""
        ''' <summary>
        ''' item XML
        ''' </summary>
        Private m_xmlItemsFileName As String = ""
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles MyBase.Startup
            'get version data
            Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim asmVersion As Version = asm.GetName.Version
            CONSTVER += asmVersion.ToString.Substring(0, asmVersion.ToString.Length - 2)

            '设置的字体
            m_newFont = Settings.Font
            ''语言种类
            m_Language = Settings.Language

            SetXMLFileName(m_Language)
            loadXmlFile()
            SetXMLMessage()
            ' More than one process with this executable's name means another instance is running;
            ' after the message, End terminates this one.
            If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
                MessageOutPut(GetXMLMessage("DiagnosticsProcess"), E_MessageFlag.ErrorMessageStop)
                End
            End If
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shutdown

        End Sub


#Region "Set Xml Message"
        Private Sub SetXMLFileName(ByVal mLanguages As String)
            Try
                ' The path is relative and is resolved against the current working directory,
                ' under a folder named by the language setting; Path.Combine puts the separator of
                ' the system in between.
                m_xmlMessagesFileName = IO.Path.Combine(mLanguages, "Messages.XML")
                m_xmlItemsFileName = IO.Path.Combine(mLanguages, "Itemes.XML")

            Catch ex As Exception
                MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            End Try
        End Sub
        Private Sub SetXMLMessage()
            Dim node As XmlNode
            Dim ele As XmlElement
            Try
                If Not (xmlMessagesDoc Is Nothing) Then
                    ' "//setting" matches setting elements at any depth. Hashtable.Add throws on a
                    ' repeated name, and the loop then stops, so entries after the duplicate are
                    ' never loaded.
                    For Each node In xmlMessagesDoc.SelectNodes("//setting")
                        ele = node
                        m_MessageHashtable.Add(ele.GetAttribute("name"), ele.GetAttribute("value"))
                    Next
                End If

            Catch ex As Exception
                MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
            End Try
        End Sub
        Private Sub loadXmlFile()
            Try
                ' Created only on first use, so a repeated call reloads into the same objects.
                If xmlMessagesDoc Is Nothing Then
                    xmlMessagesDoc = New XmlDocument
                End If

                ' A missing file ends the application at once. A file that exists but fails to
                ' load shows the error, then ends it too.
                If IO.File.Exists(m_xmlMessagesFileName) Then
                    xmlMessagesDoc.Load(m_xmlMessagesFileName)
                Else
                    MsgBox("The XML configuration file does not exist.", MsgBoxStyle.Critical, "PXE Loder")
                    End
                End If

                If xmlItemsDoc Is Nothing Then
                    xmlItemsDoc = New XmlDocument
                End If

                If IO.File.Exists(m_xmlItemsFileName) Then
                    xmlItemsDoc.Load(m_xmlItemsFileName)
                Else
                    MsgBox("The XML configuration file does not exist.", MsgBoxStyle.Critical, "PXE Loder")
                    End
                End If
            Catch ex As Exception
                MessageOutPut(ex.Message, E_MessageFlag.ErrorMessageStop)
                End
            End Try
        End Sub
        ''' <summary>
        ''' MessageLogFile only logs. ErrorMessageLogFile and ErrorMessageStop both log and then
        ''' show a critical box, and neither ends the application. Any other flag shows an
        ''' information box without logging. The box title is looked up through
        ''' GetXMLMessage("FormTitle").
        ''' </summary>
        Private Sub MessageOutPut(ByVal msg As String, ByVal mFlag As Integer)
            Select Case mFlag
                Case E_MessageFlag.MessageLogFile
                    LogWrite(msg)
                Case E_MessageFlag.ErrorMessageLogFile
                    LogWrite(msg)
                    MsgBox(msg, MsgBoxStyle.Critical, GetXMLMessage("FormTitle"))
                Case E_MessageFlag.ErrorMessageStop
                    LogWrite(msg)
                    MsgBox(msg, MsgBoxStyle.Critical, GetXMLMessage("FormTitle"))
                Case Else
                    MsgBox(msg, MsgBoxStyle.Information, GetXMLMessage("FormTitle"))
            End Select

        End Sub
#End Region

    End Class


End Namespace
