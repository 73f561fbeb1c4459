Imports System.Numerics

Public Class ContinuedFractionTests
    ''' <summary>
    ''' Reads an operand as Calculate does.
    ''' </summary>
    Private Shared Function Parse(text As String) As ContinuedFraction
        Dim message As String = "", cf As ContinuedFraction = Nothing
        ' If the input is rejected, the test fails with the parser's own message.
        Assert.True(Form1.ParseAndCheckInput(text, message, cf), message)
        Return cf
    End Function

    Private Shared Function Calc(a As String, op As Char, b As String) As ContinuedFraction
        Dim x As ContinuedFraction = Parse(a), y As ContinuedFraction = Parse(b)
        Select Case op
            Case "+"c : Return x + y
            Case "-"c : Return x - y
            Case "*"c : Return x * y
            ' Any other operator character divides.
            Case Else : Return x / y
        End Select
    End Function

    <Fact>
    Public Sub BuildsFromValuesAndTerms()
        ' 43/45 expands as 0, then 45/43 gives 1, 43/2 gives 21, and 2 gives 2.
        Assert.Equal("[0; 1, 21, 2] = 43/45 = 0 + (43/45) = 0.955555555555556", New ContinuedFraction(43, 45).ToString())
        ' A negative value starts with a floor term: −7/3 = −3 + 2/3, and 3/2 then gives 1, 2.
        Assert.StartsWith("[-3; 1, 2] = -7/3", New ContinuedFraction(New Rational(-7, 3)).ToString())
        Assert.StartsWith("[0; 10] = 1/10", New ContinuedFraction(0.1).ToString())
        Assert.StartsWith("[1; 2] = 3/2", New ContinuedFraction(1.5).ToString())
        Dim terms As New List(Of Rational) From {New Rational(1), New Rational(1), New Rational(2)}
        ' The second argument marks where the repeated block starts. Terms 1, 1, 2 with a block
        ' from index 1 print as [1; (1, 2), ...], whose value is sqrt(3).
        Dim periodic As New ContinuedFraction(terms, 1)
        Assert.StartsWith("[1; (1, 2), 1, 2", periodic.ToString())
        Assert.Equal(Math.Sqrt(3), periodic.ToDouble(), 6)
        ' [1; 2, 3] = 1 + 1/(2 + 1/3) = 1 + 3/7 = 10/7.
        Assert.Equal("10/7", New ContinuedFraction(New List(Of Rational) From {New Rational(1), New Rational(2), New Rational(3)}).ToNumDen().ToString())
    End Sub

    <Fact>
    Public Sub NegatesAndScales()
        ' −3/2 = −2 + 1/2.
        Assert.StartsWith("[-2; 2] = -3/2", (-New ContinuedFraction(3, 2)).ToString())
        Dim scaled As ContinuedFraction = New ContinuedFraction(3, 2) * New Rational(3)
        ' Scaling can leave a fractional term: [3; 2/3] = 3 + 3/2 = 9/2.
        Assert.StartsWith("[3; 2/3] = 9/2", scaled.ToString())
        Assert.True((New ContinuedFraction(3, 2) * New Rational(0)).IsZero)
    End Sub

    <Theory>
    <InlineData("[1;2]", "+"c, "[1;3]", "17/6")>
    <InlineData("1.5", "+"c, "1.25", "11/4")>
    <InlineData("-1.5", "+"c, "2.25", "3/4")>
    <InlineData("1/10", "-"c, "4/6", "-17/30")>
    <InlineData("203/520", "/"c, "1", "203/520")>
    <InlineData("203/520", "/"c, "-1", "-203/520")>
    <InlineData("99305541294/29643538010", "-"c, "50786893789/82197145315", "2303504772278061148/843119100850759835")>
    <InlineData("[1;2,3,4]", "*"c, "-3/7", "-43/70")>
    <InlineData("1", "-"c, "[2;1]", "-2")>
    Public Sub FiniteOperandsGiveExactValues(a As String, op As Char, b As String, value As String)
        Dim result As ContinuedFraction = Calc(a, op, b)
        Assert.Equal(value, result.ToNumDen().ToString())
        ' −1 means no repeating block was found, as expected when both operands are finite.
        Assert.Equal(-1, result.StartPeriodicPosition)
    End Sub

    <Fact>
    Public Sub DividingByZeroThrows()
        Assert.Throws(Of DivideByZeroException)(Function() New ContinuedFraction(3, 2) / New ContinuedFraction(0, 1))
    End Sub

    <Fact>
    Public Sub RemovesATrailingZeroAfterANegativeFirstTerm()
        Dim cf As New ContinuedFraction(-2, 1)
        ' Adding straight to the public terms list builds a value that ends in a zero term.
        cf.terms.Add(New Rational(0))
        cf.removeZeros()
        Assert.Equal("-2", String.Join(",", cf.terms))
    End Sub

    <Theory>
    <InlineData("[1,(2)]", "*"c, "3", 4.2426406871192848)>
    <InlineData("1", "/"c, "[1,(2)]", 0.70710678118654757)>
    <InlineData("1", "-"c, "[1,(2)]", -0.41421356237309515)>
    <InlineData("[1,(2)]", "+"c, "1/2", 1.9142135623730951)>
    Public Sub PeriodicOperandsKeepTheirValue(a As String, op As Char, b As String, value As Double)
        Dim result As ContinuedFraction = Calc(a, op, b)
        ' [1,(2)] is sqrt(2); results are compared to 8 decimal places.
        Assert.Equal(value, result.ToDouble(), 8)
    End Sub

    <Fact>
    Public Sub SumFindsThePeriod()
        ' sqrt(2) + 1/2 = [1; 1, 10, 1, 1, 1, 10, 1, 1, ...]
        Dim result As ContinuedFraction = Calc("[1,(2)]", "+"c, "1/2")
        Dim expected() As Integer = {1, 1, 10, 1, 1, 1, 10, 1, 1, 1, 10, 1, 1}
        For i As Integer = 0 To expected.Length - 1
            Assert.Equal(expected(i).ToString(), result.terms(i).ToString())
        Next
        ' Checking only for a multiple of 4 lets the stored tail hold several copies of the 4-term
        ' block.
        Dim period As Integer = result.terms.Count - result.StartPeriodicPosition
        Assert.Equal(0, period Mod 4)
    End Sub

    <Fact>
    Public Sub ComparesPrefixPairsBothWays()
        ' One operand is a prefix of the other, and they are compared both ways: [1; 2] = 3/2 and
        ' [1; 2, 3] = 10/7.
        Dim shorter As ContinuedFraction = Parse("[1;2]"), longer As ContinuedFraction = Parse("[1;2,3]")
        ' 3/2 > 10/7
        Assert.True(shorter > longer)
        Assert.False(longer > shorter)
        Assert.True(longer < shorter)
        Assert.True(shorter >= longer)
        Assert.True(longer <= shorter)
        Assert.True(shorter <> longer)
        ' 43/30 > 10/7
        Assert.True(Parse("[1;2,3,4]") > longer)
        Assert.False(longer > Parse("[1;2,3,4]"))
        ' [1; 5] = 6/5 is compared against a single-term 1.
        Assert.True(Parse("[1;5]") > Parse("1"))
        ' A second parse of the same text, so equality is tested by value, not by reference.
        Dim same As ContinuedFraction = Parse("[1;2]")
        Assert.True(shorter = same)
        Assert.False(shorter > same)
        Assert.False(shorter < same)
        Assert.True(shorter >= same)
    End Sub
End Class
