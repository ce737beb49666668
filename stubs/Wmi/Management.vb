' Stand-in for WMI: the few System.Management members that the uninstaller calls, answered from
' this machine. Mono's own System.Management throws NotImplementedException from Get.
Namespace System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly sClass As String

        Public Sub New(ByVal queryString As String)
            ' "Select * from Win32_X": the class is the last word of the query.
            Dim aWords() As String = queryString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            sClass = aWords(aWords.Length - 1)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim oItems As New List(Of ManagementObject)
            ' Only these two classes are answered. Any other class throws ArgumentException here,
            ' whereas System.Management throws ManagementException for an invalid class.
            If String.Equals(sClass, "Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then
                Dim oOS As New ManagementObject
                Dim sWindir As String = Environment.GetEnvironmentVariable("windir")
                If sWindir IsNot Nothing Then
                    oOS.Properties("WindowsDirectory") = sWindir
                    oOS.Properties("SystemDirectory") = sWindir & "\System32"
                End If
                If Environment.GetEnvironmentVariable("SystemDrive") IsNot Nothing Then
                    oOS.Properties("SystemDrive") = Environment.GetEnvironmentVariable("SystemDrive")
                End If
                oOS.Properties("Caption") = Environment.OSVersion.VersionString
                oItems.Add(oOS)
            ElseIf String.Equals(sClass, "Win32_LogicalDisk", StringComparison.OrdinalIgnoreCase) Then
                For Each sDrive As String In Environment.GetLogicalDrives()
                    Dim oDisk As New ManagementObject
                    oDisk.Properties("Caption") = If(sDrive.Length > 1, sDrive.TrimEnd("\"c), sDrive)
                    oItems.Add(oDisk)
                Next
            Else
                Throw New ArgumentException("Invalid class " & sClass)
            End If
            Return New ManagementObjectCollection(oItems)
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly oItems As List(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            oItems = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oItems.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If Not Properties.ContainsKey(propertyName) Then
                    ' A missing property throws ArgumentException in this stub, whereas
                    ' System.Management throws ManagementException.
                    Throw New ArgumentException("Not found: " & propertyName)
                End If
                Return Properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
