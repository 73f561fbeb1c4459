' Two operands typed as text are each turned into a ContinuedFraction by ParseAndCheckInput,
' combined with the operator chosen on the four buttons, and written with the result to the text
' box; the operand or result picked in a list is then drawn as MathML in a WebView2 control. The
' shared fields posPeriodic and IsInfinite carry the period start and the infinite flag between
' the parser, DisplayMathJax and getMathML, so each caller sets or resets them before the next
' use. Form1_Load must finish awaiting the WebView2 core and wire the buttons before anything can
' be shown or calculated. Two Transform2_SCF forms hand converted fractions back through their
' IsOK event, and a test timer can drive the calculate button with random pairs.
Imports System.Text.RegularExpressions

Public Class Form1
    ''' <summary>
    ''' Formats the test values with a period decimal separator whatever the system locale is, so
    ''' the parser reads them back as decimals.
    ''' </summary>
    Public Shared EnUsCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' Index of the term marked with "(" in the last parsed input, or -1 when there is none;
    ''' getMathML both reads and resets it.
    ''' </summary>
    Public Shared posPeriodic As Integer = -1
    Public Shared ExpansionOfE As String = "[2;1,2,1,1,4,1,1,6,1,1,8, ...]"
    Public Shared ExpansionOfPi As String = "[3;7,15,1,292,1,1,1,2,1,3,1, ...]"
    ''' <summary>
    ''' Substituted for "phi" in the input; the brackets and the trailing ", ..." are stripped
    ''' later, after the "..." has set the infinite flag.
    ''' </summary>
    Public Shared ExpansionOfPhi As String = " [1;1,1,1,1,1,1,1,1,1,1,1, ...]"
    Public Shared Eulers As String = "[0,1,1,2,1,2,1,4,3,13,5,1,1,8,1,2,4,1,1,40, ..."

    Dim opA As ContinuedFraction
    Dim opB As ContinuedFraction
    ''' <summary>
    ''' Stays Nothing until the first successful calculation; DisplayMathJax draws nothing for the
    ''' result entry until then.
    ''' </summary>
    Dim cfResult As ContinuedFraction = Nothing
    ''' <summary>
    ''' Started only when IsATest is set.
    ''' </summary>
    Private WithEvents t As New Timer
    Dim IsATest As Boolean = False
    Public Shared IsInfinite As Boolean

    ''' <summary>
    ''' Created eagerly; once a form is closed its Closed handler clears the field and the matching
    ''' Transform button creates a new one.
    ''' </summary>
    Private WithEvents formA As New Transform2_SCF
    Private WithEvents formB As New Transform2_SCF


    ''' <summary>
    ''' Runs once because it stops itself. Seed 1 makes the sequence repeat between runs. A sweeps
    ''' from -100 to 100 in steps of 0.12, about 1667 rounds. B is a random fraction times a sign of
    ''' (-1)^1 or (-1)^2, a digit from 1 to 9 and a power of ten from -50 to 49. A random operator
    ''' button is selected each round.
    ''' </summary>
    Private Sub t_Tick(sender As Object, e As EventArgs) Handles t.Tick
        t.Stop()
        Dim randomGenerator As New Random(1)
        Dim k As Double = -100.0
        Do
            OperandATextBox.Text = k.ToString(EnUsCulture)
            Dim v As Double = randomGenerator.NextDouble() * (-1) ^ randomGenerator.Next(1, 3) * randomGenerator.Next(1, 10) * 10 ^ randomGenerator.Next(-50, 50)
            setOperator(vButton(randomGenerator.Next(0, 4)), Nothing)
            OperandBTextBox.Text = v.ToString(EnUsCulture)
            Me.btnCalculate.PerformClick()
            ' Lets the form repaint and handle messages between the synchronous calculations.
            My.Application.DoEvents()
            k += 0.12
        Loop While k <= 100
    End Sub

    ''' <summary>
    ''' Parses both operands, lists them, applies sOp, lists the result and redraws the formula
    ''' view. Any exception, including division by zero, ends up as the text of the result box.
    ''' </summary>
    Private Sub BtnCalculate_Click(sender As Object, e As EventArgs) Handles btnCalculate.Click
        Try
            Dim message As String
            ' Preset so that a blank field reports "Empty field."; otherwise ParseAndCheckInput
            ' overwrites it with its own reason.
            message = "Empty field."
            If Trim(OperandATextBox.Text) = "" OrElse Not ParseAndCheckInput(OperandATextBox.Text, message, opA) Then
                tbResult.Text = message
                Exit Sub
            End If
            message = "Empty field."
            If Trim(OperandBTextBox.Text) = "" OrElse Not ParseAndCheckInput(OperandBTextBox.Text, message, opB) Then
                tbResult.Text = message
                Exit Sub
            End If

            tbResult.Text = "operand A:" + vbCrLf
            Display(opA)
            tbResult.Text += "operand B:" + vbCrLf
            Display(opB)

            '' calculations with two operands
            Select Case sOp
                Case "+"
                    cfResult = opA + opB
                Case "-"
                    cfResult = opA - opB
                Case "*"
                    cfResult = opA * opB
                Case "/"
                    ' The zero test goes through the Double value of B, so a B of [0] is rejected
                    ' before the division is tried.
                    If opB.ToDouble() = 0 Then
                        Throw New DivideByZeroException
                    End If
                    cfResult = opA / opB
            End Select

            tbResult.Text += "'A' " + sOp + " 'B' result:" + vbCrLf
            Display(cfResult)
            ' The result case in DisplayMathJax does not set posPeriodic, so the value left by
            ' parsing operand B is cleared here first.
            posPeriodic = -1
            DisplayMathJax()
            If IsATest Then
                Dim d1 As Double = opA.ToDouble()
                Dim d2 As Double = opB.ToDouble()
                Dim d3 As Double = cfResult.ToDouble()
                Dim da As Double
                Select Case sOp
                    Case "+"
                        da = d1 + d2
                    Case "-"
                        da = d1 - d2
                    Case "*"
                        da = d1 * d2
                    Case "/"
                        da = d1 / d2
                End Select

                ' Relative difference between the continued-fraction result and plain Double
                ' arithmetic; anything above 1e-13 breaks into the debugger.
                If Math.Abs(Math.Abs(da - d3) / d3) > 1.0E-13 Then
                    Stop
                End If
            End If
        Catch ex As Exception
            tbResult.Text = ex.Message
        End Try
    End Sub
    Public Sub Display(ByVal cf As ContinuedFraction)
        ' Puts the "= value" part of ToString on its own line under the bracket notation.
        tbResult.Text += cf.ToString().Replace("=", vbNewLine + "=") + vbNewLine
        tbResult.Text += "-------------------------------------" + vbNewLine
    End Sub

    ''' <summary>
    ''' Expands named constants, strips brackets and spaces, treats ";" as ",", and splits into
    ''' terms. A term containing "(" records its index as the period start, and the last such term
    ''' wins. For "[1;(1,2)]" the terms are "1", "(1" and "2)", so posPeriodic becomes 1. Terms are
    ''' parsed as Rational values and a ContinuedFraction is returned through cf. Any unparseable
    ''' term returns False with a message.
    ''' </summary>
    Public Shared Function ParseAndCheckInput(s As String, ByRef message As String, ByRef cf As ContinuedFraction) As Boolean
        '#########################################################################################
        ' replace e, pi, phi, Eulers..... with regular expression
        ' e
        ' ^(\s*e\s*)$
        s = Regex.Replace(s, "(?i)^(\s*e\s*)$",
            "2, 1, 2, 1, 1, 4, 1, 1, 6, 1, 1, 8, 1, 1, 10, 1, 1, 12, 1, 1, 14, 1, 1, 16, 1, 1, 18, 1, " +
            "1, 20, 1, 1, 22, 1, 1, 24, 1, 1, 26, 1, 1, 28, 1, 1, 30, 1, 1, 32, 1, 1, 34, 1, 1, 36, 1, " +
            "1, 38, 1, 1, 40, 1, 1, 42, 1, 1, 44, 1, 1, 46, 1, 1, 48, 1, 1, 50, 1, 1, 52, 1, 1, 54, 1, " +
            "1, 56, 1, 1, 58, 1, 1, 60, 1, 1, 62, 1, 1, 64, 1, 1, 66")
        'PI
        s = Regex.Replace(s, "(?i)pi",
            "[3; 7, 15, 1, 292, 1, 1, 1, 2, 1, 3, 1, 14, 2, 1, 1, 2, 2, 2, 2, 1, 84, 2, 1, 1, 15, 3, 13, " +
            "1, 4, 2, 6, 6, 99, 1, 2, 2, 6, 3, 5, 1, 1, 6, 8, 1, 7, 1, 2, 3, 7, 1, 2, 1, 1, 12, 1, 1, 1, " +
            "3, 1, 1, 8, 1, 1, 2, 1, 6, 1, 1, 5, 2, 2, 3, 1, 2, 4, 4, 16, 1, 161, 45, 1, 22, 1, 2, 2, 1, " +
            "4, 1, 2, ... ]")
        ' Phi
        s = Regex.Replace(s, "(?i)phi", Form1.ExpansionOfPhi)
        ' Euler's
        s = Regex.Replace(s, "(?i)Euler's[ a-zA-Z]*", Form1.Eulers)

        '===========================================================
        s = s.Replace("[", "").Replace("]", "").Replace(" ", "")
        If s = "" Then
            message = "n/a: missing operand value."
            Return False
        End If
        Dim aRational(1) As Rational
        s = s.Replace(";", ",")
        ' Must be read before the next step, which deletes the ", ..." marker.
        IsInfinite = s.IndexOf("...") > -1

        'Remove the comma(:) followed by any further periods(.)
        s = Regex.Replace(s, ",\s*\.+\s*", "")

        Dim a() As String = Split(s, ",")
        ReDim aRational(a.Length - 1)
        posPeriodic = -1
        For i As Integer = 0 To a.Length - 1
            ' A ".." still inside a term, such as "3...", ends the list at the term before it. At
            ' index 0 this leaves no terms at all.
            If InStr(a(i), "..") Then
                IsInfinite = True
                ReDim Preserve aRational(i - 1)
                Exit For
            End If
            ' -Read the index noted as a periodic start, do the correction during plotting
            s = a(i)
            If (InStr(s, "(") <> 0) Then
                posPeriodic = i
            End If
            s = s.Replace("(", "").Replace(")", "")

            ' InStr returns a position, and a nonzero position combined by And with True stays
            ' nonzero. So any term with "/" inside a list of several terms takes the fraction
            ' path, and it must contain exactly one "/".
            If InStr(s, "/") And a.Length > 1 Then
                If Split(s, "/").Length <> 2 Then
                    message = "n/a. Could not parse: " & s
                    Return False
                End If
                aRational(i) = Rational.ParseFraction(s)
            Else
                ' A lone "n/d" becomes a ContinuedFraction built straight from numerator and
                ' denominator and returns here, so the periodic and infinite flags are not applied
                ' to it. A side that BigInteger cannot parse is evaluated by ParseComplex, and the
                ' numerator and denominator of its real part are used.
                If InStr(s, "/") Then
                    Dim b() As String = Split(s, "/")
                    ' Denominators default to 1, so plain integers on either side keep their
                    ' value.
                    Dim n(1) As Numerics.BigInteger, d() As Numerics.BigInteger = {1, 1}
                    For c As Integer = 0 To 1
                        If Not Numerics.BigInteger.TryParse(b(c), n(c)) Then
                            Try
                                Dim pc As New ParseComplex
                                Dim ccf As Complex = pc.Evaluate(b(c))
                                n(c) = ccf.pRe.Num
                                d(c) = ccf.pRe.Den
                            Catch ex As Exception
                                message = "n/a. Could not parse: " & b(c)

                                Return False
                            End Try
                        End If
                    Next
                    ' Divides n0/d0 by n1/d1 through cross multiplication; for "43/45" both sides
                    ' parse as integers and the result is built from 43 and 45.
                    cf = New ContinuedFraction(n(0) * d(1), n(1) * d(0))
                    Return True
                Else
                    aRational(i) = Rational.ParseRational(s, Nothing)
                End If
            End If
            ' ParseRational signals failure by returning Nothing.
            If aRational(i) Is Nothing Then
                message = "n/a. Could not parse: " & s
                Return False
            End If
        Next
        Dim cRational As New List(Of Rational)
        cRational.AddRange(aRational)
        cf = New ContinuedFraction(cRational, posPeriodic)
        ' A periodic input counts as infinite even without "...".
        cf.IsInfinite = IsInfinite OrElse posPeriodic > -1
        cf.StartPeriodicPosition = posPeriodic
        Return True

    End Function

    ''' <summary>
    ''' Expects each example as "A op B" with the operator between single spaces, so a minus sign
    ''' inside an operand is not taken as the operator. The symbol is taken from the middle of the
    ''' match. Clicking the matching button runs setOperator, and the calculation is then started.
    ''' </summary>
    Private Sub cbExamples_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbExamples.SelectedIndexChanged
        If cbExamples.SelectedIndex > -1 Then
            Dim s As String = cbExamples.Items(cbExamples.SelectedIndex)
            Dim oper As String = Regex.Match(s, " [-+*/] ").Value
            Dim [aS]() As String = Split(s, oper)
            OperandATextBox.Text = [aS](0)
            OperandBTextBox.Text = [aS](1)
            oper = oper.Chars(1)
            For i As Integer = 0 To vOp.Length - 1
                If oper = vOp(i) Then
                    vButton(i).PerformClick()
                    Exit For
                End If
            Next
            btnCalculate.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Uses the list index to choose operand A (0), operand B (1) or the result (2). The text
    ''' before "=" in ToString, with brackets removed, goes to getMathML, and the markup is wrapped
    ''' in a page for WebView21. Any exception is ignored, leaving the view as it was.
    ''' </summary>
    Public Sub DisplayMathJax()
        Try
            Dim indx As Integer = lbOpndsResult.SelectedIndex
            Dim cf As ContinuedFraction = Nothing
            If indx > -1 Then
                Dim s As String = ""
                Select Case indx
                    Case 0
                        If opA Is Nothing Then
                            Exit Sub
                        End If
                        ' Each case copies its infinite flag into the shared field that getMathML
                        ' reads; only the operand cases copy the period start.
                        IsInfinite = opA.IsInfinite
                        posPeriodic = opA.StartPeriodicPosition
                        s = opA.ToString().Split("=")(0)
                        cf = opA
                    Case 1
                        If opB Is Nothing Then
                            Exit Sub
                        End If
                        IsInfinite = opB.IsInfinite
                        posPeriodic = opB.StartPeriodicPosition
                        s = opB.ToString().Split("=")(0)
                        cf = opB
                    Case 2
                        If cfResult Is Nothing Then
                            Exit Sub
                        End If
                        IsInfinite = cfResult.IsInfinite
                        s = cfResult.ToString().Split("=")(0)
                        cf = cfResult
                End Select
                s = s.Replace("[", "").Replace("]", "")
                Dim mathML As String = getMathML(s, cf)
                Dim str As String = "<html><head>" & vbNewLine
                str += "</head><body style='font-family:Verdana,Arial;height:85%;width:98%;border:0 0 0 0;padding: 0;'>" & vbNewLine
                str += "<table style='border:0 0 0 0;padding:0;height:90%;width:90%;text-align:center;vertical-align: middle;'>"
                str += "<tr><td><div style='font-size: 1.0em;'>" & vbNewLine
                str += mathML & vbNewLine
                str += "</div></td></tr></table></body></html>"
                WebView21.NavigateToString(str)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds t(0) + 1/(t(1) + 1/(t(2) + ...)) as nested mfrac elements. Terms before the period
    ''' start are blue and terms from it on are red. When a() is given, its values become the terms
    ''' and the comma-split s2 values become the numerators, with the last of them appended after
    ''' the innermost term.
    ''' </summary>
    Public Shared Function getMathML(s2 As String, cf As ContinuedFraction, Optional a() As Rational = Nothing) As String
        ' Sets the shared flag, which is never cleared here, so a flag left from an earlier call
        ' still adds the trailing ellipsis.
        If InStr(s2, "...") Then
            IsInfinite = True
        End If
        s2 = s2.Replace(";", ",").Replace("[", "").Replace("]", "")
        'Remove the comma(:) followed by any further periods(.)
        s2 = Regex.Replace(s2, ",\s*\.+", "")

        Dim t() As String, t2(-1) As String

        If a IsNot Nothing Then
            ReDim t(a.Length - 1)
            For i As Integer = 0 To (a.Length - 1)
                t(i) = a(i).ToString()
            Next
            t2 = Split(s2, ",")
        Else
            t = Split(s2, ",")
        End If
        Dim sRet As String
        sRet = "<math xmlns='http://www.w3.org/1998/Math/MathML' mode='display'>" & vbNewLine
        If cf.StartPeriodicPosition <> 0 Then
            ' The first term is red only when the period starts at index 0.
            sRet += "<mn style='color:blue'>" & t(0) & "</mn>" & vbNewLine
        Else
            sRet += "<mn style='color:red'>" & t(0) & "</mn>" & vbNewLine
        End If

        Try
            ' A single term with no period is shown as that number alone.
            If t.Length = 1 AndAlso posPeriodic = -1 Then
                Exit Try
            End If
            sRet += "<mo>+</mo>" & vbNewLine
            '=================================================================
            Dim iDx As Integer = 0
            If cf.StartPeriodicPosition > -1 Then
                IsInfinite = True
            End If
            Dim j As Integer = 1
            Do While j <= (t.Length - 1 + iDx)
                If j < t.Length + iDx - IIf(iDx = 0, 1, 0) OrElse iDx = 0 OrElse a IsNot Nothing Then
                    sRet += "<mfrac>" & vbNewLine
                    If a Is Nothing Then
                        sRet += "<mn>1</mn>" & vbNewLine
                    Else
                        sRet = sRet & "<mn>" & t2(j - 1) & "</mn>" & vbNewLine
                    End If
                    sRet += "<mrow>" & vbNewLine
                End If
                Dim iTerm As Integer = j
                ' On the first pass posPeriodic is whatever the caller left; from the second pass
                ' on it is the period start set below. With 3 terms and period start 1, j = 2
                ' gives 1 + (1 Mod 2) = 2.
                If iTerm >= (t.Length - 1) AndAlso posPeriodic > -1 Then
                    iTerm = posPeriodic + ((j - posPeriodic) Mod (t.Length - posPeriodic))
                End If
                ' Stops when the index is past the last term.
                If iTerm >= t.Length Then
                    Exit Do
                End If
                posPeriodic = cf.StartPeriodicPosition
                If posPeriodic = -1 OrElse j < posPeriodic Then
                    sRet += "<mn style='color:blue'>" & t(iTerm) & "</mn>" & vbNewLine
                ElseIf j >= posPeriodic Then
                    sRet += "<mn style='color:red'>" & t(iTerm) & "</mn>" & vbNewLine
                Else
                    sRet += "<mn style='color:black'>" & t(iTerm) & "</mn>" & vbNewLine
                End If
                ' No plus sign follows the innermost term.
                If j < iDx + t.Length - 1 Then
                    sRet += "<mo>+</mo>" & vbNewLine
                End If
                j += 1
            Loop
            If a IsNot Nothing Then
                sRet += "<mo>+</mo>" & vbNewLine
                sRet = sRet & "<mn>" & t2(j - 1) & "</mn>" & vbNewLine
            End If
            ' Generalized fractions get "..." after the final numerator; ordinary ones get "+...".
            If IsInfinite Then
                If (a IsNot Nothing) Then
                    sRet += "<mo>...</mo>" & vbNewLine
                Else
                    sRet += "<mo>+...</mo>" & vbNewLine
                End If
            End If
            ' Closes one mrow and mfrac pair for each term after the first, matching those opened
            ' in the loop.
            For i As Integer = 1 To (t.Length - 1)
                sRet += "</mrow></mfrac>" & vbNewLine
            Next
            ' Cleared only on this path; the single-term exit above leaves posPeriodic unchanged.
            posPeriodic = -1
        Catch ex As Exception

        End Try
        sRet += "</math>"
        Return sRet
    End Function

    ''' <summary>
    ''' Choosing A or B reparses the current text box into opA or opB, so the drawing follows edits
    ''' made since the last calculation. Choosing the result skips parsing and draws the stored
    ''' result.
    ''' </summary>
    Private Sub lbOpndsResult_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbOpndsResult.SelectedIndexChanged
        Try
            Dim operand As Integer = lbOpndsResult.SelectedIndex
            Dim s As String = ""
            If operand = 0 Then
                s = OperandATextBox.Text
            End If
            If operand = 1 Then
                s = OperandBTextBox.Text
            End If
            Dim message As String = ""
            Dim cf As ContinuedFraction = Nothing
            If operand < 2 AndAlso Not ParseAndCheckInput(s, message, cf) Then
                tbResult.Text = message
                Exit Sub
            End If
            If operand = 0 Then
                opA = cf
            End If
            If operand = 1 Then
                opB = cf
            End If
            DisplayMathJax()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub tbResult_MouseWheel(sender As Object, e As MouseEventArgs) Handles tbResult.MouseWheel
        ' Ctrl plus the mouse wheel changes the result font by one point per notch.
        If ModifierKeys = Keys.Control Then
            If e.Delta > 0 Then
                tbResult.Font = New Font(tbResult.Font.FontFamily, tbResult.Font.Size + 1)
            Else
                tbResult.Font = New Font(tbResult.Font.FontFamily, tbResult.Font.Size - 1)
            End If
        End If
    End Sub

    Private Sub WebView21_ZoomFactorChanged(sender As Object, e As EventArgs) Handles WebView21.ZoomFactorChanged
        Try
            Dim zf As Double = WebView21.ZoomFactor
            WebView21.ZoomFactor = zf + 0.001
            WebView21.ZoomFactor = zf
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lbOrientation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbOrientation.SelectedIndexChanged
        ' Index 0 places the two panes side by side; any other index stacks them.
        If lbOrientation.SelectedIndex = 0 Then
            SplitContainer1.Orientation = Orientation.Vertical
        Else
            SplitContainer1.Orientation = Orientation.Horizontal
        End If
    End Sub


    Private Sub btnTransformA_Click(sender As Object, e As EventArgs) Handles btnTransformA.Click
        ' Recreated here when an earlier instance was closed, since formA_Closed clears the field.
        If formA Is Nothing Then
            formA = New Transform2_SCF
        End If
        formA.lblOperand.Text = "OpA:"
        formA.WindowState = FormWindowState.Minimized
        formA.Show()
        formA.WindowState = FormWindowState.Normal
    End Sub

    Private Sub btnTransformB_Click(sender As Object, e As EventArgs) Handles btnTransformB.Click
        If formB Is Nothing Then
            formB = New Transform2_SCF
        End If
        formB.lblOperand.Text = "OpB:"
        formB.WindowState = FormWindowState.Minimized
        formB.Show()
        formB.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Copies the bracket notation before " = " into operand A. The form is hidden rather than
    ''' closed, so the same instance is reused next time.
    ''' </summary>
    Private Sub formA_IsOK(canceled As Boolean, cf As ContinuedFraction) Handles formA.IsOK
        If Not canceled AndAlso cf IsNot Nothing Then
            OperandATextBox.Text = Split(cf.ToString(), " = ")(0)
        End If
        formA.Hide()
        Me.WindowState = FormWindowState.Minimized
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub formB_IsOK(canceled As Boolean, cf As ContinuedFraction) Handles formB.IsOK
        If Not canceled AndAlso cf IsNot Nothing Then
            OperandBTextBox.Text = Split(cf.ToString(), " = ")(0)
        End If
        formB.Hide()
        Me.WindowState = FormWindowState.Minimized
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Clears the reference so the next Transform click builds a fresh form.
    ''' </summary>
    Private Sub formA_Closed(sender As Object, e As EventArgs) Handles formA.Closed
        formA = Nothing
    End Sub

    Private Sub formB_Closed(sender As Object, e As EventArgs) Handles formB.Closed
        formB = Nothing
    End Sub

    ''' <summary>
    ''' Set by setOperator; the characters of vOp follow the same order as vButton, bg and fg.
    ''' </summary>
    Dim sOp As String = ""
    Dim vOp As String = "+-*/"

    ''' <summary>
    ''' Shows the clicked button with its image from bg and the others with their images from fg,
    ''' and stores the matching symbol in sOp. Also called directly with a button, not a click.
    ''' </summary>
    Private Sub setOperator(sender As Object, e As EventArgs)
        Dim b1 As Button = sender
        For i As Integer = 0 To vButton.Count - 1
            If b1 IsNot vButton(i) Then
                vButton(i).BackgroundImage = fg(i)
            Else
                vButton(i).BackgroundImage = bg(i)
                sOp = vOp(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The three arrays are filled in Form1_Load in the same plus, minus, times, divide order.
    ''' </summary>
    Dim vButton As Button()
    Dim bg(-1) As Image
    Dim fg(-1) As Image

    ''' <summary>
    ''' WebView2 must finish initializing before NavigateToString can show a page, so that is
    ''' awaited first. Then the buttons are wired and the default list selections are made.
    ''' </summary>
    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Await WebView21.EnsureCoreWebView2Async(Nothing, Nothing)

        vButton = {Button1, Button2, Button3, Button4}
        bg = {My.Resources.plusRed, My.Resources.subsRed, My.Resources.prodRed, My.Resources.divRed}
        fg = {My.Resources.plus, My.Resources.subs, My.Resources.prod, My.Resources.div}
        For i As Integer = 0 To vButton.Length - 1
            vButton(i).Text = ""
        Next
        For i As Integer = 0 To vButton.Length - 1
            AddHandler vButton(i).Click, AddressOf setOperator
        Next
        ' Starts with "+" selected so sOp is never empty when Calculate is clicked.
        setOperator(vButton(0), Nothing)
        ' Raises the selection handler at once; with no result yet, the formula view stays empty.
        lbOpndsResult.SelectedIndex = 2
        lbOrientation.SelectedIndex = 0
        tbResult.Text = "* Inputs for operands A and B may be:" & vbNewLine & vbNewLine &
            " 1. a finite continued fraction [0; 1, -2/3]" & vbNewLine &
            " 2. a fraction like 43/45 " & vbNewLine &
            " 3. a decimal number as 0.9555555555555556" & vbNewLine &
            "* If the CF is periodic use ( ) like in [1,(1,2)]," & vbNewLine &
            " then some extra terms will be added." & vbNewLine &
            vbNewLine &
            "* To operate Non-Regular CF, first, click 'Transform' to convert." &
            vbNewLine & vbNewLine & " (Choose and see from the examples if you please) "
        ' Runs the random test sweep shortly after loading, only in test mode.
        If IsATest Then
            t.Interval = 200
            t.Start()
        End If
        Me.Text &= " -- " & My.Application.Info.Version.ToString
    End Sub
End Class
