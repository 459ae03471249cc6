' Fetches localized message strings from the assembly's Strings resources and can fill in format
' arguments. The ResourceManager is created once, on first use, and then shared.
Imports System.Resources

Friend Class Res
    '
#Region "Member variables"
    '
    Private Shared _Mgr As ResourceManager
    '
#End Region
    '
#Region "Methods"
    '
    Public Shared Function GetString(ByVal id As String, ByVal ParamArray args() As Object) As String
        Dim msg As String = GetString(id)
        If args IsNot Nothing AndAlso args.Length > 0 Then
            Try
                ' If the arguments do not fit the message pattern, the unformatted message is
                ' returned.
                Return String.Format(msg, args)
            Catch x As Exception
                Trace.WriteLine(x.ToString)
                Return msg
            End Try
        Else
            Return msg
        End If
    End Function

    Public Shared Function GetString(ByVal id As String) As String
        If _Mgr Is Nothing Then
            SyncLock GetType(Res)
                ' Checked again inside the lock so that two threads arriving together create only
                ' one manager.
                If _Mgr Is Nothing Then
                    Dim name As String = GetType(Res).Assembly.GetName.Name + ".Strings"
                    _Mgr = New ResourceManager(name, GetType(Res).Assembly)
                End If
            End SyncLock
        End If
        Dim value As String
        Try
            value = _Mgr.GetString(id)
        Catch x As Exception
            If Switch.TraceError Then
                Trace.WriteLine(x.ToString, "AutoComplete")
            End If
            ' If the lookup throws, the id itself is returned as the text.
            value = id
        End Try
        Return value
    End Function
    '
#End Region
    '
End Class
