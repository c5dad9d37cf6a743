''' <summary>
''' Copies an object by a BinaryFormatter round trip through memory; all types reached must be
''' Serializable, Shared fields aren't copied, and Nothing returns Nothing.
''' </summary>
Public Class DeepCloneHelper
    Public Shared Function DeepClone(Of T)(ByRef orig As T) As T
        If (ReferenceEquals(orig, Nothing)) Then
            Return Nothing
        End If
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        bf.Serialize(ms, orig)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Return bf.Deserialize(ms)
    End Function

End Class
