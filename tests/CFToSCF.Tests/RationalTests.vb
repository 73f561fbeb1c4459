Imports System.Numerics

Public Class RationalTests
    ''' <summary>
    ''' 0.9555555555555556 stays its exact decimal, not 43/45. 1.2.3 fails the pattern and gives
    ''' Nothing.
    ''' </summary>
    <Theory>
    <InlineData("4567", "4567")>
    <InlineData("-2", "-2")>
    <InlineData("1.234", "617/500")>
    <InlineData("0.9555555555555556", "2388888888888889/2500000000000000")>
    <InlineData("1.5E-3", "3/2000")>
    <InlineData("2E3", "2000")>
    <InlineData("x", Nothing)>
    <InlineData("1.2.3", Nothing)>
    Public Sub ParseRationalReadsDecimalsExactly(text As String, value As String)
        ' Nothing selects CalcSettings.Culture's decimal separator, and the inputs written with a
        ' point rely on that separator.
        Dim r As Rational = Rational.ParseRational(text, Nothing)
        Assert.Equal(value, r?.ToString())
    End Sub

    <Fact>
    Public Sub FractionsDoublesAndZeroDenominators()
        Assert.Equal("-2/3", Rational.ParseFraction("-2/3").ToString())
        Assert.Equal("2/3", Rational.ParseFraction("4/6").ToString())
        Assert.Null(Rational.ParseFraction("1/x"))
        ' 0.1 is read from its shortest round-trip text, so it becomes exactly 1/10.
        Assert.Equal("1/10", New Rational(0.1).ToString())
        ' The sign moves to the numerator, and 2/−6 reduces by 2.
        Assert.Equal("-1/3", New Rational(2, -6).ToString())
        Assert.Throws(Of DivideByZeroException)(Function() New Rational(5, 0))
        Assert.Throws(Of DivideByZeroException)(Function() New Rational(1) / New Rational(0))
    End Sub

    <Fact>
    Public Sub ToDoubleKeepsPrecisionPastDoubleRange()
        Dim big As BigInteger = BigInteger.Pow(10, 400)
        Assert.Equal(1 / 3, New Rational(big, big * 3).ToDouble())
        Assert.Equal(-2.5, New Rational(-big * 5, big * 2).ToDouble())
        Assert.Equal(43 / 45, New Rational(43, 45).ToDouble())
        Assert.Equal(Math.PI, New Rational(BigInteger.Parse("125746440550033922591558818759082476517320881617"), BigInteger.Parse("40026335179498097948426608198945390727863324098")).ToDouble())
    End Sub

    <Fact>
    Public Sub LateBoundOperatorsResolve()
        ' Object-typed values make the operators bind at run time, including the Integer
        ' overloads: 1/2 · 1/3 + 1 = 7/6 and −1 − 1/2 = −3/2.
        Dim a As Object = New Rational(1, 2), b As Object = New Rational(1, 3)
        Assert.Equal("7/6", (a * b + 1).ToString())
        Assert.Equal("-3/2", (-1 - a).ToString())
        Assert.Equal("-1/2", (-a).ToString())
        Assert.True(a <> b)
        Assert.True(a > b)
    End Sub
End Class
