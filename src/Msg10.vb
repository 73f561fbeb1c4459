''' <summary>
''' Maps numeric codes to error text; entries containing {0} are composite-format templates to be
''' filled, for example with String.Format.
''' </summary>
Public Class Msg10
    Public Shared ReadOnly Property Num(i As Long) As String
        Get
            Select Case i
                Case 5
                    Return "Found an unknown or illegal token: {0}"
                Case 100
                    Return "Expression is empty."
                Case 101
                    Return "Missing a matching {0}."
                Case 102
                    Return "n/a: missing an operator "
                Case 103
                    Return "n/a: not all rows have the same number of columns."
                ' Codes other than 5 and 100 to 103 fall through to the generic message below.
                Case Else
            End Select
            Return "Unknown error."
        End Get
    End Property
End Class
