Option Explicit On
Option Strict On
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Serialization.Formatters.Binary

Namespace SessionStorage
<Serializable()> Friend Class SessionBag
    Inherits MarshalByRefObject
    Private m_Data As New Collection

    Sub Store(ByVal Key As String, ByVal Val As Object)
        ' Collection.Add throws if Key is already present, so Store never overwrites a value;
        ' Collection keys also match without regard to case.
        m_Data.Add(Val, Key)
    End Sub

    Function Retrieve(ByVal Key As String, Optional ByVal Default_Val As Object = Nothing) As Object
        ' A missing key yields Default_Val, which is Nothing when the caller omits it.
        If (m_Data.Contains(Key)) Then
            Retrieve = m_Data.Item(Key)
        Else
            Retrieve = Default_Val
        End If
    End Function

    Function Serialize() As Object
        Dim mem As New MemoryStream
        Dim bf As New BinaryFormatter
        bf.Serialize(mem, m_Data)
        ' The byte array is returned typed as Object, and Deserialize casts its argument back to
        ' Byte(), so only this output round-trips.
        Return mem.ToArray()
    End Function

    Sub Deserialize(ByVal o As Object)
        Dim bf As New BinaryFormatter
        Dim value() As Byte
        ' The bag is emptied before the cast and the read, so input that fails either step leaves
        ' the bag empty rather than unchanged.
        m_Data.Clear()
        value = DirectCast(o, Byte())
        Dim mem As New MemoryStream(value)
        m_Data = DirectCast(bf.Deserialize(mem), Collection)
    End Sub

    Sub Clear()
        m_Data.Clear()
    End Sub

End Class

End Namespace
