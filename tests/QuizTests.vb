''' <summary>
''' Drives Form1 the way a player would, through the Quiz module, and reads its labels, boxes and
''' private fields to check the results. Each test except the first opens its own in-process form,
''' so no state carries over between tests. The first test also starts the built assembly under mono
''' and counts windows titled AS Revision with xwininfo, so it needs an X display and both tools.
''' Tests that walk through the quiz answer every question before asking the next, because the next
''' button stays disabled until an answer is given.
''' </summary>
Public Class QuizTests

    ''' <summary>The windows of that name on the X display, as xwininfo lists them.</summary>
    Private Shared Function Windows(title As String) As Integer
        ' -root -tree prints every window with its name in double quotes, and the output is
        ' redirected so it can be read here.
        Dim info As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using lister = Process.Start(info)
            Dim tree = lister.StandardOutput.ReadToEnd()
            ' Reading to the end first empties the pipe, so the lister cannot stall on a full
            ' buffer while it is being waited on.
            lister.WaitForExit()
            ' The quotes around the title make this count exact names only, so a window named "AS
            ' Revision 2" is not counted.
            Return tree.Split({vbLf}, StringSplitOptions.None).Count(Function(line) line.Contains("""" & title & """"))
        End Using
    End Function

    <Fact>
    Public Sub Start_OpensTheQuizWindowReadyForTheFirstQuestion()
        ' Taking a baseline keeps windows that were already open from passing the test.
        Dim before = Windows("AS Revision")
        ' The path is quoted so that it still works if it contains spaces.
        Dim app = Process.Start(New ProcessStartInfo("mono", """" & GetType(Form1).Assembly.Location & """") With {.UseShellExecute = False})
        Try
            Dim deadline = Now.AddSeconds(60)
            ' Polls every 250 ms until a new window appears, the app exits, or 60 seconds pass.
            While Windows("AS Revision") = before AndAlso Not app.HasExited AndAlso Now < deadline
                Threading.Thread.Sleep(250)
            End While
            Assert.False(app.HasExited, "App.exe ended")
            Assert.Equal(before + 1, Windows("AS Revision"))
        Finally
            ' The process is killed and waited for before the in-process form is opened below.
            If Not app.HasExited Then app.Kill()
            app.WaitForExit()
        End Try

        Using form = Quiz.Open()
            Assert.Equal("First Question", NextButton(form).Text)
            Assert.True(NextButton(form).Enabled)
            Assert.Equal("Stop", Shown(form, "btnStop"))
            For i = 1 To 4
                Assert.Equal("", Box(form, i).Text)
                Assert.False(Box(form, i).Enabled)
            Next
            Assert.Equal("", Shown(form, "lblQuestion"))
            For Each counter In {"lblCount", "lblTimeGone", "lblScore", "lblCorrect", "lblWrong"}
                Assert.Equal("0", Shown(form, counter))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NextQuestion_ShowsAQuestionWithItsAnswerInTheTestedBox()
        Using form = Quiz.Open()
            NextQuestion(form)

            ' M indexes both QuestionArray and AnswerArray.
            Dim question = CInt(Field(form, "M"))
            Assert.Equal(DirectCast(Field(form, "QuestionArray"), String())(question), Shown(form, "lblQuestion"))
            Assert.Equal(DirectCast(Field(form, "AnswerArray"), String())(question), Box(form, Tested(form)).Text)
            Assert.Equal("1", Shown(form, "lblCount"))
            Assert.True(Clock(form).Enabled)
            For i = 1 To 4
                Assert.True(Box(form, i).Enabled)
                Assert.NotEqual("", Box(form, i).Text)
            Next
            Assert.Equal("Next question", NextButton(form).Text)
            ' The next button stays off until one of the boxes is answered.
            Assert.False(NextButton(form).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Answer_MarksTheClickedBoxAndPointsAtTheCorrectOne()
        Using form = Quiz.Open()
            NextQuestion(form)
            ' Tested Mod 4 + 1 always picks a different box: 4 gives 1, and 2 gives 3.
            Answer(form, Tested(form) Mod 4 + 1)

            Assert.Equal("Wrong", Shown(form, "lblRightOrWrong"))
            Assert.Equal({"0", "0", "1"}, {Shown(form, "lblScore"), Shown(form, "lblCorrect"), Shown(form, "lblWrong")})
            ' Only the pointer beside the correct box shows, even after a wrong answer.
            Assert.Equal({Tested(form)}, Pointers(form))
            Assert.True(Enumerable.Range(1, 4).All(Function(i) Not Box(form, i).Enabled))
            Assert.True(NextButton(form).Enabled)

            NextQuestion(form)
            Answer(form, Tested(form))

            Assert.Equal("Correct", Shown(form, "lblRightOrWrong"))
            ' One correct answer adds 50, so the score goes from 0 to 50.
            Assert.Equal({"50", "1", "1"}, {Shown(form, "lblScore"), Shown(form, "lblCorrect"), Shown(form, "lblWrong")})
            Assert.Equal({Tested(form)}, Pointers(form))
        End Using
    End Sub

    <Fact>
    Public Sub Clock_EachSecondCountsUpCostsAPointAndLightsOneRank()
        Using form = Quiz.Open()
            ' Setting 701 directly means the first tick lands on 700, the bottom of lbl02's band,
            ' and the second on 699, which falls back to lbl01.
            form.Controls("lblScore").Text = "701"

            Tick(form)
            Assert.Equal({"1", "700"}, {Shown(form, "lblTimeGone"), Shown(form, "lblScore")})
            Assert.Equal({"lbl02"}, Lit(form))
            Assert.Equal("Trainee", Shown(form, "lbl02"))

            Tick(form)
            Assert.Equal({"2", "699"}, {Shown(form, "lblTimeGone"), Shown(form, "lblScore")})
            Assert.Equal({"lbl01"}, Lit(form))
            Assert.Equal("Rookie", Shown(form, "lbl01"))
        End Using
    End Sub

    <Fact>
    Public Sub Stop_AnsweredNoKeepsTheQuizAsItWas()
        Using form = Quiz.Open()
            NextQuestion(form)
            Dim question = Shown(form, "lblQuestion")
            Dim asked As String = Nothing
            ' The Stop click blocks in a modal dialog whose message loop still raises this timer,
            ' so the handler can find every other open form and press its No button.
            Dim answerer As New Timer With {.Interval = 100}
            AddHandler answerer.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToArray()
                        asked = dialog.Text
                        dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "No").PerformClick()
                    Next
                End Sub
            answerer.Start()
            DirectCast(form.Controls("btnStop"), Button).PerformClick()
            ' Disposing the timer keeps it from answering any later dialog.
            answerer.Dispose()

            Assert.Equal("AS Revision", asked)
            Assert.False(form.IsDisposed)
            Assert.True(form.Visible)
            Assert.Equal(question, Shown(form, "lblQuestion"))
            Assert.Equal("1", Shown(form, "lblCount"))
            Assert.True(Box(form, 1).Enabled)
            Assert.False(NextButton(form).Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData(700, "lbl02", "Trainee")>
    <InlineData(1000, "lbl03", "Beginner")>
    <InlineData(1250, "lbl04", "Novice")>
    <InlineData(1500, "lbl05", "Learner")>
    <InlineData(1750, "lbl06", "Winner")>
    <InlineData(2000, "lbl07", "Hero")>
    <InlineData(2300, "lbl08", "Genius")>
    <InlineData(2600, "lbl09", "Champion")>
    <InlineData(2900, "lbl10", "Fenmenix")>
    Public Sub Clock_ABandStartsAtItsLowestScore(score As Integer, rank As String, name As String)
        Using form = Quiz.Open()
            ' Adding one means a single tick lands exactly on the band's lowest score: 1001
            ' becomes 1000 and lights lbl03.
            form.Controls("lblScore").Text = CStr(score + 1)
            Tick(form)
            Assert.Equal({rank}, Lit(form))
            Assert.Equal(name, Shown(form, rank))
        End Using
    End Sub

    <Fact>
    Public Sub Quiz_AsksEachOfThe59QuestionsOnceThenEnds()
        Using form = Quiz.Open()
            ' HashSet.Add returns False on a repeat, which fails the assertion.
            Dim asked As New HashSet(Of Integer)
            Dim correct = 0
            For question = 1 To 59
                Assert.True(NextButton(form).Enabled)
                NextQuestion(form)
                Assert.True(asked.Add(CInt(Field(form, "M"))), "a question came again")
                Assert.Equal(CStr(question), Shown(form, "lblCount"))

                ' Each of the four boxes is clicked in turn, so each handler marks right and wrong.
                Dim clicked = question Mod 4 + 1
                ' The tally is taken before the click, so the final score can be checked
                ' independently of the form.
                If clicked = Tested(form) Then correct += 1
                Answer(form, clicked)
                Assert.Equal(If(clicked = Tested(form), "Correct", "Wrong"), Shown(form, "lblRightOrWrong"))
                Assert.Equal({Tested(form)}, Pointers(form))
            Next

            ' Each correct answer is worth 50 and every other answer counts as wrong: 15 correct
            ' gives 750, 15 and 44.
            Assert.Equal({CStr(50 * correct), CStr(correct), CStr(59 - correct)}, {Shown(form, "lblScore"), Shown(form, "lblCorrect"), Shown(form, "lblWrong")})
            Assert.Equal("No More Questions", NextButton(form).Text)
            Assert.False(NextButton(form).Enabled)
            Assert.False(Clock(form).Enabled)
            Assert.Equal("Final Score", Shown(form, "lblStop"))
        End Using
    End Sub

    <Fact>
    Public Sub Question11_ItsCorrectAnswerStandsInOneBoxOnly()
        ' Question 11 takes the 1/N branch about every other time it is asked.
        For attempt = 1 To 40
            ' A fresh form is opened on each attempt, since the branch is chosen anew each time.
            Using form = Quiz.Open()
                For question = 1 To 59
                    NextQuestion(form)
                    ' The two leading spaces match the label text exactly as the form sets it.
                    If Shown(form, "lblQuestion").StartsWith("  What transformation is 1/") Then
                        Dim right = Box(form, Tested(form)).Text
                        ' The correct text must appear in the tested box and in no other box.
                        Assert.Equal({Tested(form)}, Enumerable.Range(1, 4).Where(Function(i) Box(form, i).Text = right))
                        Return
                    End If
                    ' Answering is what re-enables the next button, so the loop can move on.
                    Answer(form, 1)
                Next
            End Using
        Next
        ' This is reached only if all 40 forms went without the branch.
        Assert.Fail("question 11 never took its 1/N branch")
    End Sub

    <Fact>
    Public Sub Question48_OffersNoOtherDefinitionOfImpulseAsWrong()
        Using form = Quiz.Open()
            For question = 1 To 59
                NextQuestion(form)
                If Shown(form, "lblQuestion") = "What is Impulse" Then
                    ' The texts of the three boxes that do not hold the correct answer.
                    Dim wrong = Enumerable.Range(1, 4).Where(Function(i) i <> Tested(form)).Select(Function(i) Box(form, i).Text)
                    Assert.DoesNotContain("Ft", wrong)
                    Return
                End If
                Answer(form, 1)
            Next
        End Using
        Assert.Fail("question 48 was never asked")
    End Sub

End Class
