''' <summary>
''' Drives the main form as a user would: setting operand text, clicking Calculate, and choosing
''' from the examples, operand/result and orientation lists. It then reads the result box and the
''' page in WebView21, where op numbers 0 to 3 stand for +, −, * and / as the result headers show.
''' Each test opens its own form through OpenMain inside Using, so no form state carries over
''' between tests. WebView21.Text holds the page markup because the WebView2 control here is a
''' read-only TextBox that shows the text it is given.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub StartOpensTitledWindowWithHelpAndDefaults()
        Using f = OpenMain()
            ' The title ends with a four-part version number.
            Assert.Matches("^Continued Fractions Calculator -- \d+\.\d+\.\d+\.\d+$", f.Text)
            Assert.StartsWith("* Inputs for operands A and B may be:", f.tbResult.Text)
            Assert.Equal("Result", f.lbOpndsResult.SelectedItem)
            Assert.Equal("Vertical", f.lbOrientation.SelectedItem)
            f.OperandATextBox.Text = "1"
            f.OperandBTextBox.Text = "2"
            f.btnCalculate.PerformClick()
            Assert.Contains("'A' + 'B' result:", f.tbResult.Text)
        End Using
    End Sub

    <Theory>
    <InlineData(0, "'A' + 'B' result:", "[2; 10]", "= 21/10")>
    <InlineData(1, "'A' - 'B' result:", "[0; 1, 3, 3, 2]", "= 23/30")>
    <InlineData(2, "'A' * 'B' result:", "[0; 1, 21, 2]", "= 43/45")>
    <InlineData(3, "'A' / 'B' result:", "[2; 6, 1, 2]", "= 43/20")>
    Public Sub CalculateGivesExactResult(op As Integer, header As String, terms As String, value As String)
        Using f = OpenMain()
            ' [1;2,3,4] = 43/30 and [0;1,2] = 2/3. So the sum is 63/30 = 21/10, the difference
            ' 23/30, the product 43/45 and the quotient 43/20.
            Dim result As String = Section(Calculate(f, "[1;2,3,4]", op, "[0;1,2]"), header)
            Assert.Contains(terms, result)
            Assert.Contains(value, result)
        End Using
    End Sub

    ''' <summary>
    ''' Both terms and expressions are accepted. [0; 1, -2/3] = 1/(1 − 3/2) = −2, and 2^10/3 =
    ''' 1024/3 = 341 + 1/3.
    ''' </summary>
    <Theory>
    <InlineData("43/45", "[0; 1, 21, 2]")>
    <InlineData("1.234", "= 617/500")>
    <InlineData("[0; 1, -2/3]", "= -2" & vbCrLf)>
    <InlineData("2^10/3", "[341; 3]")>
    <InlineData("1.5/2", "= 3/4")>
    <InlineData("[1,(1,2)]", "[1; (1, 2), 1, 2, 1, 2")>
    <InlineData("pi", "[3; 7, 15, 1, 292")>
    <InlineData("e", "= 2.71828182845905")>
    Public Sub OperandFormsAreReadAsContinuedFractions(operand As String, shown As String)
        Using f = OpenMain()
            Assert.Contains(shown, Section(Calculate(f, operand, 0, "0"), "operand A:", "operand B:"))
        End Using
    End Sub

    <Theory>
    <InlineData("", 0, "Empty field.")>
    <InlineData("[ ]", 0, "n/a: missing operand value.")>
    <InlineData("[1;x]", 0, "n/a. Could not parse: x")>
    <InlineData("5/0", 0, Nothing)>
    <InlineData("1", 3, Nothing)>
    Public Sub CalculateShowsErrors(a As String, op As Integer, message As String)
        Using f = OpenMain()
            ' The expected text comes from a new DivideByZeroException, so the test does not
            ' depend on the runtime's message language.
            If message Is Nothing Then message = New DivideByZeroException().Message
            Assert.Equal(message, Calculate(f, a, op, "0"))
        End Using
    End Sub

    <Fact>
    Public Sub ExamplesEntryFillsOperandsAndCalculates()
        Using f = OpenMain()
            ' Choosing an entry fills both boxes and calculates without a button click.
            f.cbExamples.SelectedItem = "[1;2,3,4] - [0;1,2]"
            Assert.Equal("[1;2,3,4]", f.OperandATextBox.Text)
            Assert.Equal("[0;1,2]", f.OperandBTextBox.Text)
            Assert.Contains("= 23/30", Section(f.tbResult.Text, "'A' - 'B' result:"))
        End Using
    End Sub

    <Fact>
    Public Sub ShowListRendersMathMLOfEachValue()
        Using f = OpenMain()
            Calculate(f, "[1;2,3,4]", 0, "[0;1,2]")
            ' The result 21/10 = [2; 10] shows its 10. Index 0 then shows operand A with its last
            ' term 4, and index 1 shows operand B.
            Assert.Contains("<mn style='color:blue'> 10 </mn>", Section(f.WebView21.Text, "<math", "</math>"))
            f.lbOpndsResult.SelectedIndex = 0
            Assert.Contains("<mn style='color:blue'> 4 </mn>", Section(f.WebView21.Text, "<math", "</math>"))
            f.lbOpndsResult.SelectedIndex = 1
            Dim page As String = Section(f.WebView21.Text, "<math", "</math>")
            Assert.Contains("<mn style='color:blue'>0</mn>", page)
            Assert.DoesNotContain("<mn style='color:blue'> 4 </mn>", page)
            ' Operand A is changed without recalculating. Selecting index 0 is still expected to
            ' show the new periodic value, with its repeated term in red and a trailing +....
            f.OperandATextBox.Text = "[1,(1,2)]"
            f.lbOpndsResult.SelectedIndex = 0
            page = Section(f.WebView21.Text, "<math", "</math>")
            Assert.Contains("<mn style='color:red'> 2</mn>", page)
            Assert.Contains("<mo>+...</mo>", page)
        End Using
    End Sub

    <Fact>
    Public Sub OrientationListSplitsPanes()
        Using f = OpenMain()
            ' Index 1 gives Horizontal and index 0 gives Vertical.
            f.lbOrientation.SelectedIndex = 1
            Assert.Equal(Orientation.Horizontal, f.SplitContainer1.Orientation)
            f.lbOrientation.SelectedIndex = 0
            Assert.Equal(Orientation.Vertical, f.SplitContainer1.Orientation)
        End Using
    End Sub
End Class
