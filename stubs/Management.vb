'------------------------------------------------------------------------------
' Stand-in for the System.Management (WMI) members that GetVolumeSN uses.
' WMI is a Windows service and is not here. This answers Win32_LogicalDisk for
' this machine: the root volume "/" is its system drive, so its Caption is "C:",
' and its VolumeSerialNumber is taken from the device number of the root file
' system in /proc/self/mountinfo. Other drives answer their own name and no serial.
'------------------------------------------------------------------------------
Namespace Global.System.Management

    Public Class ManagementObject
        Private ReadOnly myProperties As New PropertyDataCollection

        ' path: Win32_LogicalDisk='<drive>'
        Public Sub New(ByVal path As String)
            Dim Drive As String = path.Substring(path.IndexOf("'"c) + 1).TrimEnd("'"c)
            If Drive = "/" Then
                myProperties.Add(New PropertyData("Caption", "C:"))
                myProperties.Add(New PropertyData("VolumeSerialNumber", RootSerial()))
            Else
                myProperties.Add(New PropertyData("Caption", Drive))
                myProperties.Add(New PropertyData("VolumeSerialNumber", Nothing))
            End If
        End Sub

        Public ReadOnly Property Properties As PropertyDataCollection
            Get
                Return myProperties
            End Get
        End Property

        ' Eight hex digits from the major:minor device number of the file system mounted on "/"
        Private Shared Function RootSerial() As String
            Dim Dev As String = Nothing
            For Each Line As String In IO.File.ReadAllLines("/proc/self/mountinfo")
                Dim Fields() As String = Line.Split(" "c)
                If Fields.Length > 4 AndAlso Fields(4) = "/" Then Dev = Fields(2)
            Next
            If Dev Is Nothing Then Return Nothing
            Dim Parts() As String = Dev.Split(":"c)
            Return ((CLng(Parts(0)) << 20) Or CLng(Parts(1))).ToString("X8")
        End Function
    End Class

    Public Class PropertyData
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class

    Public Class PropertyDataCollection
        Inherits List(Of PropertyData)
    End Class

End Namespace
