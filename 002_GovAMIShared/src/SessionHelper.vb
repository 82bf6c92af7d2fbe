' Shared constants: default session values, the ServerMode roles and the authentication,
' connection and configuration passphrases.
Public Class SessionHelper
    ''' <summary>
    ''' Unknown is listed first, so it is the value 0 that an unassigned ServerMode holds.
    ''' </summary>
    Public Enum ServerMode
        Unknown
        Center
        Client
        Citizen
    End Enum

    Public Const DefaultCid As String = "0000000000000000"
    Public Const DefaultPid As String = "0000000000000"
    Public Const DefaultRnd As String = "0000000000000000000000000000000000000000000000000000000000000000"
    Public Const DefaultDate As String = "0000-00-00 00:00:00"
    Public Const DefaultLocalEndPoint As String = "127.0.0.1"
    Public Const DefaultOfficeID As String = "00000"

    ''' <summary>
    ''' Const values are compiled into each referencing assembly, so changing these requires
    ''' rebuilding callers.
    ''' </summary>
    Public Const AuthenPhrase As String = "YOUR_AUTHEN_PHRASE"
    Public Const ConnectPhrase As String = "YOUR_CONNECT_PHRASE"
    Public Const ConfigPhrase As String = "YOUR_CONFIG_PHRASE"
End Class
