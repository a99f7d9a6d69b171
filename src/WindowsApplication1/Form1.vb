' Runs a timed four-choice revision quiz of 59 algebra, calculus and mechanics questions on a
' Windows form. Each click of the next-question button rebuilds every question, its correct answer
' and three wrong choices into shared arrays, drawing fresh random numbers where a question has
' them. It then picks a question index not yet shown, puts the correct answer in a random box and
' writes that box number into txtTester. Each answer-box click handler compares its own box number
' with txtTester, updates the score and counters, shows the picture at the correct box's position
' and re-enables the next-question button. A timer counts elapsed time up and the score down while
' lighting one rank label by score band, and the load handler seeds the random generator and marks
' every question unused.
Namespace WindowsApplication1
''' <summary>
''' Holds the whole quiz: question generation, answer checking, the stop prompt and the score timer
''' all share the form-level fields below and the form's controls, so a change to one handler's use
''' of a field or label affects the others.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' All four arrays are indexed 1 to 59 by question number, and slot 0 is never written.
    ''' QuestionSet holds "n" or "y" to mark whether a question has been shown. QuestionArray holds
    ''' the question text and AnswerArray the correct choice. WrongAnswer(q, 1 to 3) holds the three
    ''' distractors, and column 0 stays empty.
    ''' </summary>
    Dim QuestionSet(0 To 59), QuestionArray(0 To 59), AnswerArray(0 To 59), WrongAnswer(0 To 59, 0 To 3) As String
    ''' <summary>
    ''' M is the index of the question on screen, n is the load loop counter, T is the radicand text
    ''' for question 4 and P is the box (1 to 4) holding the correct answer. R1 to R9 are scratch
    ''' integers reused by every question block, so any Double result assigned to them, such as a
    ''' power from ^ or a division, is converted to Integer with rounding; R3 = R2 / 2 with R2 = 3
    ''' stores 2.
    ''' </summary>
    Dim M, n, R As Integer, T As String, P, Tester, R1, R2, R3, R4, R5, R6, R7, R8, R9 As Integer
    ''' <summary>
    ''' U1 to U10 hold the text forms of the R values for the question being built; each keeps
    ''' whatever the last block left in it until a later block overwrites it.
    ''' </summary>
    Dim U1, U2, U3, U4, U5, U6, U7, U8, U9, U10 As String


    ''' <summary>
    ''' Handles the first question and every later one. It re-enables the answer boxes and starts
    ''' the timer, disables itself until an answer is clicked, regenerates all 59 questions with new
    ''' random values, picks one not yet shown and lays out its four choices. Because the R and U
    ''' fields are shared, each question block must finish formatting and storing its strings before
    ''' the next block overwrites them; only the array entries survive.
    ''' </summary>
    Private Sub btngenerateNextQuestion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngenerateNextQuestion.Click

        txtAnswerChoice1.Enabled = True
        txtAnswerChoice2.Enabled = True
        txtAnswerChoice3.Enabled = True
        txtAnswerChoice4.Enabled = True
        ' Starting the timer here means the score only begins to drain once the first question is
        ' requested; the end-of-test branch in the answer handlers stops it again.
        Timer1.Enabled = True
        lblRightOrWrong.Text = ""
        btngenerateNextQuestion.Text = "Next question"
        ' Stays disabled until one of the four answer handlers re-enables it, so a question cannot
        ' be skipped without clicking an answer.
        btngenerateNextQuestion.Enabled = False
        lblYourAnswerIs.Text = ""

        'QUESTION 1:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 1 uses the remainder theorem on R1x^2 + R2x + R3 divided by (x - R4). R1 is
            ' 2 or 3, and R2, R3 and R4 are each 2 to 4, because Int(k * Rnd()) gives 0 to k-1.
            R1 = Int((2) * Rnd()) + 2
            R2 = Int((3) * Rnd()) + 2
            R3 = Int((3) * Rnd()) + 2
            R4 = Int((3) * Rnd()) + 2
            ' R5 is f(R4), the correct remainder. For example, R1=2, R2=3, R3=4 and R4=2 give R5 =
            ' 2*4 + 3*2 + 4 = 18.
            R5 = R1 * (R4 ^ 2) + R2 * R4 + R3
            ' This distractor squares the product R1*R4 instead of R4 alone; the same example
            ' gives 16 + 6 + 4 = 26.
            R6 = (R1 * R4) ^ 2 + R2 * R4 + R3
            ' This distractor flips the sign of the middle term; the example gives 8 - 6 + 4 = 6.
            ' The loop below re-draws until each compared pair among R3, R5, R6 and R7 differs.
            R7 = R1 * (R4 ^ 2) - R2 * R4 + R3

        Loop While R5 = R6 OrElse R3 = R5 OrElse R6 = R5 OrElse R7 = R5 OrElse R6 = R7 OrElse R3 = R6 'ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        ' The integer is converted to the format string itself, and since digits and a minus sign
        ' contain no braces, the result is just the number's text.
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(1) = "What is the remainder when   " + U1 + "x^2 + " + U2 + "x + " + U3 + "   is divided by   (x – " + U4 + ")?"

        'CORRECT ANSWER!:
        AnswerArray(1) = U5

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(1, 1) = U6
        WrongAnswer(1, 2) = U7
        ' The constant term alone is offered as a choice, mimicking a student who ignores the x
        ' terms.
        WrongAnswer(1, 3) = U3


        'QUESTION 2:

        QuestionArray(2) = "What is the equation connecting the Frictional Force and the Normal Reaction?"

        'CORRECT ANSWER!:
        AnswerArray(2) = "F = mu R"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(2, 1) = "R = mu F"
        ' Fixed-text questions keep the same four strings on every rebuild; only the box chosen
        ' for the correct answer varies.
        WrongAnswer(2, 2) = "F = R / mu"
        WrongAnswer(2, 3) = "mu = F R"


        'QUESTION 3:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 3 integrates R1x^R2. R1 is 2 or 3 and R2 is 2 to 4; R3 = R2 + 1 is the new
            ' exponent and R4 = R2 - 1 gives a distractor exponent.
            R1 = Int((2) * Rnd()) + 2
            R2 = Int((3) * Rnd()) + 2
            R3 = R2 + 1
            ' The loop rejects draws in which R1/R3 or R1/R4 would be 1, 2 or 1/2, leaving only
            ' (R1, R2) = (2, 4), (3, 3) or (3, 4), so every fraction shown stays unreduced and
            ' distinct.
            R4 = R2 - 1

        Loop While R1 = R3 OrElse R1 = 2 * R3 OrElse R3 = 2 * R1 OrElse R1 = 2 * R4 OrElse R4 = 2 * R1 '  ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)

        'QUESTION!:
        QuestionArray(3) = "What is the integral of " + U1 + "x^" + U2 + "  ?"

        'CORRECT ANSWER!:
        AnswerArray(3) = "(" + U1 + "/" + U3 + ") x^" + U3

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(3, 1) = "(" + U1 + "/" + U4 + ") x^" + U4
        ' With R1=3 and R2=3 the answer is "(3/4) x^4" and the distractors are "(3/2) x^2", "(3/4)
        ' x^2" and "(3/2) x^4", mixing the right and wrong exponent in the denominator and the
        ' power.
        WrongAnswer(3, 2) = "(" + U1 + "/" + U3 + ") x^" + U4
        WrongAnswer(3, 3) = "(" + U1 + "/" + U4 + ") x^" + U3


        'QUESTION 4:

        'GENERATE RANDOMNESS!:
        T = String.Format(Int((7) * Rnd()) + 2)

        'QUESTION!:
        QuestionArray(4) = "Rationalise 1/√" + T

        'CORRECT ANSWER!:
        AnswerArray(4) = "√" + T + "/" + T

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(4, 1) = "√" + T
        ' T runs from 2 to 8. With T = 5 the four choices are "√5/5" (correct), "√5", "5√5" and
        ' "-√5".
        WrongAnswer(4, 2) = T + "√" + T
        WrongAnswer(4, 3) = "-√" + T


        'QUESTION 5:

        'GENERATE RANDOMNESS!:
