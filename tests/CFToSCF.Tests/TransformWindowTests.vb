''' <summary>
''' Exercises the Transform2_SCF window, opened either from the main form's transform buttons or
''' through OpenTransform. The a and b term lists go in through the Transform helper. The tests then
''' read the GCF and simple continued fraction value boxes, both WebView2 pages, the examples list
''' and the Accept and Cancel buttons. Formula expansion asks for input in a modal InputBox, which
''' ClickFormula answers with a timer. Each window is disposed by Using at the end of its test.
''' </summary>
Public Class TransformWindowTests
    <Fact>
    Public Sub TransformButtonsOpenLabelledWindowWithHelpAndExamples()
        Using f = OpenMain()
            f.btnTransformB.PerformClick()
            ' Single also asserts that exactly one transform window is open.
            Dim t As Transform2_SCF = Application.OpenForms.OfType(Of Transform2_SCF).Single()
            Assert.Equal("OpB:", t.lblOperand.Text)
            Assert.Contains("Transforms a Generalized Continued Fraction (GCF)", t.WebView21.Text)
            Assert.Equal(6, t.cbExamples.Items.Count)
            t.Close()
            ' After Close, a second click must build a new window, still labelled for operand B.
            f.btnTransformB.PerformClick()
            Dim reopened As Transform2_SCF = Application.OpenForms.OfType(Of Transform2_SCF).Single()
            Assert.NotSame(t, reopened)
            Assert.Equal("OpB:", reopened.lblOperand.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TransformShowsGcfValueAndSimpleContinuedFraction()
        Using t = OpenTransform()
            ' x = 0 + 4/(1 + 1/(2 + 9)) = 11/3
            Assert.Equal("[3; 1, 2]", Transform(t, "[0,1,2]", "[4,1,9]"))
            Assert.Equal("= 11/3= 3.66666666666667", t.tbDblGCF.Text)
            Assert.StartsWith("= 11/3 = 3 + (2/3)", t.tbDblSCF.Text)
            Assert.Contains("<mn style='color:blue'>3</mn>", t.WebView22.Text)
            Assert.Contains("<mn>4</mn>", t.WebView21.Text)
            t.chkSCF.Checked = False
            ' Without the simple form the terms are left as they come: [0; 1/4, 44] = 1/(1/4 +
            ' 1/44) = 44/12 = 11/3, the same value.
            Assert.Equal("[0; 1/4, 44]", Transform(t, "[0,1,2]", "[4,1,9]"))
        End Using
    End Sub

    ''' <summary>
    ''' A two-term b is rejected against a three-term a.
    ''' </summary>
    <Theory>
    <InlineData("[0,1,2]", "[4,1]", " n/a: length of 'a' <> length of 'b'")>
    <InlineData("[0,1,x]", "[4,1,9]", "n/a. Could not parse: x")>
    Public Sub TransformShowsErrors(a As String, b As String, message As String)
        Using t = OpenTransform()
            Assert.Equal(message, Transform(t, a, b))
        End Using
    End Sub

    ''' <summary>
    ''' Formula asks for the number of terms in an InputBox; a timer answers it with the default 10.
    ''' </summary>
    Private Shared Sub ClickFormula(t As Transform2_SCF)
        ' A Windows Forms timer ticks through the UI thread's message loop, which the modal
        ' InputBox keeps running. So it is started before the click that blocks.
        Using answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick,
                Sub()
                    For Each dialog As Form In Application.OpenForms
                        ' Only the first open form with a button captioned OK is answered.
                        Dim ok As Button = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "OK")
                        If ok IsNot Nothing Then
                            ' The timer is stopped before the click, so no later tick presses OK
                            ' in another form.
                            answer.Stop()
                            ok.PerformClick()
                            Exit For
                        End If
                    Next
                End Sub
            answer.Start()
            t.btnFormula.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub FormulaExpandsTermsAndTransforms()
        Using t = OpenTransform()
            t.cbExamples.SelectedItem = "π/4"
            ClickFormula(t)
            Assert.Equal("0,1,2 = [0,1,2,2,2,2,2,2,2,2]", t.InputATextBox.Text)
            ' The formula supplies terms after the literal 1: (2k−1)² for k = 1, 2, 3 gives 1, 9,
            ' 25. Both lists are filled to 10 terms, with a repeating its last term 2.
            Assert.Equal("1,(k*2-1)^2 = [1,1,9,25,49,81,121,169,225,289]", t.InputBTextBox.Text)
            Assert.Equal("= 1160189/1531530= 0.757535928124163", t.tbDblGCF.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FormulaRepeatsFromThePipe()
        Using t = OpenTransform()
            t.cbExamples.SelectedIndex = 4
            ClickFormula(t)
            ' After the pipe the two formulas alternate, with k as the term index from 0. (k+1)²
            ' at k = 0, 2, 4 gives 1, 9, 25, and (((k−1)/2+2)·2)² at k = 1, 3 gives 16, 36.
            Assert.Equal("|(k+1)^2,(((k-1)/2+2)*2)^2 = [1,16,9,36,25,64,49,100,81,144]", t.InputBTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FormulaReplacesPreviousTermsFromTheirFirstIndex()
        Using t = OpenTransform()
            t.InputATextBox.Text = "1"
            t.InputBTextBox.Text = "[3,2,@-1 + @-2]"
            ClickFormula(t)
            ' The test expects 5 = 2 + 3 at index 2 and the same 5 in every later place.
            Assert.Equal("3,2,@-1 + @-2 = [3,2,5,5,5,5,5,5,5,5]", t.InputBTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExamplesFillBoxesAndShowHelpForEntriesOneAndFour()
        Using t = OpenTransform()
            t.cbExamples.SelectedIndex = 1
            Assert.Equal("[0,1,2]", t.InputATextBox.Text)
            Assert.Equal("[4,(k*2-1)^2]", t.InputBTextBox.Text)
            Assert.Contains("4,(k*2-1)^2 will generate terms", t.WebView21.Text)
            t.cbExamples.SelectedIndex = 2
            Assert.Equal("[2,k*(k+1)]", t.InputBTextBox.Text)
            ' Entry 2 changes b, but the help page from entry 1 is expected to stay.
            Assert.Contains("4,(k*2-1)^2 will generate terms", t.WebView21.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AcceptCopiesSimpleContinuedFractionAndCancelLeavesOperand()
        Using f = OpenMain()
            f.btnTransformA.PerformClick()
            Dim t As Transform2_SCF = Application.OpenForms.OfType(Of Transform2_SCF).Single()
            Transform(t, "[0,1,2]", "[4,1,9]")
            t.btnAccept.PerformClick()
            ' Accept copies the simple form [3; 1, 2] into operand A and leaves the window hidden,
            ' so the next lookup filters on Visible.
            Assert.Equal("[3; 1, 2]", f.OperandATextBox.Text)
            Assert.False(t.Visible)
            f.OperandBTextBox.Text = "7"
            f.btnTransformB.PerformClick()
            t = Application.OpenForms.OfType(Of Transform2_SCF).Single(Function(w) w.Visible)
            Transform(t, "[0,1,2]", "[4,1,9]")
            t.btnCancel.PerformClick()
            ' Cancel leaves operand B at 7.
            Assert.Equal("7", f.OperandBTextBox.Text)
        End Using
    End Sub
End Class
