' Normalises numeric strings that use either '.' or ',' as the decimal mark. ConvertNum treats '.'
' as the separator if present, otherwise ','. It cuts the fraction to two digits and rejoins the
' parts with the current culture's separator. The public functions return that text directly,
' parse it as a Double, or round it half-up to an Integer.
Imports System.Globalization

Public Class Number_Conversion
    Public Function ConvertDecimalSeparator_String(ByVal Value As String) As String
        Return ConvertNum(Value)
    End Function

    Public Function ConvertDecimalSeparator_Double(ByVal Value As String) As Double
        Return Convert.ToDouble(ConvertNum(Value))
    End Function
    Public Function ConvertDecimalSeparator_Integer(ByVal Value As String) As Integer
        Dim tmp As String = ConvertNum(Value)
        Dim seperator As Char
        ' By this point ConvertNum has swapped in the culture separator, so the split is repeated
        ' on whichever mark is now present.
        If tmp.Contains(".") Then
            seperator = "."
        Else
            seperator = ","
        End If
        Dim parts() As String = tmp.Split(seperator)
        ' The fraction is right-padded to two digits so "2.5" compares as 50 and rounds up to 3,
        ' while "2.49" stays 2. The + on the string part is numeric addition.
        If parts.Length > 1 AndAlso CDbl(parts(1).PadRight(2, "0"c)) >= 50.0# Then
            parts(0) += 1
        End If
        Return Convert.ToInt32(parts(0))
    End Function

    Private Function ConvertNum(ByVal Value As String) As String
        Dim tmp As String = Value
        Dim separator As Char
        Dim output As String
        If Value.Contains(".") Then
            separator = "."
        Else
            separator = ","
        End If
        Dim parts() As String = tmp.Split(separator)
        If parts.Length > 1 Then
            ' Truncates rather than rounds the fraction. For example, "3.14159" becomes "3" +
            ' separator + "14". Text with no separator is returned unchanged.
            If parts(1).Length > 2 Then
                output = parts(0) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + parts(1).Remove(2, parts(1).Length - 2)
            Else
                output = parts(0) + NumberFormatInfo.CurrentInfo.NumberDecimalSeparator + parts(1)
            End If
        Else
            output = parts(0)
        End If
        Return output
    End Function

End Class
