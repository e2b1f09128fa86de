' Stand-in for WMI, the Windows management service, which Mono does not implement. It holds only
' the members that src/HardwareQueries/HardwareIdentifiers.vb calls and answers from the text file
' wmi.txt in the program's base directory: one instance a line, the class name, then tab-separated
' Name=Value pairs. Class and property names compare without case; no file means no instances.
Imports System.IO

Namespace System.Management

    Public Class SelectQuery
        Friend ReadOnly ClassName As String

        ' Takes a class name or a "SELECT * FROM class" query: the class is the last word.
        Public Sub New(ByVal queryOrClassName As String)
            Dim words() As String = queryOrClassName.Trim().Split(" "c)
            ClassName = words(words.Length - 1)
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly query As SelectQuery

        Public Sub New(ByVal query As SelectQuery)
            Me.query = query
        End Sub

        Public Sub New(ByVal queryString As String)
            Me.New(New SelectQuery(queryString))
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection(ManagementObject.InstancesOf(query.ClassName))
        End Function
    End Class

    Public Class ManagementClass
        Private ReadOnly className As String

        Public Sub New(ByVal className As String)
            Me.className = className
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Return New ManagementObjectCollection(ManagementObject.InstancesOf(className))
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject)
        Private ReadOnly instances As List(Of ManagementObject)

        Friend Sub New(ByVal instances As List(Of ManagementObject))
            Me.instances = instances
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return instances.GetEnumerator()
        End Function

        Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly objectPath As String
        Private properties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' A path such as win32_logicaldisk.deviceid="C:" names a class, a key property and its value.
        Public Sub New(ByVal path As String)
            objectPath = path
        End Sub

        Private Sub New(ByVal properties As Dictionary(Of String, String))
            Me.properties = properties
        End Sub

        ' Loads the instance that the path names, or throws when no instance of the file has that key.
        Public Sub [Get]()
            Dim dot As Integer = objectPath.IndexOf("."c)
            Dim equals As Integer = objectPath.IndexOf("="c)
            Dim keyName As String = objectPath.Substring(dot + 1, equals - dot - 1)
            Dim keyValue As String = objectPath.Substring(equals + 1).Trim(""""c)
            For Each instance As ManagementObject In InstancesOf(objectPath.Substring(0, dot))
                If instance.properties.ContainsKey(keyName) AndAlso instance.properties(keyName) = keyValue Then
                    properties = instance.properties
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("No instance at " & objectPath)
        End Sub

        ' A property that the instance lacks gives Nothing.
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim value As String = Nothing
                properties.TryGetValue(propertyName, value)
                Return value
            End Get
        End Property

        Public Sub Dispose()
        End Sub

        Friend Shared Function InstancesOf(ByVal className As String) As List(Of ManagementObject)
            Dim instances As New List(Of ManagementObject)
            Dim dataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wmi.txt")
            If Not File.Exists(dataFile) Then Return instances
            For Each line As String In File.ReadAllLines(dataFile)
                Dim fields() As String = line.Split(Chr(9))
                If String.Equals(fields(0).Trim(), className, StringComparison.OrdinalIgnoreCase) Then
                    Dim properties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For index As Integer = 1 To fields.Length - 1
                        Dim pair() As String = fields(index).Split(New Char() {"="c}, 2)
                        If pair.Length = 2 Then properties(pair(0).Trim()) = pair(1)
                    Next
                    instances.Add(New ManagementObject(properties))
                End If
            Next
            Return instances
        End Function
    End Class

End Namespace
