''' <summary>
''' Runs expressions through a new ParseComplex for each case. Where arithmetic stays exact, it
''' checks the exact Rational parts; where functions go through System.Numerics, it checks Doubles
''' to 12 places. It also covers variables re-evaluated through vars and the text of thrown errors.
''' Some expressions switch shared modes in Global10, so the function test restores them.
''' </summary>
Public Class ParseComplexTests
    Private Shared Function Evaluate(expression As String) As Complex
        Return New ParseComplex().Evaluate(expression)
    End Function

    ''' <summary>
    ''' 2^3^2 = 64 shows that ^ groups from the left. −2^2 = −4 shows that unary minus applies after
    ''' ^. 2*6 and 3 = 4 shows that "and" binds tighter than *.
    ''' </summary>
    <Theory>
    <InlineData("2+3*4", "14")>
    <InlineData("8/2*2-1", "7")>
    <InlineData("2^3^2", "64")>
    <InlineData("-2^2", "-4")>
    <InlineData("2^-1", "1/2")>
    <InlineData("(5+2)2", "49")>
    <InlineData("2(3+1)", "8")>
    <InlineData("--3", "3")>
    <InlineData("((3-1)/2+2)*2", "6")>
    <InlineData("5!", "120")>
    <InlineData("2*6 and 3", "4")>
    <InlineData("7 mod 2", "1")>
    <InlineData("1<<4", "16")>
    <InlineData("NOT 0", "-1")>
    <InlineData("0!", "1")>
    Public Sub OperatorsFollowPrecedenceAndStayExact(expression As String, value As String)
        ' Integer powers and rational arithmetic stay exact, so the exact Rational text is
        ' compared.
        Dim z As Complex = Evaluate(expression)
        Assert.True(z.IsReal)
        Assert.Equal(value, z.pRe.ToString())
    End Sub

    <Theory>
    <InlineData("sin(pi/2)", 1.0)>
    <InlineData("cos(0)+exp(1)", 1 + Math.E)>
    <InlineData("ln(e)", 1.0)>
    <InlineData("logten 1000", 3.0)>
    <InlineData("sqrt(16)", 4.0)>
    <InlineData("atanh(0.5)", 0.54930614433405489)>
    <InlineData("acosh(2)", 1.3169578969248166)>
    <InlineData("abs(-3)", 3.0)>
    <InlineData("floor(2.7)+sign(-5)", 1.0)>
    <InlineData("&deg sin 30", 0.5)>
    <InlineData("&deg sqrt(16)", 4.0)>
    <InlineData("cos(Pi)", -1.0)>
    <InlineData("&h 1A", 26.0)>
    Public Sub FunctionsGiveTheirStandardValues(expression As String, value As Double)
        ' &deg and &h switch the angle mode and the number base in shared Global10 state. Finally
        ' puts both back, so later tests read radians and decimal numbers.
        Try
            Assert.Equal(value, Evaluate(expression).ToDouble(), 12)
        Finally
            Global10.angleMode = Global10.AngleModes.radians
            Global10.curBase = Global10.Base.Decimal
        End Try
    End Sub

    <Fact>
    Public Sub ComplexValuesAndVariables()
        Dim z As Complex = Evaluate("(1+2i)*(3-i)")
        Assert.Equal("5", z.pRe.ToString())
        Assert.Equal("5", z.pIm.ToString())
        Assert.Equal(-1.0, Evaluate("i^2").ToDouble(), 12)
        Assert.Equal(Math.Sqrt(2), Evaluate("abs(1+i)").ToDouble(), 12)
        Dim parser As New ParseComplex
        parser.vars.Add("k", New Complex(3.0))
        ' Evaluate with a dictionary reuses the last expression. k = 3 gives (6 − 1)² = 25, and a
        ' second dictionary with k = 1 gives 1.
        parser.Evaluate("(k*2-1)^2")
        Assert.Equal("25", parser.Evaluate(parser.vars).pRe.ToString())
        Dim other As New Dictionary(Of String, Complex) From {{"k", New Complex(1.0)}}
        Assert.Equal("1", parser.Evaluate(other).pRe.ToString())
    End Sub

    <Theory>
    <InlineData("", "Expression is empty.")>
    <InlineData("2+$", "Found an unknown or illegal token: 2+ [ $")>
    <InlineData("2 $ 3", "n/a: missing an operator")>
    <InlineData("(2+3", "Missing a matching ')'.")>
    <InlineData("(2+)", "Found an unknown or illegal token: (2+ [ ) ]")>
    <InlineData("(-2)!", "Found an unknown or illegal token: (-2) [ ! ]")>
    <InlineData("2+y", "y")>
    Public Sub ErrorsComeFromMsg10(expression As String, message As String)
        ' ThrowsAny accepts any exception type; only the message text is checked.
        Assert.Contains(message, Assert.ThrowsAny(Of Exception)(Function() Evaluate(expression)).Message)
    End Sub
End Class
