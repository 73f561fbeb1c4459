<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the program's windows as it does, and reads the parts of the result box.
''' </summary>
Friend Module Ui
    Function OpenMain() As Form1
        ' Transform windows that an earlier test opened are closed first.
        For Each w As Form In Application.OpenForms.OfType(Of Transform2_SCF).ToList()
            w.Close()
        Next
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Types A and B, clicks operator button op (0 to 3 for + - * /) and Calculate.
    ''' </summary>
    Function Calculate(f As Form1, a As String, op As Integer, b As String) As String
        f.OperandATextBox.Text = a
        f.OperandBTextBox.Text = b
        Dim buttons() As Button = {f.Button1, f.Button2, f.Button3, f.Button4}
        buttons(op).PerformClick()
        f.btnCalculate.PerformClick()
        Return f.tbResult.Text
    End Function

    Function Section(text As String, start As String, Optional [end] As String = Nothing) As String
        Dim i As Integer = text.IndexOf(start)
        Assert.True(i >= 0, "no '" & start & "' in: " & text)
        text = text.Substring(i)
        Return If([end] Is Nothing, text, text.Substring(0, text.IndexOf([end])))
    End Function

    Function OpenTransform() As Transform2_SCF
        Dim t As New Transform2_SCF
        t.Show()
        Return t
    End Function

    ''' <summary>
    ''' Transforms the boxes a and b and returns x'.
    ''' </summary>
    Function Transform(t As Transform2_SCF, a As String, b As String) As String
        t.InputATextBox.Text = a
        t.InputBTextBox.Text = b
        t.btnTransform.PerformClick()
        Return t.tbOperand.Text
    End Function
End Module
