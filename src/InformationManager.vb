' Runs WMI queries and gives the caller the first matching object. GETOBJ asks the user for a
' class name and selects everything from it. GetNetworkAdaptorName reads IP-enabled adapter
' configurations. Both return inside the first loop pass, so any later results are never reached.
Imports System.Management

Public Class InformationManager

    Public Function GETOBJ() As Object

        Try
            Dim searcher As ManagementObjectSearcher

            searcher = New ManagementObjectSearcher("SELECT * FROM " + InputBox(""))

            Dim res As ManagementObjectCollection
            res = searcher.Get()

            For Each obj As ManagementBaseObject In res
                Return obj
            Next

            ' Reached only when the query yields nothing, so the caller receives the empty
            ' collection rather than Nothing.
            Return res
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try

    End Function

    Public Function GetNetworkAdaptorName() As Object

        Dim DeviceName As String = ""
        'Retrieve network adapter information using a Searcher object with a "Select" query
        Dim moSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration Where IPEnabled = True")
        Dim moCollection As ManagementObjectCollection = moSearcher.Get()

        'Read the adapter information stored in the WMI object (mo).
        For Each mo As ManagementObject In moCollection

            DeviceName = mo("Description").ToString().Trim()

            Dim IPAddress() As String = CType(mo("IPAddress"), String())
            Return mo
            'Exit here...
            'http://msdn.microsoft.com/en-us/library/system.management.managementobject.aspx

        Next mo

        ' When no adapter matches, the loop body never runs, so the caller gets this string
        ' instead of a ManagementObject.
        Return DeviceName
    End Function

End Class