L0:
        ' Question 5 uses the index law a^m x a^n = a^(m+n). R1 is 3 to 9 and R2 and R3 are 2 to
        ' 8, and label L0 restarts the draw whenever the exponents match. Excluding equal
        ' exponents also rules out 2 and 2, the only pair whose sum equals its product, so the sum
        ' and product distractors always differ.
        R1 = Int((7) * Rnd()) + 3
        R2 = Int((7) * Rnd()) + 2
        R3 = Int((7) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R2 + R3)
        U5 = String.Format(R1 ^ 2)
        ' U1 is text, so 2 * U1 relies on implicit conversion of the digits to a number, and U6
        ' ends up as twice the base.
        U6 = String.Format(2 * U1)
        U7 = String.Format(R2 * R3)

        ' Comparing the text forms is equivalent to comparing R2 and R3, since equal integers
        ' format identically.
        If U2 = U3 Then
            GoTo L0
        End If


        'QUESTION!:
        QuestionArray(5) = "Simplify " + U1 + "^" + U2 + " x " + U1 + "^" + U3

        'CORRECT ANSWER!:
        AnswerArray(5) = U1 + "^" + U4

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(5, 1) = U5 + "^" + U4
        ' With R1=5, R2=2 and R3=3 the answer is "5^5" and the distractors are "25^5" (base
        ' squared), "5^6" (exponents multiplied) and "10^5" (base doubled).
        WrongAnswer(5, 2) = U1 + "^" + U7
        WrongAnswer(5, 3) = U6 + "^" + U4


        'QUESTION 6:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 6 uses a^(m+n) / a^m = a^n. All three values are 2 to 8, and R2 must differ
            ' from R3 so the two negative-exponent distractors differ.
            R1 = Int((7) * Rnd()) + 2
            R2 = Int((7) * Rnd()) + 2
            R3 = Int((7) * Rnd()) + 2

        Loop While R2 = R3 'ENSURE UNIQUE VALUES FOR NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R2 + R3)

        'QUESTION!:
        QuestionArray(6) = "Simplify " + U1 + "^" + U4 + " / " + U1 + "^" + U2

        'CORRECT ANSWER!:
        AnswerArray(6) = U1 + "^" + U3

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(6, 1) = "1^" + U3
        ' With R1=3, R2=2 and R3=4 the question reads "Simplify 3^6 / 3^2", the answer is "3^4"
        ' and the distractors are "1^4", "3^-4" and "3^-2".
        WrongAnswer(6, 2) = U1 + "^-" + U3
        WrongAnswer(6, 3) = U1 + "^-" + U2


        'QUESTION 7:

        'QUESTION!:
        QuestionArray(7) = "What transformation is –f(x) ?"

        'CORRECT ANSWER!:
        AnswerArray(7) = "Reflection in the x-axis"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(7, 1) = "Reflection in the y-axis"
        ' The distractors for questions 7 and 8 are the same three strings, with each question's
        ' correct answer serving as the other's wrong choice.
        WrongAnswer(7, 2) = "Reflection in y = x"
        WrongAnswer(7, 3) = "Rotation 180 degrees about the origin"


        'QUESTION 8:

        'QUESTION!:
        QuestionArray(8) = "What transformation is f(-x) ?"

        'CORRECT ANSWER!:
        AnswerArray(8) = "Reflection in the y-axis"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(8, 1) = "Reflection in the x-axis"
        WrongAnswer(8, 2) = "Reflection in y = x"
        WrongAnswer(8, 3) = "Rotation 180 degrees about the origin"


        'QUESTION 9:

        'GENERATE RANDOMNESS!:
        R1 = Int((7) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        ' Rnd() below 0.5 picks the minus form and otherwise the plus form, so each appears about
        ' half the time; the correct answer and distractors swap to match.
        If Rnd() < 0.5 Then
            QuestionArray(9) = "What transformation is f(x) - " + U1 + " ?"
            AnswerArray(9) = "Translation down " + U1
            WrongAnswer(9, 1) = "Translation up " + U1
            WrongAnswer(9, 2) = "Translation left " + U1
            WrongAnswer(9, 3) = "Translation right " + U1
        Else
            QuestionArray(9) = "What transformation is f(x) + " + U1 + " ?"
            AnswerArray(9) = "Translation up " + U1
            WrongAnswer(9, 1) = "Translation down " + U1
            WrongAnswer(9, 2) = "Translation left " + U1
            WrongAnswer(9, 3) = "Translation right " + U1
        End If


        'QUESTION 10:

        'GENERATE RANDOMNESS!:
        R1 = Int((7) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        ' Inside the function argument, + R1 gives a shift left and - R1 a shift right, the
        ' reverse of the sign seen; the two branches encode that.
        If Rnd() < 0.5 Then
            QuestionArray(10) = "What transformation is f(x + " + U1 + ") ?"
            AnswerArray(10) = "Translation left " + U1
            WrongAnswer(10, 1) = "Translation right " + U1
            WrongAnswer(10, 2) = "Translation up " + U1
            WrongAnswer(10, 3) = "Translation down " + U1
        Else
            QuestionArray(10) = "What transformation is f(x – " + U1 + ") ?"
            AnswerArray(10) = "Translation right " + U1
            WrongAnswer(10, 1) = "Translation left " + U1
            WrongAnswer(10, 2) = "Translation up " + U1
            WrongAnswer(10, 3) = "Translation down " + U1
        End If


        'QUESTION 11:

        'GENERATE RANDOMNESS!:
        R1 = Int((7) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        ' The coin flip chooses between scale factor 1/R1 and R1 for a vertical stretch; both
        ' horizontal versions always appear as distractors.
        If Rnd() < 0.5 Then
            QuestionArray(11) = "  What transformation is 1/" + U1 + "f(x) ?"
            AnswerArray(11) = "Vertical stretch. Scale factor 1/" + U1
            WrongAnswer(11, 1) = "Horizontal stretch. Scale factor " + U1
            WrongAnswer(11, 2) = "Vertical stretch. Scale factor " + U1
            WrongAnswer(11, 3) = "Horizontal stretch. Scale factor 1/" + U1
        Else
            QuestionArray(11) = "  What transformation is " + U1 + " f(x) ?"
            AnswerArray(11) = "Vertical stretch. Scale factor " + U1
            WrongAnswer(11, 1) = "Horizontal stretch. Scale factor " + U1
            WrongAnswer(11, 2) = "Vertical stretch. Scale factor 1/" + U1
            WrongAnswer(11, 3) = "Horizontal stretch. Scale factor 1/" + U1
        End If


        'QUESTION 12:

        'GENERATE RANDOMNESS!:
        R1 = Int((7) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)

        'QUESTION!:
        QuestionArray(12) = "What transformation is f(" + U1 + "x) ?"

        'CORRECT ANSWER!:
        AnswerArray(12) = "Horizontal stretch scale factor 1/" + U1

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(12, 1) = "Vertical stretch scale factor 1/" + U1
        ' With R1 = 3 the question is f(3x) and the answer is a horizontal stretch with scale
        ' factor 1/3; the other three combinations of direction and factor fill the wrong choices.
        WrongAnswer(12, 2) = "Vertical stretch scale factor " + U1
        WrongAnswer(12, 3) = "Horizontal stretch scale factor " + U1


        'QUESTION 13:

        'QUESTION!:
        QuestionArray(13) = "What is the sine rule?"

        'CORRECT ANSWER!:
        AnswerArray(13) = "a/sin A = b/sin B = c/sin C"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(13, 1) = "a/sinB = b/sinC = c/sinA"
        ' The distractors permute the angles, swap in cosines or multiply instead of divide.
        WrongAnswer(13, 2) = "a/cosA = b/cosB = c/cosC"
        WrongAnswer(13, 3) = "a sinA = b sinB = c sinC"


        'QUESTION 14:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 14 needs three distinct values from 2 to 8, so each distractor, which swaps
            ' the point's coordinates or the gradient, reads differently from the answer.
            R1 = Int((7) * Rnd()) + 2
            R2 = Int((7) * Rnd()) + 2
            R3 = Int((7) * Rnd()) + 2

        Loop While R1 = R2 OrElse R3 = R2 OrElse R1 = R3  'ENSURE UNIQUE VALUES FOR NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)

        'QUESTION!:
        QuestionArray(14) = "What is the equation of the line that passes through (" + U1 + "," + U2 + ") with gradient " + U3 + "?"

        'CORRECT ANSWER!:
        AnswerArray(14) = "y - " + U2 + " = " + U3 + "(x - " + U1 + ")"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(14, 1) = "y - " + U1 + " = " + U3 + "(x - " + U2 + ")"
        ' With point (2,5) and gradient 3 the answer is "y - 5 = 3(x - 2)" and the distractors are
        ' "y - 2 = 3(x - 5)", "y - 5 = 2(x - 3)" and "y - 2 = 5(x - 3)".
        WrongAnswer(14, 2) = "y - " + U2 + " = " + U1 + "(x - " + U3 + ")"
        WrongAnswer(14, 3) = "y - " + U1 + " = " + U2 + "(x - " + U3 + ")"


        'QUESTION 15:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 15: R1 and R2 are 2 to 9 and R3 and R4 are 12 to 19, so the second point
            ' always lies up and to the right and both differences are positive. The loop requires
            ' R1 ≠ R2, R3 ≠ R4 and unequal x and y differences, so swapping the denominators gives
            ' a visibly different formula.
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = Int((8) * Rnd()) + 12
            R4 = Int((8) * Rnd()) + 12

        Loop While R1 = R2 OrElse R3 = R4 OrElse R3 - R1 = R4 - R2    'ENSURE UNIQUE VALUES FOR NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        ' U5 is the x difference and U6 the y difference. With (2,3) and (12,15), U5 = 10 and U6 =
        ' 12, and the answer reads "(y-3)/12  = (x-2)/10".
        U5 = String.Format(R3 - R1)
        U6 = String.Format(R4 - R2)

        'QUESTION!:
        QuestionArray(15) = "What is the equation of the line that passes through (" + U1 + "," + U2 + ") and (" + U3 + "," + U4 + ")"

        'CORRECT ANSWER!:
        AnswerArray(15) = "(y-" + U2 + ")/" + U6 + "  = (x-" + U1 + ")/" + U5

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(15, 1) = "(y-" + U1 + ")/" + U5 + "  = (x-" + U2 + ")/" + U6
        WrongAnswer(15, 2) = "(y-" + U2 + ")/" + U5 + "  = (x-" + U1 + ")/" + U6
        WrongAnswer(15, 3) = "(y-" + U1 + ")/" + U6 + "  = (x-" + U2 + ")/" + U5


        'QUESTION 16:

        'QUESTION!:
        QuestionArray(16) = "What is the formula for the area of a triangle?"

        'CORRECT ANSWER!:
        AnswerArray(16) = "0.5 a b sin C"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(16, 1) = "0.5 a^2 C"
        WrongAnswer(16, 2) = "0.5 a^2 sin C"
        WrongAnswer(16, 3) = "a b sin C"


        'QUESTION 17:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 17 needs four distinct values from 2 to 9. The question shows the points
            ' (R1,R3) and (R2,R4), so the midpoint pairs R1 with R2 and R3 with R4.
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = Int((8) * Rnd()) + 2
            R4 = Int((8) * Rnd()) + 2

        Loop While R1 = R2 OrElse R1 = R3 OrElse R1 = R4 OrElse R2 = R3 OrElse R2 = R4 OrElse R3 = R4 'ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        ' The division gives a Double, so an odd sum formats with a decimal part, such as 3.5,
        ' using the current culture's decimal separator.
        U5 = String.Format((R1 + R2) / 2)
        U6 = String.Format((R3 + R4) / 2)
        U7 = String.Format((R1 + R3) / 2)
        U8 = String.Format((R4 + R2) / 2)
        U9 = String.Format((R1 + R4) / 2)
        U10 = String.Format((R2 + R3) / 2)

        'QUESTION!:
        QuestionArray(17) = "What is the midpoint of a line joining (" + U1 + "," + U3 + ") to (" + U2 + "," + U4 + ")"

        'CORRECT ANSWER!:
        AnswerArray(17) = "(" + U5 + "," + U6 + ")"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(17, 1) = "(" + U7 + "," + U8 + ")"
        ' With R1=2, R2=5, R3=3 and R4=9 the question joins (2,3) to (5,9) and the answer is
        ' "(3.5,6)". The distractors pair the coordinates wrongly: "(2.5,7)", "(5.5,4)" and
        ' "(2.5,4)".
        WrongAnswer(17, 2) = "(" + U9 + "," + U10 + ")"
        WrongAnswer(17, 3) = "(" + U7 + "," + U10 + ")"


        'QUESTION 18:

        'GENERATE RANDOMNESS!:
        Do
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = Int((8) * Rnd()) + 2
            R4 = Int((8) * Rnd()) + 2

        Loop While R1 = R2 OrElse R1 = R3 OrElse R1 = R4 OrElse R2 = R3 OrElse R2 = R4 OrElse R3 = R4 'ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!
        R5 = (R2 - R1) ^ 2 + (R4 - R3) ^ 2
        ' R5 is the squared distance between (R1,R3) and (R2,R4); the others add instead of
        ' subtract, or pair the wrong coordinates. With 2, 5, 3, 9 the values are R5 = 9 + 36 =
        ' 45, R6 = 49 + 144 = 193, R7 = 1 + 16 = 17 and R8 = 49 + 4 = 53.
        R6 = (R2 + R1) ^ 2 + (R4 + R3) ^ 2
        R7 = (R3 - R1) ^ 2 + (R4 - R2) ^ 2
        R8 = (R4 - R1) ^ 2 + (R3 - R2) ^ 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)
        U8 = String.Format(R8)

        'QUESTION!:
        QuestionArray(18) = "What is the length of the line joining (" + U1 + "," + U3 + ") to (" + U2 + "," + U4 + ")"

        'CORRECT ANSWER!:
        AnswerArray(18) = "√" + U5

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(18, 1) = "√" + U6
        WrongAnswer(18, 2) = "√" + U7
        WrongAnswer(18, 3) = "√" + U8


        'QUESTION 19:

        'QUESTION!:
        QuestionArray(19) = "What is the formula for solving a quadratic equation ?"

        'CORRECT ANSWER!:
        AnswerArray(19) = "( -b +- √( b^2 - 4ac ) ) / ( 2a ))"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(19, 1) = "( -b +- √( b^2 - 4ac ) / ( 2a ))"
        WrongAnswer(19, 2) = "( -b +- √b^2 - 4ac ) / ( 2a ))"
        WrongAnswer(19, 3) = "-b +- √( b^2 - 4ac ) / ( 2a ))"


        'QUESTION 20:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 20: a (R1) is 2 to 5, and b (R2) and c (R3) are each -5 to 4.
            R1 = Int((4) * Rnd()) + 2
            R2 = Int((10) * Rnd()) - 5
            R3 = Int((10) * Rnd()) - 5
            ' R4 is the true discriminant b^2 - 4ac; R5, R6 and R7 are distractors that swap
            ' coefficients or drop the factor 4.
            R4 = (R2 ^ 2) - (4 * R1 * R3)
            R5 = (R1 ^ 2) - (4 * R2 * R3)
            R6 = (R2 ^ 2) - (R1 * R3)
            ' The loop re-draws when the discriminant is negative, when b is -1, 0 or 1, when c is
            ' 0, when any two coefficients are equal, or when any two of R4 to R7 coincide. This
            ' leaves four distinct choices.
            R7 = (R3 ^ 2) - (4 * R1 * R2)

        Loop While R4 < 0 OrElse R2 = 0 OrElse R2 = 1 OrElse R2 = -1 OrElse R3 = 0 OrElse
        R1 = R2 OrElse R1 = R3 OrElse R2 = R3 OrElse R4 = R5 OrElse R4 = R6 OrElse R4 = R7 OrElse R5 = R6 OrElse R5 = R7 OrElse R6 = R7
        'ENSURE UNIQUE VALUES FOR NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        If R2 > 0 And R3 > 0 Then
            ' Each branch writes the operator only for a positive coefficient; a negative one
            ' supplies its own minus sign from its text. The loop excludes zero for b and c, so
            ' exactly one branch runs. For example, a=2, b=-3 and c=1 takes the third branch and
            ' shows "2x^2 -3x + 1", with answer 1 and distractors 16, 7 and 25.
            QuestionArray(20) = "What is the discriminant of " + U1 + "x^2 + " + U2 + "x + " + U3 + " ?"
        ElseIf R2 > 0 And R3 < 0 Then
            QuestionArray(20) = "What is the discriminant of " + U1 + "x^2 + " + U2 + "x " + U3 + " ?"
        ElseIf R2 < 0 And R3 > 0 Then
            QuestionArray(20) = "What is the discriminant of " + U1 + "x^2 " + U2 + "x + " + U3 + " ?"
        ElseIf R2 < 0 And R3 < 0 Then
            QuestionArray(20) = "What is the discriminant of " + U1 + "x^2 " + U2 + "x " + U3 + " ?"
        End If

        'CORRECT ANSWER!:
        AnswerArray(20) = U4

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(20, 1) = U5
        WrongAnswer(20, 2) = U6
        WrongAnswer(20, 3) = U7


        'QUESTION 21:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 21: R1 is even, from 4 to 12, so R3 = R1 / 2 is an exact half. R2 is 2 to
            ' 9.
            R1 = 2 * (Int((5) * Rnd()) + 2)
            R2 = Int((8) * Rnd()) + 2
            R3 = R1 / 2
            ' R4 = R2 - R3^2 is the constant left after completing the square. The loop rejects 0
            ' so the sign branch below always has a nonzero term to print.
            R4 = R2 - (R3 ^ 2)
            R5 = R2 + (R3 ^ 2)
            R6 = (R1 ^ 2) - R2
            R7 = (R1 ^ 2) + R2

        Loop While R4 = 0      'ENSURE CONSTANT DISCRIMINANT IS NOT 0!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)

        ' For a negative constant the sign is flipped and printed after a minus, giving "- 4"
        ' rather than "+ -4". For example, R1=6 and R2=5 give R3=3 and R4=-4, so the answer is "(x
        ' + 3)^2 - 4" and the distractors are "(x + 3)^2 - 14", "(x + 6)^2 - 31" and "(x + 6)^2 -
        ' 41".
        If R4 < 0 Then

            R4 = -R4

            U4 = String.Format(R4)
            U5 = String.Format(R5)
            U6 = String.Format(R6)
            U7 = String.Format(R7)

            'QUESTION!:
            QuestionArray(21) = "Complete the square for x^2 + " + U1 + "x + " + U2


            'CORRECT ANSWER!:
            AnswerArray(21) = "(x + " + U3 + ")^2 - " + U4

            'POSSIBLE WRONG ANSWER CHOICES!:
            WrongAnswer(21, 1) = "(x + " + U3 + ")^2 - " + U5
            WrongAnswer(21, 2) = "(x + " + U1 + ")^2 - " + U6
            WrongAnswer(21, 3) = "(x + " + U1 + ")^2 - " + U7
        Else

            ' For a positive constant R4 prints as is after a plus; R5 to R7 are built the same
            ' way in both branches.
            U4 = String.Format(R4)
            U5 = String.Format(R5)
            U6 = String.Format(R6)
            U7 = String.Format(R7)

            'QUESTION!:
            QuestionArray(21) = "Complete the square for x^2 + " + U1 + "x + " + U2

            'CORRECT ANSWER!:
            AnswerArray(21) = "(x + " + U3 + ")^2 + " + U4

            'POSSIBLE WRONG ANSWER CHOICES!:
            WrongAnswer(21, 1) = "(x + " + U3 + ")^2 + " + U5
            WrongAnswer(21, 2) = "(x + " + U1 + ")^2 + " + U6
            WrongAnswer(21, 3) = "(x + " + U1 + ")^2 + " + U7
        End If


        'QUESTION 22:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 22: R1 is 2, 4, 6 or 8 and R2 is 2 to 4. An even R1 makes R1^2 divisible by
            ' 4, so the minimum value is a whole number.
            R1 = 2 * Int((4) * Rnd()) + 2
            R2 = Int((3) * Rnd()) + 2
            R3 = R2 / 2
            ' R4 = R2 - (R1/2)^2 is the minimum of x^2 + R1x + R2. With R1=4 and R2=3: R4 = -1, R5
            ' = 1, R6 = 3 - 16 = -13 and R7 = (12 + 16) / 4 = 7.
            R4 = ((4 * R2) - (R1 ^ 2)) / 4
            R5 = -R4
            R6 = R2 - (R1 ^ 2)
            R7 = ((4 * R2) + (R1 ^ 2)) / 4

        Loop While R4 = 0     'ENSURE CONSTANT DISCRIMINANT IS NOT 0!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(22) = "What is the minimum value of x^2 + " + U1 + "x + " + U2

        'CORRECT ANSWER!:
        AnswerArray(22) = U4

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(22, 1) = U5
        WrongAnswer(22, 2) = U6
        WrongAnswer(22, 3) = U7


        'QUESTION 23

        'GENERATE RANDOMNESS!:
        Do
            ' Question 23 reuses question 22's ranges, and the minimum point is (R8, R4) with R8 =
            ' -R1/2.
            R1 = 2 * Int((4) * Rnd()) + 2
            R2 = Int((3) * Rnd()) + 2
            R3 = R2 / 2
            R4 = ((4 * R2) - (R1 ^ 2)) / 4
            R5 = -R4
            R7 = ((4 * R2) + (R1 ^ 2)) / 4
            R8 = -R1 / 2
            R9 = R1 / 2
            ' R6 is the function's value at the wrong-sign x = R9. With R1=4 and R2=3 the answer
            ' is "(-2,-1)" and the distractors are "(-2,15)", "(2,15)" and "(2,-1)".
            R6 = R9 ^ 2 + R1 * R9 + R2

        Loop While R4 = 0      'ENSURE CONSTANT DISCRIMINANT IS NOT 0!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)
        U8 = String.Format(R8)
        U9 = String.Format(R9)

        'QUESTION!:
        QuestionArray(23) = "At what point is the graph of y = x^2 + " + U1 + "x + " + U2 + " a minimum ?"

        'CORRECT ANSWER!:
        AnswerArray(23) = "(" + U8 + "," + U4 + ")"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(23, 1) = "(" + U8 + "," + U6 + ")"
        WrongAnswer(23, 2) = "(" + U9 + "," + U6 + ")"
        WrongAnswer(23, 3) = "(" + U9 + "," + U4 + ")"


        'QUESTION 24:

        'QUESTION!:
        QuestionArray(24) = "How many roots are there of a quadratic equation if the discriminant is positive?"

        'CORRECT ANSWER!:
        AnswerArray(24) = "2"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(24, 1) = "0"
        ' Questions 24 to 26 share the same four options, 0, 1, 2 and Infinite, each taking a
        ' different one as correct.
        WrongAnswer(24, 2) = "Infinite"
        WrongAnswer(24, 3) = "1"


        'QUESTION 25:

        'QUESTION!:
        QuestionArray(25) = "How many roots are there of a quadratic equation if the discriminant is negative?"

        'CORRECT ANSWER!:
        AnswerArray(25) = "0"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(25, 1) = "1"
        WrongAnswer(25, 2) = "2"
        WrongAnswer(25, 3) = "Infinite"


        'QUESTION 26:

        'QUESTION!:
        QuestionArray(26) = "How many roots are there of a quadratic equation if the discriminant is zero?"

        'CORRECT ANSWER!:
        AnswerArray(26) = "1"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(26, 1) = "0"
        WrongAnswer(26, 2) = "Infinite"
        WrongAnswer(26, 3) = "2"

        'QUESTION 27:

        'GENERATE RANDOMNESS!:
        R1 = Int((8) * Rnd()) + 2
        ' Question 27: R1 is 2 to 9 and R2 = R1^2, so x^2 - R2 factors with roots ±R1. The
        ' distractors wrongly use ±R2 as the bounds.
        R2 = R1 ^ 2
        R3 = -R1
        R4 = -R2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)

        ' The coin flip chooses "< 0", whose answer is the interval between the roots, or "> 0",
        ' whose answer is the two outer regions; each branch offers the other form as a
        ' distractor.
        If Rnd() < 0.5 Then

            'QUESTION!:
            QuestionArray(27) = "Solve the inequality x^2 – " + U2 + " < 0"

            'CORRECT ANSWER!:
            AnswerArray(27) = U3 + " < x < " + U1
            'POSSIBLE WRONG ANSWER CHOICES!:
            WrongAnswer(27, 1) = "x < " + U3 + " or x > " + U1
            WrongAnswer(27, 2) = U4 + " < x < " + U2
            WrongAnswer(27, 3) = "x < " + U4 + " or x > " + U2

        Else

            'QUESTION!:
            QuestionArray(27) = "Solve the inequality x^2 – " + U2 + " > 0"
            'CORRECT ANSWER!:
            AnswerArray(27) = "x < " + U3 + " or x > " + U1
            'POSSIBLE WRONG ANSWER CHOICES!:
            WrongAnswer(27, 1) = U3 + " < x < " + U1
            WrongAnswer(27, 2) = U4 + " < x < " + U2
            WrongAnswer(27, 3) = "x < " + U4 + " or x > " + U2

        End If


        'QUESTION 28:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 28: the centre (R1,R2) and radius R3 are each 2 to 9, and R4 is the radius
            ' squared. R1 ≠ R2 makes the swapped-centre distractors differ from the answer. With
            ' (2,5) and radius 3 the answer is "(x - 2)^2 + (y - 5)^2 = 9".
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = Int((8) * Rnd()) + 2
            R4 = R3 ^ 2

        Loop While R1 = R2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)

        'QUESTION!:
        QuestionArray(28) = "What is the formula for the equation of a circle with centre (" + U1 + "," + U2 + ") and radius " + U3 + "?"

        'CORRECT ANSWER!:
        AnswerArray(28) = "(x - " + U1 + ")^2 + (y - " + U2 + ")^2 = " + U4

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(28, 1) = "(x - " + U2 + ")^2 + (y - " + U1 + ")^2 = " + U4
        WrongAnswer(28, 2) = "(x - " + U2 + ")^2 + (y - " + U1 + ")^2 = " + U3
        WrongAnswer(28, 3) = "(x - " + U1 + ")^2 + (y - " + U2 + ")^2 = " + U3


        'QUESTION 29:

        'QUESTION!:
        QuestionArray(29) = "In a velocity/time graph, how do you calculate the acceleration?"

        'CORRECT ANSWER!:
        AnswerArray(29) = "Gradient of the graph"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(29, 1) = "Area under the graph"
        WrongAnswer(29, 2) = "x-intercept"
        WrongAnswer(29, 3) = "y-intercept"


        'QUESTION 30:

        'QUESTION!:
        QuestionArray(30) = "In a velocity/time graph, how do you calculate the distance?"

        'CORRECT ANSWER!:
        AnswerArray(30) = "Area under the graph"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(30, 1) = "Gradient of the graph"
        WrongAnswer(30, 2) = "x-intercept"
        WrongAnswer(30, 3) = "y-intercept"


        'QUESTION 31:

        'QUESTION!:
        QuestionArray(31) = "suvat: s ="

        'CORRECT ANSWER!:
        AnswerArray(31) = "v t - 0.5 a t^2"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(31, 1) = "v t + 0.5 t^2"
        ' Questions 31 to 33 show the same prompt "suvat: s =" with different correct answers, so
        ' a learner can see that prompt up to three times with different expected choices.
        WrongAnswer(31, 2) = "u t - 0.5 t^2"
        WrongAnswer(31, 3) = "(u + v) t"


        'QUESTION 32:

        'QUESTION!:
        QuestionArray(32) = "suvat: s ="

        'CORRECT ANSWER!:
        AnswerArray(32) = "u t + 0.5 a t^2"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(32, 1) = "u t - 0.5 a t^2"
        WrongAnswer(32, 2) = "v t + 0.5 t^2 "
        WrongAnswer(32, 3) = "u + a t"


        'QUESTION 33:

        'QUESTION!:
        QuestionArray(33) = "suvat: s ="

        'CORRECT ANSWER!:
        AnswerArray(33) = " 0.5(u + v)t"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(33, 1) = "u + a t"
        WrongAnswer(33, 2) = "u t - 0.5 a t^2"
        WrongAnswer(33, 3) = "v t + 0.5 t^2"


        'QUESTION 34:

        'QUESTION!:
        QuestionArray(34) = "suvat: v ="

        'CORRECT ANSWER!:
        AnswerArray(34) = "u + at"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(34, 1) = "u - at"
        WrongAnswer(34, 2) = "t(u + v)/2"
        WrongAnswer(34, 3) = "u^2 + 2as"


        'QUESTION 35:

        'QUESTION!:
        QuestionArray(35) = "suvat v^2 ="

        'CORRECT ANSWER!:
        AnswerArray(35) = "u^2 + 2as"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(35, 1) = "u^2 - 2as"
        WrongAnswer(35, 2) = "u - at"
        WrongAnswer(35, 3) = "u + at"


        'QUESTION 36:

        'QUESTION!:
        QuestionArray(36) = "What is Newton’s second Law?"

        'CORRECT ANSWER!:
        AnswerArray(36) = "F = ma"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(36, 1) = "M = fa"
        WrongAnswer(36, 2) = "A = mf"
        WrongAnswer(36, 3) = "M = aths"


        'QUESTION 37:

        'GENERATE RANDOMNESS!:
        R1 = Int((8) * Rnd()) + 2
        ' Question 37: R1 is 2 to 9 and R2 is 3 to 10. R3 and R4 are the exponent minus and plus
        ' one, R5 is the true coefficient R1*R2 and R6 a wrong one R1*R3.
        R2 = Int((8) * Rnd()) + 3
        R3 = R2 - 1
        R4 = R2 + 1
        R5 = R1 * R2
        R6 = R1 * R3


        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(37) = "If y= " + U1 + "x^" + U2 + ", what is dy/dx?"

        'CORRECT ANSWER!:
        AnswerArray(37) = U5 + "x^" + U3

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(37, 1) = U5 + "x^" + U4
        WrongAnswer(37, 2) = U6 + "x^" + U3
        ' With R1=4 and R2=5 the answer is "20x^4" and the distractors are "20x^6", "16x^4" and
        ' "4x^4".
        WrongAnswer(37, 3) = U1 + "x^" + U3

        'QUESTION 38:

        'QUESTION!:
        QuestionArray(38) = "For an increasing function, what is dy/dx ?"

        'CORRECT ANSWER!:
        AnswerArray(38) = "Positive"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(38, 1) = "Negative"
        WrongAnswer(38, 2) = "Zero"
        WrongAnswer(38, 3) = "Infinite"


        'QUESTION 39:

        'QUESTION!:
        QuestionArray(39) = "For a decreasing function, what is dy/dx ?"

        'CORRECT ANSWER!:
        AnswerArray(39) = "Negative"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(39, 1) = "Positive"
        WrongAnswer(39, 2) = "Zero"
        WrongAnswer(39, 3) = "Infinite"


        'QUESTION 40:

        'QUESTION!:
        QuestionArray(40) = "What is the value of  dy/dx at a turning point?"

        'CORRECT ANSWER!:
        AnswerArray(40) = "0"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(40, 1) = "1"
        WrongAnswer(40, 2) = "-1"
        WrongAnswer(40, 3) = "Infinite"


        'QUESTION 41:

        'QUESTION!:
        QuestionArray(41) = "What do you know about (d^2 y)/dx^2  at a maximum?"

        'CORRECT ANSWER!:
        AnswerArray(41) = "Negative"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(41, 1) = "Positive"
        WrongAnswer(41, 2) = "Zero"
        WrongAnswer(41, 3) = "Infinite"


        'QUESTION 42:

        'QUESTION!:
        QuestionArray(42) = "What do you know about (d^2 y)/dx^2  at a minimum?"

        'CORRECT ANSWER!:
        AnswerArray(42) = "Positive"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(42, 1) = "Negative"
        WrongAnswer(42, 2) = "Zero"
        WrongAnswer(42, 3) = "Infinite"


        'QUESTION 43:

        'QUESTION!:
        QuestionArray(43) = "How many radians in one full turn?"

        'CORRECT ANSWER!:
        AnswerArray(43) = "2 Pi"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(43, 1) = "Pi"
        WrongAnswer(43, 2) = "1.57"
        WrongAnswer(43, 3) = "0.5 Pi"


        'QUESTION 44:

        'QUESTION!:
        QuestionArray(44) = "What is the formula for the arc length of a circle, radius r, angle t?"

        'CORRECT ANSWER!:
        AnswerArray(44) = "r t"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(44, 1) = "0.5 r t"
        WrongAnswer(44, 2) = "0.5 r t^2"
        WrongAnswer(44, 3) = "2 pi r"


        'QUESTION 45:

        'QUESTION!:
        QuestionArray(45) = "What is the formula for the area of a sector, radius r, angle t?"

        'CORRECT ANSWER!:
        AnswerArray(45) = " 0.5 r^2 t"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(45, 1) = "r t"
        WrongAnswer(45, 2) = "0.5 r t"
        WrongAnswer(45, 3) = "Pi r^2"


        'QUESTION 46:

        'QUESTION!:
        QuestionArray(46) = "What is the formula for the area of a segment, radius r, angle t?"

        'CORRECT ANSWER!:
        AnswerArray(46) = "0.5 r^2 (t - sin (t))"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(46, 1) = "0.5 r^2 (t + sin (t))"
        WrongAnswer(46, 2) = "r^2 (t - sin (t))"
        WrongAnswer(46, 3) = "0.5 r (t - sin (t))"


        'QUESTION 47:

        'QUESTION!:
        QuestionArray(47) = "What is Impulse?"

        'CORRECT ANSWER!:
        AnswerArray(47) = "Force x time"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(47, 1) = "Force x Momentum"
        WrongAnswer(47, 2) = "Force x Distance"
        WrongAnswer(47, 3) = "Mass x Acceleration"


        'QUESTION 48:

        'QUESTION!:
        QuestionArray(48) = "What is Impulse"

        'CORRECT ANSWER!:
        AnswerArray(48) = "mv - mu"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(48, 1) = "mv + mu"
        ' Question 48 repeats the topic of 47 with a momentum-change answer; the two are separate
        ' indices and can both be drawn.
        WrongAnswer(48, 2) = "F/t"
        WrongAnswer(48, 3) = "Fd"


        'QUESTION 49:

        'QUESTION!:
        QuestionArray(49) = "How do you calculate the moment of a force?"

        'CORRECT ANSWER!:
        AnswerArray(49) = "Force x Distance"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(49, 1) = "Mass x Acceleration"
        WrongAnswer(49, 2) = "Force x Time"
        WrongAnswer(49, 3) = "Mass x velocity"


        'QUESTION 50:

        'QUESTION!:
        QuestionArray(50) = "Simplify Sin" + ChrW(&H2061) + "x/Cos" + ChrW(&H2061) + "x "

        'CORRECT ANSWER!:
        AnswerArray(50) = "Tan x"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(50, 1) = "1"
        WrongAnswer(50, 2) = "0"
        WrongAnswer(50, 3) = "-1"


        'QUESTION 51:

        'QUESTION!:
        QuestionArray(51) = "Simplify(sinx)^2 + (cosx)^2"

        'CORRECT ANSWER!:
        AnswerArray(51) = "1"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(51, 1) = "0"
        WrongAnswer(51, 2) = "Tan x"
        WrongAnswer(51, 3) = "-1"


        'QUESTION 52:

        'QUESTION!:
        QuestionArray(52) = "What is Momentum ?"

        'CORRECT ANSWER!:
        AnswerArray(52) = "Mass x Velocity"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(52, 1) = "Force x Distance"
        WrongAnswer(52, 2) = "Mass x Acceleration"
        WrongAnswer(52, 3) = "Force x Time"


        'QUESTION 53:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 53: R1 is 2 to 9, R2 is 2 to 21 and R3 their product. The loop rejects R2
            ' equal to R1 times 1 to 5.
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((20) * Rnd()) + 2
            R3 = R1 * R2
            R4 = Int((3) * Rnd()) + 2

        Loop While R1 = R2 OrElse 2 * R1 = R2 OrElse 3 * R1 = R2 OrElse 4 * R1 = R2 OrElse 5 * R1 = R2


        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(53) = "Solve the equation " + U1 + "^x = " + U2

        'CORRECT ANSWER!:
        AnswerArray(53) = "log (" + U1 + ") " + U2

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(53, 1) = "log (" + U2 + ") " + U1
        ' With R1=3 and R2=7 the question is "Solve the equation 3^x = 7", the answer is "log (3)
        ' 7" and the distractors are "log (7) 3", "log (3) 21" and "log (7) 21".
        WrongAnswer(53, 2) = "log (" + U1 + ") " + U3
        WrongAnswer(53, 3) = "log (" + U2 + ") " + U3


        'QUESTION 54:

        'GENERATE RANDOMNESS!:
        Do
            ' Question 54: R1 and R2 are 2 to 9, and R3 and R4 are their product and sum. The loop
            ' requires all four to be distinct, which also excludes 2 and 2, where product and sum
            ' are both 4.
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = R1 * R2
            R4 = R1 + R2

        Loop While R1 = R2 OrElse R1 = R3 OrElse R1 = R4 OrElse R2 = R3 OrElse R2 = R4 OrElse R3 = R4 'ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(54) = "log (a) " + U1 + " + log (a) " + U2 + " ="

        'CORRECT ANSWER!:
        AnswerArray(54) = "log (a) " + U3

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(54, 1) = "log (a) " + U4
        ' With 3 and 5 the answer is "log (a) 15" and the first distractor is "log (a) 8", the sum
        ' instead of the product.
        WrongAnswer(54, 2) = "log (a) " + U2
        WrongAnswer(54, 3) = "log (a) " + U1


        'QUESTION 55:

        'GENERATE RANDOMNESS!:
        Do
            R1 = Int((8) * Rnd()) + 2
            R2 = Int((8) * Rnd()) + 2
            R3 = R1 * R2
            ' Question 55 shows log R3 - log R2 with R3 = R1*R2, so the answer is log R1; R4 = R3
            ' - R2 is the subtraction distractor. For example, 3 and 5 give R3 = 15 and R4 = 10.
            R4 = R3 - R2

        Loop While R1 = R2 OrElse R1 = R3 OrElse R1 = R4 OrElse R2 = R3 OrElse R2 = R4 OrElse R3 = R4 'ENSURE UNIQUE VALUES FOR
        'NEW QUESTION AND ANSWER CHOICES!

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(55) = "log (a) " + U3 + " − log (a) " + U2 + " ="

        'CORRECT ANSWER!:
        AnswerArray(55) = "log (a) " + U1

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(55, 1) = "log (a) " + U4
        WrongAnswer(55, 2) = "log (a) " + U2
        WrongAnswer(55, 3) = "log (a) " + U3


        'QUESTION 56:

        'GENERATE RANDOMNESS!:
        R1 = Int((2) * Rnd()) + 2
        R2 = Int((3) * Rnd()) + 2
        R3 = Int((3) * Rnd()) + 2
        R4 = Int((3) * Rnd()) + 2

        'CONVERT EVERYTHING TO STRING!:
        U1 = String.Format(R1)
        U2 = String.Format(R2)
        U3 = String.Format(R3)
        U4 = String.Format(R4)
        U5 = String.Format(R5)
        U6 = String.Format(R6)
        U7 = String.Format(R7)

        'QUESTION!:
        QuestionArray(56) = "log(a) x^k = "

        'CORRECT ANSWER!:
        AnswerArray(56) = "k log (a) x"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(56, 1) = "log(a) (kx) "
        WrongAnswer(56, 2) = "k"
        WrongAnswer(56, 3) = "1"


        'QUESTION 57:

        'QUESTION!:
        QuestionArray(57) = "log(a) 1/x ="

        'CORRECT ANSWER!:
        AnswerArray(57) = "-log (a) x"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(57, 1) = "log(a) (-x)"
        WrongAnswer(57, 2) = "1/(log(a) x)"
        WrongAnswer(57, 3) = "1"


        'QUESTION 58:

        'QUESTION!:
        QuestionArray(58) = "log(a) a "

        'CORRECT ANSWER!:
        AnswerArray(58) = "1"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(58, 1) = "a"
        WrongAnswer(58, 2) = "0"
        WrongAnswer(58, 3) = "a^2"


        'QUESTION 59:

        'QUESTION!:
        QuestionArray(59) = "If (x – a) is a factor of f(x), what is f(a)?"

        'CORRECT ANSWER!:
        AnswerArray(59) = "0"

        'POSSIBLE WRONG ANSWER CHOICES!:
        WrongAnswer(59, 1) = "a"
        WrongAnswer(59, 2) = "1"
        WrongAnswer(59, 3) = "-a"


        'GENERATE A RANDOM QUESTION!:
