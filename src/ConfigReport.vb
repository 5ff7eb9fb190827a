''' <summary>
''' Holds a description and a growing array of named integer parameters, emptied by ClearParameters
''' and extended by one slot on each AddParameter call.
''' </summary>
Public Class ConfigReport
    Public Description As String
    Public Structure Parameter
        Public Name As String
        Public Value As Integer
    End Structure
    Public Parameters() As Parameter
    Public Sub ClearParameters()
        Description = String.Empty
        Parameters = Nothing
    End Sub
    Public Sub AddParameter(ByVal aParameter As Parameter)
        If Parameters Is Nothing Then
            ReDim Parameters(0)
        Else
            ' Length is one past the upper bound, so this adds exactly one slot while keeping the
            ' existing entries.
            ReDim Preserve Parameters(Parameters.Length)
        End If
        Parameters(Parameters.GetUpperBound(0)) = aParameter
    End Sub
End Class
