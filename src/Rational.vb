Imports System.Numerics
Imports System.Text.RegularExpressions

''' <summary>
''' An exact fraction Num/Den of BigIntegers, kept reduced with a positive denominator.
''' </summary>
Public Class Rational
    Public Enum Base
        Hexadecimal = 0
        [Decimal] = 1
        Octal = 2
        Binary = 3
    End Enum

    Public ReadOnly Num As BigInteger
    Public ReadOnly Den As BigInteger

    Public Sub New(numerator As BigInteger, denominator As BigInteger)
        If denominator.IsZero Then Throw New DivideByZeroException
        Dim gcd As BigInteger = BigInteger.GreatestCommonDivisor(numerator, denominator)
        If denominator.Sign < 0 Then gcd = -gcd
        Num = numerator / gcd
        Den = denominator / gcd
    End Sub

    Public Sub New(rtnl As Rational)
        Num = rtnl.Num
        Den = rtnl.Den
    End Sub

    ''' <summary>
    ''' The exact value of the shortest text that reads back as db: 0.1 gives 1/10, not the binary
    ''' fraction nearest to it.
    ''' </summary>
    Public Sub New(db As Double)
        If Double.IsNaN(db) OrElse Double.IsInfinity(db) Then Throw New OverflowException
        Dim invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim r As Rational = ParseRational(db.ToString("R", invariant), invariant)
        Num = r.Num
        Den = r.Den
    End Sub

    Public ReadOnly Property IsZero As Boolean
        Get
            Return Num.IsZero
        End Get
    End Property

    Public ReadOnly Property Sign As Integer
        Get
            Return Num.Sign
        End Get
    End Property

    ''' <summary>
    ''' Num and Den may be past Double's range, so the quotient is scaled by a power of two to 53
    ''' bits, rounded to the nearest integer in BigIntegers, and scaled back.
    ''' </summary>
    Public Function ToDouble() As Double
        If Num.IsZero Then Return 0.0
        Dim n As BigInteger = BigInteger.Abs(Num), d As BigInteger = Den
        Dim shift As Integer = 52 - CInt(Math.Floor(BigInteger.Log(n, 2) - BigInteger.Log(d, 2)))
        If shift >= 0 Then n <<= shift Else d <<= -shift
        Return Num.Sign * CDbl((2 * n + d) / (2 * d)) * Math.Pow(2, -shift)
    End Function

    Public Overrides Function ToString() As String
        If Den.IsOne Then Return Num.ToString()
        Return Num.ToString() & "/" & Den.ToString()
    End Function

    ''' <summary>
    ''' Reads an optional sign, digits, an optional decimal part and an optional exponent, exactly:
    ''' 1.5E-3 gives 3/2000. Returns Nothing when s is no such number. culture gives the decimal
    ''' separator; Nothing means CalcSettings.Culture.
    ''' </summary>
    Public Shared Function ParseRational(s As String, culture As Globalization.CultureInfo) As Rational
        If culture Is Nothing Then culture = CalcSettings.Culture
        Dim sep As String = Regex.Escape(culture.NumberFormat.NumberDecimalSeparator)
        Dim m As Match = Regex.Match(s, "^\s*([-+]?\d+)(?:" & sep & "(\d+))?(?:[eE]([-+]?\d+))?\s*$")
        If Not m.Success Then Return Nothing
        Dim decimals As String = m.Groups(2).Value
        Dim exponent As Integer = If(m.Groups(3).Success, Integer.Parse(m.Groups(3).Value), 0) - decimals.Length
        Dim num As BigInteger = BigInteger.Parse(m.Groups(1).Value & decimals)
        If exponent >= 0 Then Return New Rational(num * BigInteger.Pow(10, exponent), 1)
        Return New Rational(num, BigInteger.Pow(10, -exponent))
    End Function

    ''' <summary>
    ''' Reads "n/d", each side as ParseRational does. Returns Nothing when a side is no number.
    ''' </summary>
    Public Shared Function ParseFraction(s As String) As Rational
        Dim sides() As String = Split(s, "/")
        If sides.Length <> 2 Then Return Nothing
        Dim n As Rational = ParseRational(sides(0), Nothing)
        Dim d As Rational = ParseRational(sides(1), Nothing)
        If n Is Nothing OrElse d Is Nothing Then Return Nothing
        Return n / d
    End Function

    Public Shared Operator +(a As Rational, b As Rational) As Rational
        Return New Rational(a.Num * b.Den + b.Num * a.Den, a.Den * b.Den)
    End Operator

    Public Shared Operator -(a As Rational, b As Rational) As Rational
        Return New Rational(a.Num * b.Den - b.Num * a.Den, a.Den * b.Den)
    End Operator

    Public Shared Operator *(a As Rational, b As Rational) As Rational
        Return New Rational(a.Num * b.Num, a.Den * b.Den)
    End Operator

    Public Shared Operator /(a As Rational, b As Rational) As Rational
        Return New Rational(a.Num * b.Den, a.Den * b.Num)
    End Operator

    Public Shared Operator -(a As Rational) As Rational
        Return New Rational(-a.Num, a.Den)
    End Operator

    Public Shared Operator +(a As Rational, b As Integer) As Rational
        Return a + New Rational(b, 1)
    End Operator

    Public Shared Operator +(a As Integer, b As Rational) As Rational
        Return New Rational(a, 1) + b
    End Operator

    Public Shared Operator -(a As Rational, b As Integer) As Rational
        Return a - New Rational(b, 1)
    End Operator

    Public Shared Operator -(a As Integer, b As Rational) As Rational
        Return New Rational(a, 1) - b
    End Operator

    Public Shared Operator *(a As Rational, b As Integer) As Rational
        Return a * New Rational(b, 1)
    End Operator

    Public Shared Operator *(a As Integer, b As Rational) As Rational
        Return New Rational(a, 1) * b
    End Operator

    Public Shared Operator /(a As Rational, b As Integer) As Rational
        Return a / New Rational(b, 1)
    End Operator

    Public Shared Operator /(a As Integer, b As Rational) As Rational
        Return New Rational(a, 1) / b
    End Operator

    ''' <summary>
    ''' Compares a - b with 0; both denominators are positive.
    ''' </summary>
    Private Shared Function Compare(a As Rational, b As Rational) As Integer
        Return (a.Num * b.Den).CompareTo(b.Num * a.Den)
    End Function

    Public Shared Operator =(a As Rational, b As Rational) As Boolean
        Return Compare(a, b) = 0
    End Operator

    Public Shared Operator <>(a As Rational, b As Rational) As Boolean
        Return Compare(a, b) <> 0
    End Operator

    Public Shared Operator >(a As Rational, b As Rational) As Boolean
        Return Compare(a, b) > 0
    End Operator

    Public Shared Operator <(a As Rational, b As Rational) As Boolean
        Return Compare(a, b) < 0
    End Operator
End Class
