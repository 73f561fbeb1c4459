''' <summary>
''' The value type of ParseComplex: pRe + pIm·i with exact rational parts. + - * / and integer
''' powers stay exact; the other powers and the functions go through System.Numerics.Complex.
''' </summary>
Public Class Complex
    ''' <summary>
    ''' Exact real part. Rational's fields are ReadOnly, so a Complex changes only when pRe or pIm
    ''' is reassigned, as opChgSgn does.
    ''' </summary>
    Public pRe As Rational
    Public pIm As Rational

    ''' <summary>
    ''' The imaginary part is exactly zero, so IsReal holds for the new value.
    ''' </summary>
    Public Sub New(re As Double)
        Me.New(re, 0.0)
    End Sub

    Public Sub New(re As Double, im As Double)
        ' Each Double goes through Rational's Double constructor, which keeps the shortest text
        ' that reads back as the value: 0.1 becomes 1/10. NaN or an infinity throws
        ' OverflowException.
        Me.New(New Rational(re), New Rational(im))
    End Sub

    Public Sub New(re As Rational, im As Rational)
        pRe = re
        pIm = im
    End Sub

    Public Sub New(z As Complex)
        Me.New(z.pRe, z.pIm)
    End Sub

    ''' <summary>
    ''' Each read builds a new instance, so a caller may negate the result in place with opChgSgn
    ''' without changing later reads.
    ''' </summary>
    Public Shared ReadOnly Property zero As Complex
        Get
            Return New Complex(0.0)
        End Get
    End Property

    Public Shared ReadOnly Property one As Complex
        Get
            Return New Complex(1.0)
        End Get
    End Property

    Public Shared ReadOnly Property oneHalf As Complex
        Get
            Return New Complex(0.5)
        End Get
    End Property

    Public Shared ReadOnly Property i As Complex
        Get
            Return New Complex(0.0, 1.0)
        End Get
    End Property

    ''' <summary>
    ''' The test is exact, with no tolerance. A value coming back from System.Numerics with a tiny
    ''' imaginary residue such as 1E-16 counts as not real.
    ''' </summary>
    Public ReadOnly Property IsReal As Boolean
        Get
            Return pIm.IsZero
        End Get
    End Property

    ''' <summary>
    ''' The imaginary part is dropped.
    ''' </summary>
    Public Function ToDouble() As Double
        Return pRe.ToDouble
    End Function

    ''' <summary>
    ''' Negates in place, unlike the unary minus operator, which returns a new value.
    ''' </summary>
    Public Sub opChgSgn()
        pRe = -pRe
        pIm = -pIm
    End Sub

    Public Function opAbs() As Complex
        ' A real value keeps its exact rational magnitude, so -3/2 gives 3/2. Any other value goes
        ' through the Double modulus, so abs(1+i) is the Double nearest sqrt(2), read back as a
        ' decimal fraction.
        If IsReal Then Return New Complex(If(pRe.Sign < 0, -pRe, pRe), pIm)
        Return New Complex(opModulo())
    End Function

    ''' <summary>
    ''' re² + im², the square of the modulus.
    ''' </summary>
    Public Function opNorm() As Double
        ' The sum is exact and rounded once at the end: 1+2i gives 5.
        Return (pRe * pRe + pIm * pIm).ToDouble
    End Function

    Public Function opModulo() As Double
        Return Numerics.Complex.Abs(ToNumerics(Me))
    End Function

    Public Shared Operator +(a As Complex, b As Complex) As Complex
        Return New Complex(a.pRe + b.pRe, a.pIm + b.pIm)
    End Operator

    Public Shared Operator -(a As Complex, b As Complex) As Complex
        Return New Complex(a.pRe - b.pRe, a.pIm - b.pIm)
    End Operator

    Public Shared Operator -(a As Complex) As Complex
        Return New Complex(-a.pRe, -a.pIm)
    End Operator

    Public Shared Operator *(a As Complex, b As Complex) As Complex
        ' (a+bi)(c+di) = (ac−bd) + (ad+bc)i. For (1+2i)(3−i) that is 3+2 = 5 and −1+6 = 5, so
        ' 5+5i.
        Return New Complex(a.pRe * b.pRe - a.pIm * b.pIm, a.pRe * b.pIm + a.pIm * b.pRe)
    End Operator

    Public Shared Operator /(a As Complex, b As Complex) As Complex
        ' |b|² is exact. A zero divisor makes d zero, and the divisions below then throw
        ' DivideByZeroException from Rational.
        Dim d As Rational = b.pRe * b.pRe + b.pIm * b.pIm
        ' Multiplies a by the conjugate of b and divides by |b|². For 1/(1+i): d = 2, re = 1/2, im
        ' = -1/2.
        Return New Complex((a.pRe * b.pRe + a.pIm * b.pIm) / d, (a.pIm * b.pRe - a.pRe * b.pIm) / d)
    End Operator

    Public Shared Operator /(a As Complex, b As Double) As Complex
        Return a / New Complex(b)
    End Operator

    ''' <summary>
    ''' An integer exponent multiplies exactly by squaring; any other goes through Double.
    ''' </summary>
    Public Shared Operator ^(a As Complex, b As Complex) As Complex
        ' Falls back to the Double power when b has an imaginary part, is not an integer (as in
        ' 2^0.5), or has a magnitude that does not fit an Integer.
        If Not b.IsReal OrElse Not b.pRe.Den.IsOne OrElse Numerics.BigInteger.Abs(b.pRe.Num) > Integer.MaxValue Then
            Return FromNumerics(Numerics.Complex.Pow(ToNumerics(a), ToNumerics(b)))
        End If
        Dim n As Integer = CInt(Numerics.BigInteger.Abs(b.pRe.Num))
        ' Starting from one makes a zero exponent give 1, even for a zero base.
        Dim result As Complex = one
        Dim square As New Complex(a)
        ' Square-and-multiply over the bits of n, about log2 n multiplications. For 2^5: n=5 sets
        ' result 2 and square 4, n=2 sets square 16, and n=1 sets result 32.
        Do While n > 0
            If n Mod 2 = 1 Then result *= square
            n \= 2
            ' The last squaring is skipped because its value would never be used.
            If n > 0 Then square *= square
        Loop
        ' A negative exponent takes the reciprocal, so 2^-1 gives 1/2 and 0^-1 throws
        ' DivideByZeroException.
        If b.pRe.Sign < 0 Then result = one / result
        Return result
    End Operator

    Private Shared Function ToNumerics(z As Complex) As Numerics.Complex
        Return New Numerics.Complex(z.pRe.ToDouble, z.pIm.ToDouble)
    End Function

    Private Shared Function FromNumerics(z As Numerics.Complex) As Complex
        ' A NaN or infinite part, such as the one Log returns for zero, makes the constructor
        ' throw OverflowException.
        Return New Complex(z.Real, z.Imaginary)
    End Function

    Private Shared Function Apply(fn As Func(Of Numerics.Complex, Numerics.Complex), z As Complex) As Complex
        ' Every function built on this is only as exact as Double; each part of the result is then
        ' stored as the exact value of its shortest text.
        Return FromNumerics(fn(ToNumerics(z)))
    End Function

    Public Shared Function opLn(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Log, z)
    End Function

    Public Shared Function opExp(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Exp, z)
    End Function

    Public Shared Function opSin(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Sin, z)
    End Function

    Public Shared Function opCos(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Cos, z)
    End Function

    Public Shared Function optan(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Tan, z)
    End Function

    Public Shared Function opCot(z As Complex) As Complex
        ' 1/tan is taken in exact Rational arithmetic, so a tangent that comes back as exactly
        ' zero throws DivideByZeroException rather than giving an infinity.
        Return one / optan(z)
    End Function

    Public Shared Function opSec(z As Complex) As Complex
        Return one / opCos(z)
    End Function

    Public Shared Function opCsc(z As Complex) As Complex
        ' sin(0) is exactly 0, so opCsc(zero) throws DivideByZeroException.
        Return one / opSin(z)
    End Function

    Public Shared Function opASin(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Asin, z)
    End Function

    Public Shared Function opACos(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Acos, z)
    End Function

    Public Shared Function opAtan(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Atan, z)
    End Function

    Public Shared Function opASec(z As Complex) As Complex
        ' z = 0 throws DivideByZeroException before any Double work. opACotH, opASecH and opACscH
        ' share this.
        Return opACos(one / z)
    End Function

    Public Shared Function opSinH(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Sinh, z)
    End Function

    Public Shared Function opCosH(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Cosh, z)
    End Function

    Public Shared Function optanh(z As Complex) As Complex
        Return Apply(AddressOf Numerics.Complex.Tanh, z)
    End Function

    Public Shared Function opCotH(z As Complex) As Complex
        Return one / optanh(z)
    End Function

    Public Shared Function opSecH(z As Complex) As Complex
        Return one / opCosH(z)
    End Function

    Public Shared Function opCscH(z As Complex) As Complex
        Return one / opSinH(z)
    End Function

    ''' <summary>
    ''' asinh z = ln(z + sqrt(z² + 1)).
    ''' </summary>
    Public Shared Function opASinH(z As Complex) As Complex
        Return Apply(Function(c) Numerics.Complex.Log(c + Numerics.Complex.Sqrt(c * c + 1)), z)
    End Function

    ''' <summary>
    ''' acosh z = ln(z + sqrt(z + 1)·sqrt(z - 1)).
    ''' </summary>
    Public Shared Function opACosH(z As Complex) As Complex
        ' The product of two roots keeps the principal branch for Re z < 0, where sqrt(z² − 1)
        ' would not. At z = −2 it gives about 1.317 + πi, where the single root would give −1.317
        ' + πi.
        Return Apply(Function(c) Numerics.Complex.Log(c + Numerics.Complex.Sqrt(c + 1) * Numerics.Complex.Sqrt(c - 1)), z)
    End Function

    ''' <summary>
    ''' atanh z = ln((1 + z)/(1 - z))/2.
    ''' </summary>
    Public Shared Function opAtanH(z As Complex) As Complex
        ' At z = 0.5 this is ln 3 / 2 ≈ 0.5493.
        Return Apply(Function(c) Numerics.Complex.Log((1 + c) / (1 - c)) / 2, z)
    End Function

    Public Shared Function opACotH(z As Complex) As Complex
        Return opAtanH(one / z)
    End Function

    Public Shared Function opASecH(z As Complex) As Complex
        Return opACosH(one / z)
    End Function

    Public Shared Function opACscH(z As Complex) As Complex
        Return opASinH(one / z)
    End Function

    Public Shared Function opConjugate(z As Complex) As Complex
        Return New Complex(z.pRe, -z.pIm)
    End Function

    Public Shared Function opArg(z As Complex) As Complex
        ' Phase is the Double atan2 of the parts, and the result is real. Apart from angles such
        ' as 0, it is a Double approximation: -1 gives the Double nearest π.
        Return New Complex(ToNumerics(z).Phase)
    End Function
End Class
