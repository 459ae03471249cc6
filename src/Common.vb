Imports System.IO
Imports System.Xml

''' <summary>
''' Holds what the whole library shares: the trace switch and the user's settings.
''' </summary>
Friend Module Common
    '
#Region "Member variables"
    '
    ''' <summary>
    ''' Errors are traced under the category "AutoComplete" when this switch, which an
    ''' application configures as "AutoComplete", is at TraceError or above.
    ''' </summary>
    Public ReadOnly Switch As New TraceSwitch("AutoComplete", "Traces the errors of the AutoComplete components.")
    '
#End Region
    '
#Region "Methods"
    '
    ''' <summary>
    ''' Gets a setting of the current user, or <paramref name="defaultValue"/> when it was never set.
    ''' </summary>
    Public Function GetUserSetting(ByVal name As String, ByVal defaultValue As String) As String
        Dim setting As XmlElement = FindSetting(LoadSettings(), name)
        If setting Is Nothing Then
            Return defaultValue
        End If
        Return setting.GetAttribute("value")
    End Function

    ''' <summary>
    ''' Sets a setting of the current user; it is kept in an XML file under the user's
    ''' application-data folder.
    ''' </summary>
    Public Sub SetUserSetting(ByVal name As String, ByVal value As String)
        Dim settings As XmlDocument = LoadSettings()
        Dim setting As XmlElement = FindSetting(settings, name)
        If setting Is Nothing Then
            setting = settings.CreateElement("setting")
            setting.SetAttribute("name", name)
            settings.DocumentElement.AppendChild(setting)
        End If
        setting.SetAttribute("value", value)
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        settings.Save(SettingsFile)
    End Sub

    Private ReadOnly Property SettingsFile() As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "QuabeTro", "AutoComplete", "Settings.xml")
        End Get
    End Property

    Private Function LoadSettings() As XmlDocument
        Dim settings As New XmlDocument
        If File.Exists(SettingsFile) Then
            settings.Load(SettingsFile)
        Else
            settings.AppendChild(settings.CreateElement("settings"))
        End If
        Return settings
    End Function

    Private Function FindSetting(ByVal settings As XmlDocument, ByVal name As String) As XmlElement
        Dim setting As XmlElement
        For Each setting In settings.DocumentElement.SelectNodes("setting")
            If setting.GetAttribute("name") = name Then
                Return setting
            End If
        Next
        Return Nothing
    End Function
    '
#End Region
    '
End Module
'
