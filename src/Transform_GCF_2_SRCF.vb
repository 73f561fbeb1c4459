Public Class Transform_GCF_2_SRCF
    Public Shared Function GCF_2_SRCF(a() As Rational, b() As Rational) As List(Of Rational)
        'The minimal SRCF for a given GCF with minimal structural degree can be formed from the minimal GCF numerators and denominators.
        Dim largest As Integer = a.Length - 1
        Dim coefRef(largest) As Rational
        Dim coefQ As Rational = Nothing
        For i As Integer = 0 To largest
            If i = 0 Then
                coefRef(0) = b(0)
                ' coefQ is the running scale: each coefficient is b(i) times coefQ, then coefQ
                ' becomes 1 / (coefQ * a(i)).
                coefQ = New Rational(1.0) / a(0)
            ElseIf i = 1 AndAlso largest > 1 Then
                coefRef(1) = b(1) * coefQ
                coefQ = New Rational(1.0) / (coefQ * a(i))
            ElseIf i < largest Then
                coefRef(i) = b(i) * coefQ
                coefQ = New Rational(1.0) / (coefQ * a(i))
            Else
                ' Only the final term adds its own numerator a(i). With a single-element input
                ' this branch never runs, so a(0) only sets coefQ.
                coefRef(i) = (b(i) + a(i)) * coefQ 'The leading coefficient structural degree.
            End If
        Next
        Dim r As New List(Of Rational)
        r.AddRange(coefRef)
        Return r
    End Function
End Class
