' Stand-in for Steamworks (Steamworks.NET): there is no store client on this machine, so the store
' never restarts the app, Init fails and no app is subscribed (unless a test says so).
Namespace Steamworks
    Public Structure AppId_t
        Public m_AppId As UInteger
        Public Sub New(value As UInteger)
            m_AppId = value
        End Sub
    End Structure
    Public Class SteamAPI
        ''' <summary>Always False: no store client to relaunch through.</summary>
        Public Shared Function RestartAppIfNecessary(appId As AppId_t) As Boolean
            Return False
        End Function
        ''' <summary>Always False: no store client running.</summary>
        Public Shared Function Init() As Boolean
            Return False
        End Function
    End Class
    Public Class SteamApps
        Private Shared ReadOnly _subscribed As New Dictionary(Of UInteger, Boolean)

        ''' <summary>False ("not subscribed") unless a test has called SetSubscribedForTest.</summary>
        Public Shared Function BIsSubscribedApp(appId As AppId_t) As Boolean
            SyncLock _subscribed
                Dim v As Boolean
                Return _subscribed.TryGetValue(appId.m_AppId, v) AndAlso v
            End SyncLock
        End Function

        ''' <summary>For tests only: sets what BIsSubscribedApp reports for appId.</summary>
        Public Shared Sub SetSubscribedForTest(appId As AppId_t, subscribed As Boolean)
            SyncLock _subscribed
                _subscribed(appId.m_AppId) = subscribed
            End SyncLock
        End Sub
    End Class
End Namespace
