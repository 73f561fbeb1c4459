' Reads two term lists, computes the value of the generalized continued fraction they define and
' rewrites it as a continued fraction, showing the GCF in WebView21 and the result in WebView22 as
' MathML. Input reaches transform either from btnTransform, which parses the boxes through
' Form1.ParseAndCheckInput, or from btnFormula, which expands term formulas through GetTerm.
' transform stores its result in the shared field cf, and Accept or Cancel hands cf to whoever
' handles IsOK. On both paths, text from InputATextBox becomes transform's b parameter and text
' from InputBTextBox becomes its a parameter.
Imports Microsoft.Web.WebView2.Core
Imports System.Text.RegularExpressions

''' <summary>
''' Form to transform a Generalized Continued Fraction (GCF)
''' into a Simple Continued Fraction (SCF)
''' </summary>
Public Class Transform2_SCF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the latest transform result, which Accept sends. btnTransform also passes it to each
    ''' parse call, so it holds a parsed input until transform replaces it.
    ''' </summary>
    Dim cf As ContinuedFraction = Nothing
    ''' <summary>
    ''' b and a keep the two parsed inputs from the last btnTransform. b comes from InputATextBox
    ''' and a from InputBTextBox.
    ''' </summary>
    Dim b As ContinuedFraction = Nothing
    Dim a As ContinuedFraction = Nothing


    ''' <summary>
    ''' The listener gets canceled = True with a Nothing fraction, or False with the current cf.
    ''' </summary>
    Public Event IsOK(canceled As Boolean, cf As ContinuedFraction)

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        cf = Nothing
        RaiseEvent IsOK(True, cf)
    End Sub

    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        RaiseEvent IsOK(False, cf)
    End Sub

    Private Sub btnTransform_Click(sender As Object, e As EventArgs) Handles btnTransform.Click
        Dim msg As String = ""
        Try
            ' Form1.ParseAndCheckInput's infinite and periodic results are read back from these
            ' shared Form1 members. They are reset before each parse so one input's flags cannot
            ' carry into the other.
            Form1.IsInfinite = False
            Form1.posPeriodic = -1
            Dim s As String = InputATextBox.Text
            ' A box filled by btnFormula reads "formula = [terms]", so only the text after the
            ' first "=" is parsed.
            If InStr(InputATextBox.Text, "=") <> 0 Then
                s = Split(InputATextBox.Text, "=")(1)
            End If

            If Not Form1.ParseAndCheckInput(s, msg, cf) Then
                tbOperand.Text = msg
                Exit Sub
            End If
            cf.IsInfinite = Form1.IsInfinite
            cf.StartPeriodicPosition = Form1.posPeriodic
            ' b is built as its own ContinuedFraction from the first parse's terms before cf is
            ' handed to the second parse.
            b = New ContinuedFraction(cf.terms, cf.StartPeriodicPosition)
            b.IsInfinite = cf.IsInfinite

            Form1.IsInfinite = False
            Form1.posPeriodic = -1
            s = InputBTextBox.Text
            If InStr(InputBTextBox.Text, "=") <> 0 Then
                s = Split(InputBTextBox.Text, "=")(1)
            End If

            If Not Form1.ParseAndCheckInput(s, msg, cf) Then
                tbOperand.Text = msg
                Exit Sub
            End If
            cf.IsInfinite = Form1.IsInfinite
            cf.StartPeriodicPosition = Form1.posPeriodic
            a = cf
            tbOperand.ForeColor = Color.Black
            tbOperand.BackColor = tbOperand.BackColor


            ' CalculateGCF indexes both arrays by the length of a, so unequal counts are rejected
            ' here.
            If b.terms.Count <> a.terms.Count Then
                tbOperand.ForeColor = Color.Red
                tbOperand.BackColor = tbOperand.BackColor
                tbOperand.Text = " n/a: length of 'a' <> length of 'b'"
                Exit Sub
            End If

            transform(b, a)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Transforms a Generalized Continued Fraction (GCF)
    ''' to a Simple Continued Fraction (SCF)
    ''' </summary>
    ''' <param name="b">The 'b' terms of the GCF</param>
    ''' <param name="a">The 'a' terms of the GCF</param>
    Public Sub transform(b As ContinuedFraction, a As ContinuedFraction)
        Try

            ' The left part of a's text form, together with b and its terms, is turned into MathML
            ' for the GCF view.
            Dim s As String = a.ToString()
            Dim ss() As String = Split(s, " = ")
            Dim mathml As String = Form1.getMathML(ss(0), b, b.terms.ToArray())
            DisplayMathML(mathml, False)

            Dim GCF As Rational = CalculateGCF(a.terms.ToArray, b.terms.ToArray)
            ' Shown as "= num/den= decimal" using CalcSettings.Culture.
            tbDblGCF.Text = "= " & GCF.Num.ToString(CalcSettings.Culture) &
                "/" & GCF.Den.ToString(CalcSettings.Culture) & "= " & GCF.ToDouble.ToString(CalcSettings.Culture)


            ''Has both a and b and GCF
            Dim terms As List(Of Rational)
            ' When checked, the result is built from the single evaluated rational. Otherwise
            ' GCF_2_SRCF converts the two term lists, and the Load help text says those terms may
            ' be rational.
            If chkSCF.Checked Then
                ''terms has only GCF
                cf = New ContinuedFraction(GCF)
            Else
                terms = Transform_GCF_2_SRCF.GCF_2_SRCF(a.terms.ToArray(), b.terms.ToArray())
                cf = New ContinuedFraction(terms)
            End If
            ' The result counts as infinite if either input was.
            cf.IsInfinite = a.IsInfinite Or b.IsInfinite

            s = cf.ToString
            ss = Split(s, " = ")
            tbOperand.Text = ss(0)
            mathml = Form1.getMathML(ss(0), cf, Nothing)
            ' Keeps the value part after the first "= ". If the text has no "= ", Substring gets
            ' -1, throws, and the Catch clears cf.
            tbDblSCF.Text = s.Substring(s.IndexOf("= "))
            DisplayMathML(mathml, True)

        Catch ex As Exception
            ' No result is left for Accept to send.
            cf = Nothing
            tbOperand.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates from the last term backwards, with a as partial numerators and b as partial
    ''' denominators. The last pair is added rather than divided. For example, a = [1,1] and b =
    ''' [2,2] give hn = 1+2 = 3, then 2 + 1/3 = 7/3. Empty arrays throw on a(-1). A b shorter than a
    ''' throws on b(iC).
    ''' </summary>
    Public Function CalculateGCF(a As Rational(), b As Rational()) As Rational
        Dim iC As Integer = a.Length - 1

        ''Last term
        Dim hn As Rational = a(iC) + b(iC)
        For i As Integer = iC - 1 To 0 Step -1
            hn = b(i) + (a(i) / hn)
        Next
        Return hn
    End Function

    ''' <summary>
    ''' Wraps the MathML in an HTML page that loads MathJax from cdnjs. Any error is swallowed, so
    ''' the view may simply stay unchanged.
    ''' </summary>
    Public Sub DisplayMathML(sMathML As String, b_SCF As Boolean)

        Dim sHtml As String
        Try
            sHtml = ""
            sHtml &= "<script type =" & Chr(34) & "text/javascript" &
                Chr(34) & " id=" & Chr(34) & "MathJax-script" & Chr(34) & " async " &
                " src='https://cdnjs.cloudflare.com/ajax/libs/mathjax/2.7.2/MathJax.js?config=TeX-MML-AM_CHTML'> </script>" & vbCrLf
            sHtml = sHtml & "</head><body style='font-family:Verdana,Arial;height:85%;width:98%;border:0 0 0 0;padding: 0;'>" & vbCrLf

            sHtml = sHtml & "<table style='border:0 0 0 0;padding:0;height:90%;width:90%;text-align:center;vertical-align: middle;'>"
            sHtml = sHtml & "<tr><td><div style='font-size: 1.0em;'>" & vbCrLf
            sHtml = sHtml & sMathML & vbCrLf
            sHtml = sHtml & "</div></td></tr></table></body></html>"
            ' The GCF goes to WebView21 and the SCF result to WebView22.
            If Not b_SCF Then
                WebView21.NavigateToString(sHtml)
            Else
                WebView22.NavigateToString(sHtml)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cbExamples_Selected(sender As Object, e As EventArgs) Handles cbExamples.SelectedIndexChanged
        Dim st = cbExamples.SelectedIndex
        ' Index 0 and indexes above 5 leave both boxes as they are.
        Select Case st
            Case 1
                InputBTextBox.Text = "[4,(k*2-1)^2]"
                InputATextBox.Text = "[0,1,2]"
            Case 2
                InputBTextBox.Text = "[2,k*(k+1)]"
                InputATextBox.Text = "[2,1]"
            Case 3
                InputBTextBox.Text = "[4,(k*2-1)*(k*2+1)]"
                InputATextBox.Text = "[2,3,4]"
            Case 4
                InputBTextBox.Text = "[|(k+1)^2,(((k-1)/2+2)*2)^2]"
                InputATextBox.Text = "[(k+1)*2+1]"
            Case 5
                InputBTextBox.Text = "1,(k*2-1)^2"
                InputATextBox.Text = "0,1,2"
            Case Else
        End Select


        Dim s As String = "<htnl><head></head><body style='font-family: Segoe UI'>" & vbCrLf
        Dim s1 As String = ""
        ' Help text exists only for indexes 1 and 4. Any other index returns here, leaving
        ' whatever WebView21 showed.
        Select Case cbExamples.SelectedIndex
            Case 1
                s1 &= "4,(k*2-1)^2 will generate terms" & vbCrLf
                s1 &= "4,(1*2-1)^2,(2*2-1)^2,..." & vbCrLf
                s1 &= vbCrLf
                s1 &= "2,1 will generate terms" & vbCrLf
                s1 &= "2,1,1,..." & vbCrLf
                s1 &= "the last term -if Not otherwise indicated- will repeat as many times as we want." & vbCrLf
                s1 &= vbCrLf
                s1 &= "Remember to click on button 'Formula' and enter as many terms as you want." & vbCrLf
            Case 4
                s1 &= "|(k+1)^2,(((k-1)/2+2)*2)^2 will generate terms" & vbCrLf
                s1 &= " (0+1)^2,(((1-1)/2+2)*2)^2,(2+1)^2,(((3-1)/2+2)^2,..." & vbCrLf
                s1 &= vbCrLf
                s1 &= "Repetitions will start at the term with the pipe character |" _
                    & vbCrLf
                s1 &= vbCrLf
                s1 &= "Remember to click on button 'Formula' and enter as many terms as you want." & vbCrLf
                s1 &= vbCrLf
                s1 &= "[3,2,@-1 + @-2] will replace reserved tokens '@-1' by 2 and '@-2' by 3, i.e., the terms penultimate and antepenultimate." & vbCrLf
                s1 &= vbCrLf
                s1 &= "Click on 'Accept' will copy field " & lblOperand.Text & " to the previous window." & vbCrLf

            Case Else
                Exit Sub

        End Select
        ' Each line break gets a <br /> so the lines stay separate in HTML.
        s1 = s1.Replace(vbCrLf, vbCrLf & "<br />")
        s &= s1 & "</body></html>" & vbCrLf
        WebView21.NavigateToString(s)
    End Sub


    ''' <summary>
    ''' Expands the term formulas in both boxes to a requested number of concrete terms, writes the
    ''' expansions back into the boxes, and transforms the resulting lists.
    ''' </summary>
    Private Sub btnFormula_Click(sender As Object, e As EventArgs) Handles btnFormula.Click
        Try

            Dim listA As New List(Of String)
            Dim length As Integer = -1
            ' A cancelled or non-numeric InputBox answer returns "" or unparsable text, so
            ' TryParse fails and nothing happens.
            If Not Integer.TryParse(InputBox("How many terms? ", "Terms length", "10"), length) Then Exit Sub
            ' Only the text before "=" is used, so an already expanded box reverts to its formula.
            Dim str As String = Trim(Split(InputBTextBox.Text, "=")(0))
            ' Strips square brackets and runs of dots, with an optional leading comma, so
            ' "[2,1,...]" becomes "2,1".
            str = Regex.Replace(str, "(,?(\s*\.)+)|\[|\]", "")
            str = str.Replace(";", ",")
            Dim sb() As String = Split(str, ",")
            Dim strA As String = Trim(Split(InputATextBox.Text, "=")(0))
            Dim sa() As String = Split(strA, ",")
            ' At least as many terms are produced as there are comma-separated pieces in either
            ' box.
            If length < Math.Max(sb.Length, sa.Length) Then
                length = Math.Max(sb.Length, sa.Length)
            End If

            Dim startsPeriodicity As Integer = -1
            Dim b As String
            For i As Integer = 0 To length - 1
                b = GetTerm(sb, i, startsPeriodicity)
                ' An empty term means GetTerm failed and has shown a message. Generation stops
                ' without touching the boxes not yet rewritten.
                If b = "" Then Exit Sub
                listA.Add(b)
            Next
            InputBTextBox.Text = str & " = " & "[" & String.Join(",", listA.ToArray) & "]"

            Dim listB As New List(Of String)
            startsPeriodicity = -1
            For i As Integer = 0 To length - 1
                b = GetTerm(sa, i, startsPeriodicity)
                If b = "" Then Exit Sub
                listB.Add(b)
            Next
            InputATextBox.Text = strA & " = " & "[" & String.Join(",", listB.ToArray) & "]"

            Dim b_terms As New List(Of Rational)
            Dim a_terms As New List(Of Rational)
            For i As Integer = 0 To listA.Count - 1
                ' Terms containing "/" go through ParseFraction, all others through ParseRational.
                If InStr(listA(i), "/") <> 0 Then
                    b_terms.Add(Rational.ParseFraction(listA(i)))
                Else
                    b_terms.Add(Rational.ParseRational(listA(i), Nothing))
                End If
                If InStr(listB(i), "/") <> 0 Then
                    a_terms.Add(Rational.ParseFraction(listB(i)))
                Else
                    a_terms.Add(Rational.ParseRational(listB(i), Nothing))
                End If
            Next
            Dim b_cf As New ContinuedFraction(b_terms)
            Dim a_cf As New ContinuedFraction(a_terms)
            ' a_cf, built from InputATextBox, is passed as transform's b, matching the order
            ' btnTransform uses.
            transform(a_cf, b_cf)


        Catch ex As Exception
            WebView21.NavigateToString(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns term i of the formula list v as evaluated text, or "" on an empty term or an error.
    ''' startsPeriodicity is shared across calls for one list: -1 until a "|" term is met, then the
    ''' index where repetition starts.
    ''' </summary>
    Private Function GetTerm(v() As String, i As Integer, ByRef startsPeriodicity As Integer, Optional IsRecursive As Boolean = False) As String
        Dim strB As String = ""
        Try
            Dim bb As String = ""
            Dim ii As Integer = i
            If Not IsRecursive AndAlso startsPeriodicity > -1 Then
                ' After a "|" term has been seen, indexes wrap within the periodic block. With v =
                ' ["|(k+1)^2", "(((k-1)/2+2)*2)^2"] and start 0, i = 0,1,2,3 use pieces 0,1,0,1
                ' and give 1,16,9,36.
                ii = startsPeriodicity + ((i - startsPeriodicity) Mod (v.Length - startsPeriodicity))
            End If
            ' Past the end of a list with no "|", the last piece repeats. "[0,1,2]" yields
            ' 0,1,2,2,2,...
            If ii >= v.Length Then
                ii = v.Length - 1
            End If
            bb = v(ii).Replace("[", "").Replace("]", "")
            If InStr(bb, "|") <> 0 Then
                bb = bb.Replace("|", "")
                If startsPeriodicity = -1 Then
                    ' Repetition starts at the index where the "|" piece is first met.
                    startsPeriodicity = i
                End If
            End If
            If Trim(bb) = "" Then
                WebView21.NavigateToString("There is an empty term in 'a'")
                Return strB
            End If
            ' "@-1" and "@-2" are replaced by the evaluated previous pieces. Recursive calls skip
            ' the periodic wrap.
            If ii > 0 Then bb = bb.Replace("@-1", GetTerm(v, ii - 1, startsPeriodicity, True))
            If ii > 1 Then bb = bb.Replace("@-2", GetTerm(v, ii - 2, startsPeriodicity, True))
            Dim cmplx As New ParseComplex
            Dim mtch As Match = Regex.Match(bb, "[a-zA-Z@]")
            If mtch.Success Then
                ' Only the first letter or "@" found becomes a variable. It is bound to the term
                ' index i, so k runs 0,1,2,...
                cmplx.vars.Add(mtch.Value, New Complex(i))
            End If
            cmplx.Evaluate(bb)
            ' Spaces are removed from the text of the real part's pRe value.
            strB = (cmplx.Evaluate(cmplx.vars).pRe.ToString()).Replace(" ", "")

        Catch ex As Exception
            WebView21.NavigateToString(ex.Message)
        End Try
        Return strB
    End Function

    Private Async Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both WebView2 cores must be ready before NavigateToString is called on either view.
        Await WebView21.EnsureCoreWebView2Async()
        Await WebView22.EnsureCoreWebView2Async()
        Dim msg As String = ""
        msg = " Transforms a Generalized Continued Fraction (GCF)" & vbCrLf
        msg &= "to a Simple Continued fraction (SCF)." & vbCrLf
        msg &= " This is:" & vbCrLf
        msg &= "if x is a GCF:" & vbCrLf
        msg &= "x = a0 + b0/(a1 + b1/(a2 + b2/(a3 + ..." & vbCrLf
        msg &= "it is transformed into x', a CF:" & vbCrLf
        msg &= "x' = x0 + 1/(x1 + 1/(x2 + 1/(x3 + ..." & vbCrLf
        msg &= vbCrLf
        msg &= "If 'SCF' is not checked, terms in x' may be rational." & vbCrLf
        msg &= vbCrLf
        msg &= "(Note: number of terms of 'a' and 'b' should be equal)" & vbCrLf

        Dim sHtml As String = "<html><head></head><body style='font-family: Segoe UI;'><pre>" & msg & "</pre></bod></html>" & vbCrLf
        WebView21.NavigateToString(sHtml)
        cbExamples.SelectedIndex = 0
        ' DropDownList makes the combo accept only listed examples, never typed text.
        cbExamples.DropDownStyle = ComboBoxStyle.DropDownList

        cbExamples.Items.Add("π (Wikipedia)")
        cbExamples.Items.Add("π (Wikipedia)")
        cbExamples.Items.Add("π (Wikipedia)")
        cbExamples.Items.Add("Ex.4 (math.stackexchange.com)")
        cbExamples.Items.Add("π/4")


    End Sub
End Class
