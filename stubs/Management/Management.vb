' A stand-in for the WMI classes of System.Management, answering from this machine.
' Written for CaltaTor under Mono, whose System.Management throws NotImplementedException
' at New ManagementClass(...). Only what CaltaTor calls is declared (src/Code_Base.CheckedOutListAuditAndConsistency.vb):
'   New ManagementClass("Win32_NetworkAdapterConfiguration").GetInstances(): one object per
'     non-loopback adapter with a MAC, mo("IPEnabled") and mo("MacAddress") ("00:1A:2B:3C:4D:5E").
'   New ManagementClass("Win32_Processor").GetInstances(): one object whose
'     Properties("ProcessorId").Value is 16 hex digits derived from /proc/cpuinfo.
'   Any other class name gives an empty collection.

Imports System.Collections.Generic
Imports System.Net.NetworkInformation

Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly _className As String

        Public Sub New(path As String)
            _className = If(path, String.Empty)
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim items As New List(Of ManagementObject)
            Select Case _className.Trim().ToLowerInvariant()
                Case "win32_networkadapterconfiguration"
                    For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                        If nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                        Dim mac As String = FormatMac(nic.GetPhysicalAddress())
                        If mac Is Nothing Then Continue For
                        Dim ipEnabled As Boolean = nic.OperationalStatus = OperationalStatus.Up AndAlso
                            nic.GetIPProperties().UnicastAddresses.Count > 0
                        items.Add(New ManagementObject(New PropertyData("IPEnabled", ipEnabled),
                                                       New PropertyData("MacAddress", mac)))
                    Next
                Case "win32_processor"
                    items.Add(New ManagementObject(New PropertyData("ProcessorId", ProcessorIdFromCpuInfo())))
            End Select
            Return New ManagementObjectCollection(items)
        End Function

        ' WMI form: upper-case hex pairs joined by ":"; Nothing for an empty or all-zero address.
        Private Shared Function FormatMac(address As PhysicalAddress) As String
            Dim bytes As Byte() = If(address Is Nothing, Nothing, address.GetAddressBytes())
            If bytes Is Nothing OrElse bytes.Length = 0 OrElse Array.TrueForAll(bytes, Function(b) b = 0) Then Return Nothing
            Return String.Join(":", Array.ConvertAll(bytes, Function(b) b.ToString("X2")))
        End Function

        ' Linux has no ProcessorId. This hashes the fields of /proc/cpuinfo that name the processor
        ' (x86: vendor, family, model, stepping; ARM: implementer, part, revision, board serial) and
        ' leaves out what changes at run time or with a kernel or microcode update (MHz, bogomips,
        ' flags, microcode). Like Windows' ProcessorId it is stable per machine but not unique
        ' between machines with the same processor (ARM boards that report a Serial excepted).
        ' Nothing when /proc/cpuinfo is unreadable or names none of these fields.
        Private Shared Function ProcessorIdFromCpuInfo() As String
            Dim keys As String() = {"vendor_id", "cpu family", "model", "model name", "stepping",
                                    "CPU implementer", "CPU architecture", "CPU variant", "CPU part",
                                    "CPU revision", "Hardware", "Revision", "Serial", "Model",
                                    "cpu", "revision", "machine", "isa", "mvendorid", "marchid"}
            Dim found As New Dictionary(Of String, String)(StringComparer.Ordinal)
            Try
                For Each line As String In IO.File.ReadAllLines("/proc/cpuinfo")
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon <= 0 Then Continue For
                    Dim key As String = line.Substring(0, colon).Trim()
                    If Array.IndexOf(keys, key) >= 0 AndAlso Not found.ContainsKey(key) Then
                        found(key) = line.Substring(colon + 1).Trim()
                    End If
                Next
            Catch ex As Exception
                Return Nothing
            End Try
            If found.Count = 0 Then Return Nothing
            Dim ident As New Text.StringBuilder()
            For Each key As String In keys
                If found.ContainsKey(key) Then ident.Append(key).Append("="c).Append(found(key)).Append(ChrW(10))
            Next
            Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                Dim hash As Byte() = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(ident.ToString()))
                Return BitConverter.ToString(hash, 0, 8).Replace("-", "")
            End Using
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject)

        Private ReadOnly _items As List(Of ManagementObject)

        Friend Sub New(items As List(Of ManagementObject))
            _items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Implements IDisposable

        Public ReadOnly Property Properties As PropertyDataCollection

        Friend Sub New(ParamArray values As PropertyData())
            Properties = New PropertyDataCollection(values)
        End Sub

        ' mo("Name") in the calling code.
        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return Properties(propertyName).Value
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PropertyDataCollection
        Implements IEnumerable(Of PropertyData)

        Private ReadOnly _items As List(Of PropertyData)

        Friend Sub New(values As PropertyData())
            _items = New List(Of PropertyData)(values)
        End Sub

        ' Names compare case-insensitively, as in WMI; an unknown name throws, as WMI's "Not found" does.
        Default Public ReadOnly Property Item(propertyName As String) As PropertyData
            Get
                Dim found As PropertyData = _items.Find(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New ArgumentException("Not found: " & propertyName, NameOf(propertyName))
                Return found
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of PropertyData) Implements IEnumerable(Of PropertyData).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class PropertyData
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Friend Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

End Namespace
