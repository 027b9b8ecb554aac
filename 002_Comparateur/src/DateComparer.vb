' Orders FileInfo objects by the integer between the first "_" and the first "." of their names,
' highest number first, for use with non-generic sorts.
Option Compare Text

Public Class DateComparer
    Implements IComparer

    Public Function Compare(ByVal info1 As Object, ByVal info2 As Object) As Integer _
        Implements IComparer.Compare

        ' Compare the numbers in the names of two FileInfo objects, highest first.
        Dim File1 As IO.FileInfo = CType(info1, IO.FileInfo)
        Dim File2 As IO.FileInfo = CType(info2, IO.FileInfo)

        Dim num1 As Integer = getNumFromName(File1.Name)
        Dim num2 As Integer = getNumFromName(File2.Name)

        If num1 < num2 Then
            Return 1
        ElseIf num1 > num2 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' For "log_42.txt", pos is 4 and pos2 is 7, so Left gives "log_42" and Right keeps its last
    ''' 6-4=2 characters, "42". Names need a "." and digits only between "_" and ".".
    ''' </summary>
    Public Function getNumFromName(ByVal name As String) As Integer
        Dim pos As Integer = InStr(name, "_")
        Dim pos2 As Integer = InStr(name, ".")
        Dim result As String = Strings.Left(name, pos2 - 1)

        result = Microsoft.VisualBasic.Right(result, result.Length - pos)
        Return CInt(result)
    End Function

End Class
