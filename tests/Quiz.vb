<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reaches Form1 as a player does: controls found by name, the buttons clicked, the answer boxes
''' clicked and the clock ticked.
''' </summary>
Module Quiz

    Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>A new Form1, shown, so that Form1_Load has run.</summary>
    Function Open() As Form1
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Function Shown(form As Form, name As String) As String
        Return form.Controls(name).Text
    End Function

    Function NextButton(form As Form) As Button
        Return DirectCast(form.Controls("btngenerateNextQuestion"), Button)
    End Function

    Function Box(form As Form, index As Integer) As TextBox
        Return DirectCast(form.Controls("txtAnswerChoice" & index), TextBox)
    End Function

    ''' <summary>The box that holds the correct answer, as the hidden txtTester says.</summary>
    Function Tested(form As Form) As Integer
        Return CInt(Shown(form, "txtTester"))
    End Function

    ''' <summary>The numbers of the pointer pictures that show.</summary>
    Function Pointers(form As Form) As Integer()
        Return Enumerable.Range(1, 4).Where(Function(i) form.Controls("pic" & i).Visible).ToArray()
    End Function

    ''' <summary>The rank labels that are lit.</summary>
    Function Lit(form As Form) As String()
        Return Enumerable.Range(1, 10).Select(Function(i) "lbl" & i.ToString("00")).Where(Function(name) form.Controls(name).Enabled).ToArray()
    End Function

    Sub NextQuestion(form As Form)
        NextButton(form).PerformClick()
    End Sub

    Sub Answer(form As Form, index As Integer)
        GetType(Control).GetMethod("OnClick", Hidden).Invoke(Box(form, index), {EventArgs.Empty})
    End Sub

    Function Clock(form As Form) As Timer
        Return DirectCast(form.GetType().GetProperty("Timer1", Hidden).GetValue(form), Timer)
    End Function

    Sub Tick(form As Form)
        GetType(Timer).GetMethod("OnTick", Hidden).Invoke(Clock(form), {EventArgs.Empty})
    End Sub

    ''' <summary>A private field of Form1, such as M, the number of the question shown.</summary>
    Function Field(form As Form, name As String) As Object
        Return form.GetType().GetField(name, Hidden).GetValue(form)
    End Function

End Module
