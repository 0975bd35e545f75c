' TEMPORARY declarations, to be replaced by the working Winsock stand-in
Namespace Global.AxMSWinsockLib
    Public Class DMSWinsockControlEvents_DataArrivalEvent
        Inherits EventArgs
    End Class
    Public Class AxWinsock
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize
        Public Property OcxState As AxHost.State
        Public Property CtlState As Integer
        Public Property Protocol As Integer
        Public Property RemoteHost As String
        Public Property RemotePort As Integer
        Public Property LocalHostName As String
        Public Property LocalIP As String
        Public Sub Bind(p As Integer, h As String)
        End Sub
        Public Sub Connect(h As String, p As Integer)
        End Sub
        Public Sub SendData(s As String)
        End Sub
        Public Sub GetData(ByRef s As String)
        End Sub
        Public Shadows Sub Close()
        End Sub
        Public Event DataArrival(sender As Object, e As DMSWinsockControlEvents_DataArrivalEvent)
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
Namespace Global.MSWinsockLib
    Public Enum ProtocolConstants
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum
    Public Enum StateConstants
        sckClosed = 0
        sckConnected = 7
    End Enum
End Namespace
