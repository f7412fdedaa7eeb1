' Stand-in for Windows' WMI service behind System.Management, which this machine lacks. It answers
' the WQL query SELECT * FROM <class> [WHERE <property> = <value>] for the classes of WMIs.csv,
' read from this machine at each Get(). Only the members that Updater calls are here.

Public Class ManagementObjectSearcher

    Private ReadOnly queryString As String

    Public Sub New(ByVal queryString As String)
        Me.queryString = queryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        ' Only SELECT * with at most one equality WHERE test parses here; any other query throws
        ' ArgumentException, whereas System.Management reports a bad query with a
        ' ManagementException.
        Dim query As Match = Regex.Match(queryString, "^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*(['""]?)(.*?)\3)?\s*$", RegexOptions.IgnoreCase)
        If Not query.Success Then Throw New ArgumentException("Invalid query: " & queryString)
        Dim found As IEnumerable(Of ManagementObject) = Instances(query.Groups(1).Value)
        If query.Groups(2).Success Then
            found = found.Where(Function(mo) String.Equals(Convert.ToString(mo(query.Groups(2).Value)), query.Groups(4).Value, StringComparison.OrdinalIgnoreCase))
        End If
        Return New ManagementObjectCollection(found)
    End Function

    Private Shared Function Instances(ByVal className As String) As IEnumerable(Of ManagementObject)
        Select Case className.ToLowerInvariant()
            Case "win32_operatingsystem"
                Return {New ManagementObject("Caption", Environment.OSVersion.VersionString, "Version", Environment.OSVersion.Version.ToString(), "CSName", Environment.MachineName)}
            Case "win32_process"
                ' ProcessId is an Integer here, whereas WMI gives it as UInt32.
                Return Process.GetProcesses().Select(Function(p) New ManagementObject("Name", p.ProcessName, "ProcessId", p.Id))
            Case "win32_networkadapterconfiguration"
                Return NetworkInterface.GetAllNetworkInterfaces().Select(
                    Function(adapter, index)
                        Dim addresses() As String = adapter.GetIPProperties().UnicastAddresses.Select(Function(a) a.Address.ToString()).ToArray()
                        Return New ManagementObject("Index", index, "Description", adapter.Description, "MACAddress", adapter.GetPhysicalAddress().ToString(),
                            "IPEnabled", adapter.OperationalStatus = OperationalStatus.Up AndAlso addresses.Length > 0, "IPAddress", addresses)
                    End Function)
            Case Else
                ' An unknown class also throws ArgumentException here, not WMI's
                ' ManagementException.
                Throw New ArgumentException("Invalid class: " & className)
        End Select
    End Function

End Class

Public Class ManagementObjectCollection
    Inherits ReadOnlyCollectionBase

    Friend Sub New(ByVal items As IEnumerable(Of ManagementObject))
        InnerList.AddRange(items.ToArray())
    End Sub

End Class

' The property grid lists an instance's WMI properties, by name and value, through this converter.
<TypeConverter(GetType(ManagementBaseObject.PropertyLister))>
Public Class ManagementBaseObject

    Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            ' An unknown property name throws KeyNotFoundException here, unlike System.Management,
            ' which throws ManagementException.
            Return Properties(propertyName)
        End Get
    End Property

    Friend Class PropertyLister
        Inherits TypeConverter

        Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
            Return New PropertyDescriptorCollection(CType(value, ManagementBaseObject).Properties.Select(Function(p) New WmiProperty(p.Key, p.Value)).ToArray())
        End Function

        Private Class WmiProperty
            Inherits SimplePropertyDescriptor

            Private ReadOnly value As Object

            Public Sub New(ByVal name As String, ByVal value As Object)
                MyBase.New(GetType(ManagementBaseObject), name, If(value Is Nothing, GetType(Object), value.GetType()), {ReadOnlyAttribute.Yes})
                Me.value = value
            End Sub

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return value
            End Function

            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Throw New NotSupportedException()
            End Sub
        End Class
    End Class

End Class

Public Class ManagementObject
    Inherits ManagementBaseObject

    Friend Sub New(ByVal ParamArray namesAndValues() As Object)
        For i As Integer = 0 To namesAndValues.Length - 1 Step 2
            Properties(CStr(namesAndValues(i))) = namesAndValues(i + 1)
        Next
    End Sub

End Class