L8:
        ' M is 1 to 59. L8 keeps drawing until it finds a question still marked "n", so this loop
        ' ends only while at least one question is unused. It relies on the answer handlers
        ' disabling this button once lblCount reaches "59".
        M = Int((59) * Rnd()) + 1

        'AVOIDING REPEATED QUESTIOS!:
        If QuestionSet(M) = "y" Then           'FOR EACH QUESTIOM, CHECK IF QUESTION HAS BEEN USED
            GoTo L8                            'IF USED, CHOOSE A NEW QUESTION
        End If

        ' Marks the question as used before it is shown, so later clicks in the same session skip
        ' it; the rebuild above rewrites the texts but never resets these marks.
        QuestionSet(M) = "y"                   'IF THE QUESTIOM HAS NOT BEEN USED, ASSIGN A "y" TO INDICATE THAT IT HAS BEEN USED

        'QUESTION COUNTER!:
        If lblCount.Text <> "59" Then          'ADD 1 TO QUESTION NUMBER
            ' The label text is converted to a number, incremented and formatted back to text. The
            ' count stops at 59, the value the answer handlers test for the end of the test.
            lblCount.Text = Format(lblCount.Text + 1, "")
        End If

        'RESET ANSWER CHOICES!"
        txtAnswerChoice1.Text = ""
        txtAnswerChoice2.Text = ""
        txtAnswerChoice3.Text = ""
        txtAnswerChoice4.Text = ""

        'DISPLAY THE QUESTION!:
        lblQuestion.Text = QuestionArray(M)

        'DETERMINE WHERE TO PLACE THE CORRECT ANSWER!:
        P = Int((4) * Rnd()) + 1
        ' txtTester carries the correct box number to the four answer handlers; it is the only
        ' link between this method and their checking, so it must be written before any answer can
        ' be clicked.
        txtTester.Text = Format(P, "")

        'GENERATE ANSWER CHOICES!:
        If P = 1 Then
            ' Each P branch fills all four boxes: the correct answer goes in box P and the three
            ' distractors in the remaining boxes.
            txtAnswerChoice1.Text = AnswerArray(M)
            txtAnswerChoice2.Text = WrongAnswer(M, 1)
            txtAnswerChoice3.Text = WrongAnswer(M, 2)
            txtAnswerChoice4.Text = WrongAnswer(M, 3)
        End If

        If P = 2 Then
            txtAnswerChoice2.Text = AnswerArray(M)
            txtAnswerChoice1.Text = WrongAnswer(M, 1)
            txtAnswerChoice3.Text = WrongAnswer(M, 2)
            txtAnswerChoice4.Text = WrongAnswer(M, 3)
        End If

        If P = 3 Then
            ' For P = 3, box 3 gets the answer and boxes 2, 1 and 4 get distractors 1, 2 and 3 in
            ' that order. P = 4 likewise moves distractor 3 into box 1.
            txtAnswerChoice3.Text = AnswerArray(M)
            txtAnswerChoice2.Text = WrongAnswer(M, 1)
            txtAnswerChoice1.Text = WrongAnswer(M, 2)
            txtAnswerChoice4.Text = WrongAnswer(M, 3)
        End If

        If P = 4 Then
            txtAnswerChoice4.Text = AnswerArray(M)
            txtAnswerChoice2.Text = WrongAnswer(M, 1)
            txtAnswerChoice3.Text = WrongAnswer(M, 2)
            txtAnswerChoice1.Text = WrongAnswer(M, 3)
        End If

        ' Every P branch above writes box 1, so this replacement only applies when the text
        ' written there was itself empty.
        If txtAnswerChoice1.Text = "" Then      'ENSURE NO BOX IS LEFT EMPTY!
            txtAnswerChoice1.Text = WrongAnswer(M, 1)
        End If
        If txtAnswerChoice1.Text = "" Then      'ENSURE NO BOX IS LEFT EMPTY!
            txtAnswerChoice1.Text = WrongAnswer(M, 1)
        End If
        If txtAnswerChoice1.Text = "" Then      'ENSURE NO BOX IS LEFT EMPTY!
            txtAnswerChoice1.Text = WrongAnswer(M, 1)
        End If

        'REMOVE THE TICK OR CROSS FOR THE NEW QUESTION!
        pic1.Visible = False
        ' Hides all four marker pictures. The answer handlers then show the one at the correct
        ' box's position.
        pic2.Visible = False
        pic3.Visible = False
        pic4.Visible = False

    End Sub

    ''' <summary>
    ''' Asks for confirmation. Yes ends the program at once through End; No leaves the quiz as it
    ''' was.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If MsgBox("Do you really want to stop?", MsgBoxStyle.YesNo, "AS Revision") = MsgBoxResult.Yes Then
            End
        End If
    End Sub

    ''' <summary>
    ''' Randomize seeds Rnd from the system timer, so each run produces different questions and
    ''' orders.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'INITIALISE RANDOM GENERATOR!:
        Randomize()
        'INITIALISE LABELS!:
        For n = 1 To 59
            ' Marks questions 1 to 59 unused. Index 0 is never drawn because M starts at 1.
            QuestionSet(n) = "n"
        Next
        lblRightOrWrong.Text = ""
        lblQuestion.Text = ""

        lblYourAnswerIs.Text = ""

    End Sub
    ''' <summary>
    ''' Box 1's answer handler. It scores the click against txtTester, locks all four boxes so only
    ''' one answer counts, and re-enables the next-question button. It shows the marker at the
    ''' correct box whatever was clicked, and ends the test once 59 questions have been counted.
    ''' </summary>
    Private Sub txtAnswerChoice1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswerChoice1.Click

        'CHECK IF CORRECT ANSWER!:
        If txtTester.Text = 1 Then
            lblRightOrWrong.Text = "Correct"
            ' A correct answer adds 50 points. Score and counters are held only as label text and
            ' are converted to numbers for the addition, so they rely on those labels starting
            ' with numeric text.
            lblScore.Text = lblScore.Text + 50
            lblCorrect.Text = lblCorrect.Text + 1
        Else
            lblRightOrWrong.Text = "Wrong"
            lblWrong.Text = lblWrong.Text + 1
        End If

        'DISABLE ANSWER CHOICES!:
        txtAnswerChoice1.Enabled = False
        txtAnswerChoice2.Enabled = False
        txtAnswerChoice3.Enabled = False
        txtAnswerChoice4.Enabled = False

        'ENABLE NEW QUESTION!:
        btngenerateNextQuestion.Enabled = True

        lblYourAnswerIs.Text = "Your Answer Is..."

        ' The marker shown depends on txtTester, not on which box was clicked, so the learner
        ' always sees where the right answer was.
        If txtTester.Text = 1 Then
            pic1.Visible = True
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 2 Then
            pic1.Visible = False
            pic2.Visible = True
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 3 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = True
            pic4.Visible = False
        End If

        If txtTester.Text = 4 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = True
        End If

        'END OF TEST CONDITION!:
        If lblCount.Text = "59" Then
            ' After the 59th question is answered, the button is disabled with a final caption and
            ' the timer stops, freezing the score; this prevents the selection loop from running
            ' with no unused questions left.
            btngenerateNextQuestion.Text = "No More Questions"
            btngenerateNextQuestion.Enabled = False
            Timer1.Enabled = False
            lblStop.Text = "Final Score"
        End If
    End Sub

    ''' <summary>
    ''' Box 2's answer handler works like box 1's, except that box 2 is correct only when txtTester
    ''' holds 2.
    ''' </summary>
    Private Sub txtAnswerChoice2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswerChoice2.Click

        'CHECK IF CORRECT ANSWER!:
        If txtTester.Text = 2 Then
            lblRightOrWrong.Text = "Correct"
            lblScore.Text = lblScore.Text + 50
            lblCorrect.Text = lblCorrect.Text + 1
        Else
            lblRightOrWrong.Text = "Wrong"
            lblWrong.Text = lblWrong.Text + 1
        End If

        'DISABLE ANSWER CHOICES!:
        txtAnswerChoice1.Enabled = False
        txtAnswerChoice2.Enabled = False
        txtAnswerChoice3.Enabled = False
        txtAnswerChoice4.Enabled = False

        'ENABLE NEW QUESTION!:
        btngenerateNextQuestion.Enabled = True

        lblYourAnswerIs.Text = "Your Answer Is..."

        If txtTester.Text = 1 Then
            pic1.Visible = True
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 2 Then
            pic1.Visible = False
            pic2.Visible = True
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 3 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = True
            pic4.Visible = False
        End If

        If txtTester.Text = 4 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = True
        End If

        'END OF TEST CONDITION!:
        If lblCount.Text = "59" Then
            btngenerateNextQuestion.Text = "No More Questions"
            btngenerateNextQuestion.Enabled = False
            Timer1.Enabled = False
            lblStop.Text = "Final Score"
        End If
    End Sub

    ''' <summary>
    ''' Box 3's answer handler works like box 1's, except that box 3 is correct only when txtTester
    ''' holds 3.
    ''' </summary>
    Private Sub txtAnswerChoice3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswerChoice3.Click

        'CHECK IF CORRECT ANSWER!:
        If txtTester.Text = 3 Then
            lblRightOrWrong.Text = "Correct"
            lblScore.Text = lblScore.Text + 50
            lblCorrect.Text = lblCorrect.Text + 1
        Else
            lblRightOrWrong.Text = "Wrong"
            lblWrong.Text = lblWrong.Text + 1
        End If

        'DISABLE ANSWER CHOICES!:
        txtAnswerChoice1.Enabled = False
        txtAnswerChoice2.Enabled = False
        txtAnswerChoice3.Enabled = False
        txtAnswerChoice4.Enabled = False

        'ENABLE NEW QUESTION!:
        btngenerateNextQuestion.Enabled = True

        lblYourAnswerIs.Text = "Your Answer Is..."

        If txtTester.Text = 1 Then
            pic1.Visible = True
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 2 Then
            pic1.Visible = False
            pic2.Visible = True
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 3 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = True
            pic4.Visible = False
        End If

        If txtTester.Text = 4 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = True
        End If

        'END OF TEST CONDITION!:
        If lblCount.Text = "59" Then
            btngenerateNextQuestion.Text = "No More Questions"
            btngenerateNextQuestion.Enabled = False
            Timer1.Enabled = False
            lblStop.Text = "Final Score"
        End If

    End Sub

    ''' <summary>
    ''' Box 4's answer handler works like box 1's, except that box 4 is correct only when txtTester
    ''' holds 4.
    ''' </summary>
    Private Sub txtAnswerChoice4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswerChoice4.Click

        'CHECK IF CORRECT ANSWER!:
        If txtTester.Text = 4 Then
            lblRightOrWrong.Text = "Correct"
            lblScore.Text = lblScore.Text + 50
            lblCorrect.Text = lblCorrect.Text + 1
        Else
            lblRightOrWrong.Text = "Wrong"
            lblWrong.Text = lblWrong.Text + 1
        End If

        'DISABLE ANSWER CHOICES!:
        txtAnswerChoice1.Enabled = False
        txtAnswerChoice2.Enabled = False
        txtAnswerChoice3.Enabled = False
        txtAnswerChoice4.Enabled = False

        'ENABLE NEW QUESTION!:
        btngenerateNextQuestion.Enabled = True

        lblYourAnswerIs.Text = "Your Answer Is..."

        If txtTester.Text = 1 Then
            pic1.Visible = True
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 2 Then
            pic1.Visible = False
            pic2.Visible = True
            pic3.Visible = False
            pic4.Visible = False
        End If

        If txtTester.Text = 3 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = True
            pic4.Visible = False
        End If

        If txtTester.Text = 4 Then
            pic1.Visible = False
            pic2.Visible = False
            pic3.Visible = False
            pic4.Visible = True
        End If

        'END OF TEST CONDITION!:
        If lblCount.Text = "59" Then
            btngenerateNextQuestion.Text = "No More Questions"
            btngenerateNextQuestion.Enabled = False
            Timer1.Enabled = False
            lblStop.Text = "Final Score"
        End If

    End Sub

    ''' <summary>
    ''' Runs on each timer tick from the first question request until the test ends. It adds one to
    ''' the elapsed-time label and takes one point off the score, so slower answering lowers the
    ''' final score.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblTimeGone.Text = lblTimeGone.Text + 1
        lblScore.Text = lblScore.Text - 1

        ' All ten rank labels are disabled first, so only the label for the current score band
        ' remains enabled after the checks below.
        lbl01.Enabled = False
        lbl02.Enabled = False
        lbl03.Enabled = False
        lbl04.Enabled = False
        lbl05.Enabled = False
        lbl06.Enabled = False
        lbl07.Enabled = False
        lbl08.Enabled = False
        lbl09.Enabled = False
        lbl10.Enabled = False

        ' Val reads the score label's leading number. The bands are half-open and do not overlap,
        ' so exactly one label is enabled; for example, a score of 1260 falls in 1250 to 1499 and
        ' enables lbl04.
        If Val(lblScore.Text) < 700 Then
            lbl01.Enabled = True
            lbl01.Text = "Rookie"
        End If

        If Val(lblScore.Text) >= 700 And Val(lblScore.Text) < 1000 Then
            lbl02.Enabled = True
            lbl02.Text = "Trainee"
        End If

        If Val(lblScore.Text) >= 1000 And Val(lblScore.Text) < 1250 Then
            lbl03.Enabled = True
            lbl03.Text = "Beginner"
        End If

        If Val(lblScore.Text) >= 1250 And Val(lblScore.Text) < 1500 Then
            lbl04.Enabled = True
            lbl04.Text = "Novice"
        End If

        If Val(lblScore.Text) >= 1500 And Val(lblScore.Text) < 1750 Then
            lbl05.Enabled = True
            lbl05.Text = "Learner"
        End If

        If Val(lblScore.Text) >= 1750 And Val(lblScore.Text) < 2000 Then
            lbl06.Enabled = True
            lbl06.Text = "Winner"
        End If

        If Val(lblScore.Text) >= 2000 And Val(lblScore.Text) < 2300 Then
            lbl07.Enabled = True
            lbl07.Text = "Hero"
        End If

        If Val(lblScore.Text) >= 2300 And Val(lblScore.Text) < 2600 Then
            lbl08.Enabled = True
            lbl08.Text = "Genius"
        End If

        If Val(lblScore.Text) >= 2600 And Val(lblScore.Text) < 2900 Then
            lbl09.Enabled = True
            lbl09.Text = "Champion"
        End If

        ' Scores of 2900 and above have no upper limit and always land on lbl10.
        If Val(lblScore.Text) >= 2900 Then
            lbl10.Enabled = True
            lbl10.Text = "Fenmenix"
        End If

    End Sub

End Class
End Namespace
