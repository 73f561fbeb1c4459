' Parses and evaluates a text expression over complex numbers in one pass. Evaluate(String) splits
' the whole text into the array mc with one combined regex, and appends an escape character as an
' end marker. A recursive-descent parser then walks that array with the cursor iC: AddSubsMultDiv
' handles + - * /, Pow handles ^ and unary signs, and Token reads one operand. Token can also
' switch number base, angle unit, imaginary letter or decimals in the middle of an expression, and
' a base switch re-tokenizes the rest of the array. Evaluate(Dictionary) reuses the last
' tokenization, so Evaluate(String) must run first.
Imports System.Linq.Enumerable
Imports System.Text.RegularExpressions
Imports System.Globalization

Public Class ParseComplex

    ''' <summary>
    ''' These are pi/180 and pi/200: multiplying a degree or gradian value by them gives radians, so
    ''' 90 degrees becomes about 1.5708.
    ''' </summary>
    Public Const degree2Radians As Double = 0.017453292519943295, centesimal2Rad As Double = 0.015707963267948967
    ''' <summary>
    ''' Fixed to en-US so parsing does not depend on the machine's culture; the decimal separator is
    ''' '.' and the group separator is ','.
    ''' </summary>
    Private Shared cultureInfo As New CultureInfo("en-US")

    ''' <summary>
    ''' sNum is the number pattern and ReTot the full tokenizer; Initialize rebuilds both whenever
    ''' the base or the imaginary letter changes.
    ''' </summary>
    Private sNum As String, ReNum As Regex, ReTot As Regex
    ''' <summary>
    ''' Parser state shared by all methods: mc holds the tokens, iC indexes the current one and m
    ''' mirrors mc(iC). mc1 keeps the match collection that errorAt reads, and LP and RP count
    ''' opened and closed parentheses.
    ''' </summary>
    Private m As Match, mc() As Match, mc1 As MatchCollection, iC As Integer, LP As Integer, RP As Integer
    Public Sub New()
        Initialize()
    End Sub
    ''' <summary>
    ''' Longer names come before their prefixes (acosh before acos, sqrt before sqr), so the
    ''' alternation tries the full name first.
    ''' </summary>
    Public ReadOnly sImFn As String = "logtwo|logten|acosh|acoth|acsch|asech|asinh|atanh|floor|round|norm|conj|coth|csch|sech|acos|acot|acsc|asec|asin|atan|cosh|sign|sinh|sqrt|tanh|abs|cos|cot|csc|exp|log|sec|sin|sqr|tan|ln|re|im"
    ''' <summary>
    ''' Token looks up variable values here by name; Evaluate(String) evaluates against this
    ''' dictionary.
    ''' </summary>
    Public vars As New Dictionary(Of String, Complex)

    Public Property Imaginary() As String
        Get
            Return sImg
        End Get
        Set(ByVal nValue As String)
            ' Any value other than i or j falls back to i, and the tokenizer is then rebuilt.
            If nValue <> "i" AndAlso nValue <> "j" Then nValue = "i"
            sImg = nValue
            Initialize()
        End Set
    End Property

    Public Property decimals() As Integer
        Get
            Return nDec
        End Get
        Set(ByVal nValue As Integer)
            ' An out-of-range value is set to 15, not to the nearer bound, so -1 also becomes 15.
            If nValue > 15 OrElse nValue < 0 Then nValue = 15
            nDec = nValue
        End Set
    End Property

    Private _signoDecimal As String
    ''' <summary>
    ''' Builds the number pattern for the current base and the combined tokenizer ReTot. Any
    ''' exception is ignored, and ReTot then stays as it was.
    ''' </summary>
    Private Sub Initialize()
        Try
            _signoDecimal = cultureInfo.NumberFormat.NumberDecimalSeparator
            Dim _sSepMigliaia As String = cultureInfo.NumberFormat.NumberGroupSeparator
            ' Char code 160 is a non-breaking space; in that case an ordinary space is also
            ' accepted as a group separator. Otherwise the separator is escaped for the regex.
            If Asc(_sSepMigliaia) = 160 Then _sSepMigliaia = "( |" & _sSepMigliaia & ")" Else _sSepMigliaia = "\" & _sSepMigliaia
            ' A number is either digits in groups of three, such as 1,234, with an optional
            ' fraction, or a digit followed by any digits and separators. Either form may take an
            ' exponent with spaces before its sign, as in 1.5e -3. A leading separator, as in .5,
            ' does not start a number.
            sNum = "(?<num>((\d{1,3}((" & _sSepMigliaia & "\d{3})*(?!\d))(\" & _signoDecimal & "[0-9]+)?)|[\d]{1}[\" & _signoDecimal & "\d]*)([eE](\s*)[-+]?[0-9]+)?)"
            ' In hexadecimal mode a number still starts with a digit, and the letters a to f are
            ' digits after it, so "1A" is one number.
            If curBase = Base.Hexadecimal Then sNum = "(?<num>\d[\da-fA-F]*(\" & _signoDecimal & "[\da-fA-F]+)?)"
            ReNum = New Regex(sNum)

            Dim sNoVar As String = "(?![a-zA-Z_]+)"       'A char after a var is not a var


            ' &dec takes one or two digits. "deg" is listed before the single letters so that
            ' "&deg" is not read as "&d".
            Dim sMode As String = "(?i)(?<mode>(&dec\s*(?<dec>\d{1,2})|&(rad|deg|grad|[hobdij])))(?-i)"       '(?i) case insensitive
            ' The num and op groups let the parser tell operands from the operators + - * / ^;
            ' parentheses match bare.
            Dim sNums_op As String = "(?i)(?<numop>" & sNum & "|(?<op>[-+*/\^]))(?-i)|\(|\)" 'numerical expression and operator
            Dim sFn As String = "(?i)(?<fn>" & sImFn & ")" & sNoVar & "(?-i)"               'Math Function
            Dim slOp As String = "(?i)(?<lop>\<\<|\>\>|nand|mod|and|nor|xor|not|or|%|!)" & sNoVar & "(?-i)"          'Logical operators
            ' e is case sensitive and pi is not; the lookahead keeps a word such as pix from being
            ' read as a constant.
            Dim sCnt As String = "(?<cnt>e|(?i)pi)" & sNoVar 'Constants
            Dim sVar As String = "(?<vars>[_a-zA-Z]\w*)+" 'A variable is any word not beginning with a digit
            ' Catch-all, so an unknown symbol becomes an 'any' token that Token reports rather
            ' than skips. Whitespace is never matched, so it disappears between tokens.
            Dim sUnk As String = "(?<any>[^\s←\,\.])+|(?<any>\,|\.)+"
            ' \e matches the escape character Chr(27) that Evaluate appends as the end marker.
            Dim sEnd As String = "(?<end>\e)+"

            ' The alternatives are tried in this order at each position, so mode switches win over
            ' everything, functions and logical operators win over variable names, and the
            ' catch-all comes last.
            ReTot = New Regex(String.Join("|", sMode, sNums_op, sFn, slOp, sCnt, sVar, sEnd, sUnk))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Evaluates the current token array against the given variables, so the same expression can be
    ''' evaluated again with new values without re-tokenizing.
    ''' </summary>
    Public Function Evaluate(ByVal vars As Dictionary(Of String, Complex)) As Complex
        Try
            ' Token reads the variables from the field.
            Me.vars = vars
            iC = 0
            LP = 0
            RP = 0
            m = mc(0)
            Evaluate = AddSubsMultDiv() 'Includes
            If LP <> RP Then Throw New Exception(String.Format(Msg10.Num(101), "'('"))
            ' The cursor must stop on the end marker, which is the last token. Anything left
            ' before it, as in '2 3', is reported with its position.
            If iC + 1 < Count(mc) Then Throw New Exception(Msg10.Num(102) & " " & errorAt(iC))
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Evaluate(ByVal expression As String) As Complex
        Try
            If expression.Length = 0 Then Throw New Exception(Msg10.Num(100))
            ' Chr(27) marks the end; every parse stops on it because it is neither an operator nor
            ' an operand.
            mc1 = ReTot.Matches(expression & Chr(27))
            ReDim mc(mc1.Count - 1)
            ' Copying into an array lets InsertOptor and ChangePattern add tokens in place.
            mc1.CopyTo(mc, 0)
            Return Evaluate(vars)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of a sum of products, worked left to right. For 2+3*4, Pow gives 2, then +
    ''' reads 3, the inner loop multiplies it by 4, and 12 is added for 14. Parenthesized groups
    ''' re-enter here from Token.
    ''' </summary>
    Private Function AddSubsMultDiv() As Complex
        Try
            Dim lOptor As Char
            AddSubsMultDiv = Pow()
            ' Products before the first + or - are folded straight into the running result.
            Do While InStr("*/", m.Value)
                lOptor = CChar(m.Value)
                Advance()
                If lOptor = "*" Then AddSubsMultDiv *= Pow() Else AddSubsMultDiv /= Pow()
            Loop
            Dim operand As Complex = AddSubsMultDiv
            Do While InStr("-+", m.Value)
                lOptor = CChar(m.Value)
                Advance()
                ' Each term after + or - is built on its own, so * and / bind tighter than the
                ' sign before them.
                operand = Pow()

                Do While InStr("*/", m.Value)
                    Dim Op As Char = CChar(m.Value)
                    Advance()
                    If Op = "*" Then operand *= Pow() Else operand /= Pow()
                Loop

                If lOptor = "+" Then
                    AddSubsMultDiv += operand
                ElseIf lOptor = "-" Then
                    AddSubsMultDiv -= operand
                End If
            Loop

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads one operand with its unary sign and applies any ^ chain left to right, so 2^3^2 gives
    ''' 64. The sign is applied after the powers, so -2^2 gives -4. In 2^-1, the exponent's own sign
    ''' comes back through pwSign and is applied before raising.
    ''' </summary>
    Private Function Pow() As Complex
        Dim lSign As Integer = 1
        Try
            Pow = Token(lSign)
            Do While InStr("^", m.Value)
                Advance()
                Dim pwSign As Integer = 1
                Dim Pw As Complex = Token(pwSign)
                If pwSign = -1 Then Pw.opChgSgn()
                Pow ^= Pw
            Loop
        Catch ex As Exception
            Throw
        End Try
        If lSign = -1 Then
            Pow = -Pow
        End If
    End Function

    'Insert operator to the current position in the array
    Private Sub InsertOptor(ByVal sOptor As String)
        Dim i As Integer
        ' The array grows by one, and the loop shifts the tokens from iC onward one place right,
        ' freeing mc(iC).
        ReDim Preserve mc(mc.Length)
        'Move subsequent elements (from right to left)
        For i = Count(mc) - 1 To iC Step -1
            mc(i) = mc(i - 1)
        Next i
        'Insert the operator as a match
        ' Only * and ^ are recognised here. Any other string gives a failed match.
        m = Regex.Match(sOptor, "(?<op>[*\^])")
        ' The new operator becomes the current token, so the caller's operator loop picks it up
        ' next; for 2x, the tokens 2 and x become 2, * and x.
        mc(iC) = m

    End Sub

    Private Sub Advance()
        iC += 1
        m = mc(iC)
    End Sub

    ''' <summary>
    ''' Reads one operand starting at m and leaves m on the token after it. Leading + and - signs
    ''' are counted into sign for Pow to apply. Mode tokens before and after the operand are used up
    ''' here, so '&amp;deg sin 90' works.
    ''' </summary>
    Private Function Token(Optional ByRef sign As Integer = 1) As Complex
        Dim lVal As Double, dVal As Decimal, Reals As Double
        Dim nvars As Complex = Nothing
        Try
            'Manages a possible mode change to decimal, hexadecimal, binary...
            Do While m.Groups("mode").Success
                If m.Groups("dec").Success Then
                    nDec = Integer.Parse(m.Groups("dec").Value)
                Else
                    Select Case LCase(m.Value)
                        Case "&rad" : angleMode = AngleModes.radians
                        Case "&deg" : angleMode = AngleModes.degree
                        Case "&grad" : angleMode = AngleModes.gradian
                        Case "&h" : curBase = Base.Hexadecimal : ChangePattern()
                        Case "&d" : curBase = Base.Decimal : ChangePattern()
                        Case "&o" : curBase = Base.Octal : ChangePattern()
                        Case "&b" : curBase = Base.Binary : ChangePattern()
                        Case "&i" : sImg = "i"
                        Case "&j" : sImg = "j"
                    End Select
                End If
                Advance()
            Loop

            If m.Value = "(" Then
                Advance()
                LP += 1
                nvars = AddSubsMultDiv() ' nvars = Evaluate data between parentheses
                ' After the inner expression the cursor must be on a closing parenthesis, so
                ' '(1+2' fails here.
                If m.Value <> ")" Then Throw New Exception(String.Format(Msg10.Num(101), "')'"))
                RP += 1
                Advance()
                'Check (5+2)2 ->(5+2)^2, (5+2)(2) ->(5+2)*(2) or (5+2)cos() ->(5+2)*cos()
                If m.Groups("num").Success OrElse InStr(Imaginary & "(", m.Value) OrElse m.Groups("fn").Success Then
                    ' A number right after ')' becomes an exponent, so (5+2)2 gives 49; an
                    ' imaginary letter, '(' or a function becomes a product instead.
                    If m.Groups("num").Success Then
                        InsertOptor("^")
                    Else
                        InsertOptor("*")
                    End If

                End If
            ElseIf m.Groups("num").Success Then
                If curBase = Base.Decimal Then
                    ' Spaces are removed first because the exponent pattern allows them, as in 1e
                    ' 3. With en-US, NumberStyles.Any accepts group commas, so 1,234 reads as
                    ' 1234.
                    If Double.TryParse(m.Value.Replace(" ", ""), NumberStyles.Any, cultureInfo, lVal) = False Then
                        Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
                    Else
                        nvars = New Complex(lVal)
                    End If
                Else
                    ' Other bases go through the digit-by-digit parser, and the value is stored as
                    ' a Rational real part with a zero imaginary part.
                    If TryParseHexDecOctBinBaseNum(m.Value, dVal) = False Then
                        Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
                    Else
                        Dim nR As New Rational(CDbl(dVal))
                        nvars = New Complex(nR, New Rational(0.0))
                    End If
                End If
                Advance()
                'Check 2x -> 2*x
                If m.Groups("vars").Success OrElse InStr(Imaginary & "(", m.Value) Then InsertOptor("*")
                'Evaluate vars
            ElseIf m.Groups("vars").Success Then
                ' The imaginary letter means i unless a variable of that name is defined, which
                ' then takes precedence.
                If m.Value = Imaginary AndAlso Not vars.ContainsKey(m.Value) Then
                    nvars = Complex.i
                Else
                    Try
                        ' An unknown name makes the lookup fail; its message is extended with the
                        ' bracketed position of the name.
                        nvars = New Complex(vars(m.Value))
                    Catch ex As Exception
                        Throw New Exception(ex.Message & vbNewLine & errorAt(iC))
                    End Try
                End If
                Advance()
                Exit Try
                'Constants
            ElseIf m.Groups("cnt").Success Then
                Select Case LCase(m.Value)
                    Case "e" : nvars = New Complex(Math.E)
                    Case "pi" : nvars = New Complex(Math.PI)
                End Select
                Advance()
                Exit Try
            ElseIf InStr("-+", m.Value) Then
                ' A run of signs collapses into one, so '--3' flips the sign twice and gives +3.
                Do While InStr("-+", m.Value)
                    If m.Value = "-" Then sign = -sign
                    Advance()
                Loop
                Dim newsign As Integer = 1
                nvars = Token(newsign)
            ElseIf m.Groups("any").Success Then
                ' Unrecognised text such as '$' stops evaluation, with that token marked in the
                ' message.
                Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
            End If
            'Functions          
            If m.Groups("fn").Success Then
                Dim m_A As Match = m
                Advance()
                Dim newsign As Integer = 1
                nvars = Token(newsign)
                nvars = New Complex(EvalFn(m_A.Value, nvars))
                'Logical operators
            ElseIf m.Groups("lop").Success Then
                ' Postfix factorial on the operand just read; it accepts only a real, non-negative
                ' whole number.
                If m.Value = "!" Then
                    If nvars Is Nothing OrElse Not nvars.IsReal Then Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
                    Dim Factorial As Double = nvars.ToDouble
                    If Factorial <> Math.Floor(Factorial) OrElse Factorial < 0 Then Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
                    If Factorial = 0 Then Factorial = 1
                    ' This multiplies down from n-1 to 2, so 5! = 5*4*3*2 = 120 and 0! = 1. Negative,
                    ' non-integer and complex operands raise an error.
                    For n As Integer = CInt(Factorial - 1) To 2 Step -1
                        Factorial *= n
                    Next n
                    nvars = New Complex(Factorial)
                    Advance()
                    Exit Try
                End If
                ' A binary operator takes the operand already read as its left side and parses the
                ' next operand as its right side; 'not' is a prefix and reads no left side. Both
                ' sides must be real and are converted to Long for the bit operations, so 1 << 3
                ' gives 8 and 6 and 3 gives 2.
                Dim m_B As Match = m, op As String = LCase(m.Value)
                Advance()
                If op <> "not" Then 'not requires only one operand
                    If Not nvars.IsReal Then Throw New ArgumentOutOfRangeException
                    Reals = nvars.pRe.ToDouble
                End If
                Dim newsign As Integer = 1
                Dim nvarsOp As Complex = Token(newsign)
                If Not nvarsOp.IsReal Then Throw New ArgumentOutOfRangeException()
                lVal = nvarsOp.pRe.ToDouble
                Select Case LCase(m_B.Value)
                    Case "<<" : nvars = New Complex(CLng(Reals) << CInt(lVal))  'Shift Left
                    Case ">>" : nvars = New Complex(CLng(Reals) >> CInt(lVal))  'Shift Right
                    Case "nand" : nvars = New Complex(Not (CLng(Reals) And CLng(lVal)))  'Logical Nand
                    Case "and" : nvars = New Complex((CLng(Reals)) And (CLng(lVal)))  'Logical And
                    ' Mod works on the Double values, so 7.5 mod 2 gives 1.5.
                    Case "mod", "%" : nvars = New Complex(Reals Mod lVal) 'Modulo
                    Case "nor" : nvars = New Complex(Not (CLng(Reals) Or CLng(lVal)))  'Logical Nor
                    Case "xor" : nvars = New Complex(CLng(Reals) Xor (CLng(lVal)))  'Logical Xor
                    Case "not" : nvars = New Complex(Not CLng(lVal)) 'Logical Not
                    Case "or" : nvars = New Complex(CLng(Reals) Or (CLng(lVal)))  'Logical Or
                End Select
            End If
            ' When no operand was read, only the end marker is tolerated, and Nothing is returned;
            ' anything else is an error.
            If nvars Is Nothing Then
                'fix error in exp expression
                If m.Value = Chr(27) Then Exit Try Else Throw New Exception(String.Format(Msg10.Num(5), errorAt(iC)))
            End If
        Catch ex As Exception
            Throw
        End Try
        'Manages a possible mode change after the operand
        Do While m.Groups("mode").Success
            If m.Groups("dec").Success Then
                nDec = Integer.Parse(m.Groups("dec").Value)
            Else
                Select Case LCase(m.Value)
                    Case "&rad" : angleMode = AngleModes.radians
                    Case "&deg" : angleMode = AngleModes.degree
                    Case "&grad" : angleMode = AngleModes.gradian
                    Case "&h" : curBase = Base.Hexadecimal : ChangePattern()
                    Case "&d" : curBase = Base.Decimal : ChangePattern()
                    Case "&o" : curBase = Base.Octal : ChangePattern()
                    Case "&b" : curBase = Base.Binary : ChangePattern()
                    Case "&i" : sImg = "i"
                    Case "&j" : sImg = "j"
                End Select
            End If
            Advance()
        Loop
        Return nvars
    End Function

    ''' <summary>
    ''' Rebuilds the tokenizer for the new base and re-tokenizes the rest of the expression from the
    ''' current mode token onward; tokens before iC are kept. In decimal mode, '&amp;h 1A' first
    ''' splits into 1 and the variable A. Joined as '&amp;h1A' plus the end marker, it re-matches 1A
    ''' as one hex number.
    ''' </summary>
    Private Sub ChangePattern()
        Try
            Initialize()
            Dim sEx As String = ""
            For n As Integer = iC To Count(mc) - 1
                sEx += mc(n).Value
            Next
            If Len(sEx) <> 0 Then
                mc1 = Regex.Matches(sEx, ReTot.ToString())
                ' The array is resized to the kept tokens plus the new matches, which replaces the
                ' old tail.
                ReDim Preserve mc(iC + mc1.Count - 1)
                mc1.CopyTo(mc, iC)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the expression from mc1 with the token at iErr in brackets, leaving out the end
    ''' marker; for '2+$' at index 2 this gives '2+ [ $ ] '. Any failure is ignored, and the text
    ''' built so far is returned.
    ''' </summary>
    Private Function errorAt(ByVal iErr As Integer) As String
        Dim i As Integer
        errorAt = ""
        Try
            For i = 0 To iErr - 1
                errorAt += mc1.Item(i).ToString()
            Next
            errorAt += " [ " & mc1.Item(i).ToString & " ] "
            For i = i + 1 To mc1.Count - 2 'Discard end '\e' matching
                errorAt = errorAt & mc1.Item(i).ToString()
            Next
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Applies a named function to one complex argument; it is shared, so it can be called without
    ''' a parser. Names are matched case-insensitively and grouped by length, and an unknown name
    ''' returns Nothing. Any error is thrown again as a plain Exception carrying the same message.
    ''' </summary>
    Public Shared Function EvalFn(ByVal fn As String, ByVal cjoA As Complex) As Complex
        EvalFn = Nothing
        Try
            fn = LCase(fn)
            Dim OutOfRange As Boolean = False
            ' The argument of a trigonometric function is scaled by the angle unit. In degree mode,
            ' sin 90 becomes sin(1.5708) = 1.
            Dim IsAngle As Boolean = Regex.IsMatch(fn, "^(sin|cos|tan|cot|sec|csc)$")
            If IsAngle AndAlso angleMode = AngleModes.degree Then
                cjoA *= New Complex(degree2Radians)
            ElseIf IsAngle AndAlso angleMode = AngleModes.gradian Then
                cjoA *= New Complex(centesimal2Rad)
            End If
            Select Case Len(fn)
                Case 6
                    Select Case fn
                        ' Base-2 and base-10 logarithms come from dividing the natural log, so
                        ' logtwo 8 gives 3.
                        Case "logtwo" : EvalFn = Complex.opLn(cjoA) / Math.Log(2)
                        Case "logten" : EvalFn = Complex.opLn(cjoA) / Math.Log(10)
                    End Select
                Case 5
                    Select Case fn
                        Case "acosh" : EvalFn = Complex.opACosH(cjoA)
                        Case "acoth" : EvalFn = Complex.opACotH(cjoA)
                        Case "acsch" : EvalFn = Complex.opACscH(cjoA)
                        Case "asech" : EvalFn = Complex.opASecH(cjoA)
                        Case "asinh" : EvalFn = Complex.opASinH(cjoA)
                        Case "atanh" : EvalFn = Complex.opAtanH(cjoA)
                        Case "floor"
                            ' floor, round and sign use only the real part and reject a non-zero
                            ' imaginary part through OutOfRange.
                            EvalFn = New Complex(Math.Floor(cjoA.pRe.ToDouble))
                            If Not cjoA.pIm.IsZero Then OutOfRange = True
                        Case "round"
                            ' Math.Round rounds halves to even by default, so round 2.5 gives 2.
                            EvalFn = New Complex(Math.Round(cjoA.pRe.ToDouble))
                            If Not cjoA.pIm.IsZero Then OutOfRange = True
                    End Select
                Case 4
                    Select Case fn
                        Case "coth" : EvalFn = Complex.opCotH(cjoA)
                        Case "csch" : EvalFn = Complex.opCscH(cjoA)
                        Case "sech" : EvalFn = Complex.opSecH(cjoA)
                        Case "acos" : EvalFn = Complex.opACos(cjoA)
                        ' The inverse cotangent and cosecant use the reciprocal: acot z =
                        ' atan(1/z) and acsc z = asin(1/z).
                        Case "acot" : EvalFn = Complex.opAtan(Complex.one / cjoA)
                        Case "acsc" : EvalFn = Complex.opASin(Complex.one / cjoA)
                        Case "asec" : EvalFn = Complex.opASec(cjoA)
                        Case "asin" : EvalFn = Complex.opASin(cjoA)
                        Case "atan" : EvalFn = Complex.opAtan(cjoA)
                        Case "conj" : EvalFn = Complex.opConjugate(cjoA) 'Conjugate
                        Case "cosh" : EvalFn = Complex.opCosH(cjoA)
                        Case "norm" : EvalFn = New Complex(cjoA.opNorm(), 0.0)
                        Case "sign"
                            EvalFn = New Complex(Math.Sign(cjoA.pRe.ToDouble))
                            If Not cjoA.pIm.IsZero Then OutOfRange = True
                        Case "sinh" : EvalFn = Complex.opSinH(cjoA)
                        ' The square root is z raised to one half; sqr gives the same result.
                        Case "sqrt" : EvalFn = cjoA ^ Complex.oneHalf
                        Case "tanh" : EvalFn = Complex.optanh(cjoA)
                    End Select
                Case 3
                    Select Case fn
                        Case "abs" : EvalFn = cjoA.opAbs()
                        Case "arg" : EvalFn = Complex.opArg(cjoA)
                        Case "cos" : EvalFn = Complex.opCos(cjoA)
                        Case "cot" : EvalFn = Complex.opCot(cjoA)
                        Case "csc" : EvalFn = Complex.opCsc(cjoA)
                        Case "exp" : EvalFn = Complex.opExp(cjoA)
                        Case "log" : EvalFn = Complex.opLn(cjoA)
                        Case "mod" : EvalFn = New Complex(cjoA.opModulo(), 0.0)
                        Case "sec" : EvalFn = Complex.opSec(cjoA)
                        Case "sin" : EvalFn = Complex.opSin(cjoA)
                        Case "sqr" : EvalFn = cjoA ^ Complex.oneHalf
                        Case "tan" : EvalFn = Complex.optan(cjoA)
                    End Select
                Case 2
                    Select Case fn
                        Case "ln" : EvalFn = Complex.opLn(cjoA)
                        ' im puts the imaginary part into the imaginary part of the result, so
                        ' im(3+4i) gives 4i; re keeps only the real part.
                        Case "im" : EvalFn = New Complex(New Rational(0.0), cjoA.pIm) 'imaginary part
                        Case "re" : EvalFn = New Complex(cjoA.pRe, New Rational(0.0)) 'Real part
                    End Select
            End Select
            ' Raised inside the Try so that the Catch turns it into a plain Exception.
            If OutOfRange Then Throw New ArgumentOutOfRangeException()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Parses a number in the current base into result. It returns False rather than throwing when
    ''' the text has a digit outside the base or more than one point. Letters become 10 to 15, so
    ''' hex 1A gives 1*16+10 = 26 and binary 101.1 gives 5 + 1/2 = 5.5.
    ''' </summary>
    Private Function TryParseHexDecOctBinBaseNum(ByVal str As String, ByRef result As Decimal) As Boolean
        Dim lIntg As Long = 0, lDecm As Double = 0, [sToP] As String = "", lBase As Long = 10 '(dec)
        Dim convOK As Boolean = False, _signoDecimal As String = cultureInfo.NumberFormat.NumberDecimalSeparator
        Try
            Select Case curBase
                ' Each character class lists what is not allowed, so any match means the text is
                ' invalid.
                Case Base.Hexadecimal : [sToP] = "[^.0-9abcdef]" : lBase = 16   '(hex)
                Case Base.Decimal : [sToP] = "[^.0-9]" : lBase = 10   '(dec)
                Case Base.Octal : [sToP] = "[^.0-7]" : lBase = 8   '(oct)
                Case Base.Binary : [sToP] = "[^.01]" : lBase = 2   '(bin)
            End Select
            ' A leading two-character prefix starting with & is dropped.
            str = If(str.Chars(0) = "&", Mid(str, 3), str)
            '[\d]{1}[\.\d]* --->DoNot use .xx as number, written as 0.xx
            If Regex.IsMatch(str, "(?i)" & [sToP] & "(?-i)") Then Exit Function
            ' iPointPos becomes the zero-based index of the separator, or the length when there is
            ' none, so that every character then counts as integer part.
            Dim iPointPos As Integer = InStr(str, _signoDecimal)
            If iPointPos = 0 Then
                iPointPos = Len(str)
            ElseIf iPointPos < Len(str) AndAlso InStr(iPointPos + 1, str, ".") Then
                Exit Function
            Else
                iPointPos -= 1
            End If
            Dim conv As Long = 0
            For i As Integer = 0 To Len(str) - 1
                If i <> iPointPos AndAlso Not Long.TryParse(CStr(str.Chars(i)), conv) Then
                    ' Any character that is not a digit maps to its upper-case code minus 55, so A
                    ' is 10 and F is 15.
                    conv = Asc(UCase(str.Chars(i))) - 55
                End If
                If (i < iPointPos) Then 'integer part
                    ' Integer digits build up left to right, multiplying by the base each time.
                    lIntg = lIntg * lBase + conv
                ElseIf i > iPointPos Then 'decimal part
                    ' The k-th digit after the point adds digit / base^k, so hex 0.8 gives 8/16 =
                    ' 0.5.
                    lDecm = lDecm + conv / (lBase ^ (i - iPointPos))
                End If
            Next
            result = New Decimal(lIntg) + New Decimal(lDecm)
            convOK = True
        Catch
            Throw
        End Try
        Return convOK
    End Function

End Class
