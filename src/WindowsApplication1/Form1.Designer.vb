Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btngenerateNextQuestion = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.txtAnswerChoice1 = New System.Windows.Forms.TextBox()
        Me.txtAnswerChoice2 = New System.Windows.Forms.TextBox()
        Me.txtAnswerChoice3 = New System.Windows.Forms.TextBox()
        Me.txtAnswerChoice4 = New System.Windows.Forms.TextBox()
        Me.txtTester = New System.Windows.Forms.TextBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblRightOrWrong = New System.Windows.Forms.Label()
        Me.pic1 = New System.Windows.Forms.PictureBox()
        Me.pic2 = New System.Windows.Forms.PictureBox()
        Me.pic3 = New System.Windows.Forms.PictureBox()
        Me.pic4 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblTimeGone = New System.Windows.Forms.Label()
        Me.lblScore = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStop = New System.Windows.Forms.Label()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.lblYourAnswerIs = New System.Windows.Forms.Label()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.lbl03 = New System.Windows.Forms.Label()
        Me.lbl04 = New System.Windows.Forms.Label()
        Me.lbl02 = New System.Windows.Forms.Label()
        Me.lbl05 = New System.Windows.Forms.Label()
        Me.lbl08 = New System.Windows.Forms.Label()
        Me.lbl06 = New System.Windows.Forms.Label()
        Me.lbl07 = New System.Windows.Forms.Label()
        Me.lbl09 = New System.Windows.Forms.Label()
        Me.lbl01 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCorrect = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblWrong = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btngenerateNextQuestion
        '
        Me.btngenerateNextQuestion.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btngenerateNextQuestion.Location = New System.Drawing.Point(12, 82)
        Me.btngenerateNextQuestion.Name = "btngenerateNextQuestion"
        Me.btngenerateNextQuestion.Size = New System.Drawing.Size(425, 63)
        Me.btngenerateNextQuestion.TabIndex = 2
        Me.btngenerateNextQuestion.Text = "First Question"
        Me.btngenerateNextQuestion.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStop.Location = New System.Drawing.Point(471, 82)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(107, 63)
        Me.btnStop.TabIndex = 5
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'txtAnswerChoice1
        '
        Me.txtAnswerChoice1.BackColor = System.Drawing.Color.Black
        Me.txtAnswerChoice1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAnswerChoice1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtAnswerChoice1.Enabled = False
        Me.txtAnswerChoice1.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnswerChoice1.ForeColor = System.Drawing.Color.Yellow
        Me.txtAnswerChoice1.Location = New System.Drawing.Point(12, 163)
        Me.txtAnswerChoice1.Multiline = True
        Me.txtAnswerChoice1.Name = "txtAnswerChoice1"
        Me.txtAnswerChoice1.Size = New System.Drawing.Size(425, 63)
        Me.txtAnswerChoice1.TabIndex = 8
        '
        'txtAnswerChoice2
        '
        Me.txtAnswerChoice2.BackColor = System.Drawing.Color.Black
        Me.txtAnswerChoice2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAnswerChoice2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtAnswerChoice2.Enabled = False
        Me.txtAnswerChoice2.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnswerChoice2.ForeColor = System.Drawing.Color.Yellow
        Me.txtAnswerChoice2.Location = New System.Drawing.Point(12, 246)
        Me.txtAnswerChoice2.Multiline = True
        Me.txtAnswerChoice2.Name = "txtAnswerChoice2"
        Me.txtAnswerChoice2.Size = New System.Drawing.Size(425, 63)
        Me.txtAnswerChoice2.TabIndex = 9
        '
        'txtAnswerChoice3
        '
        Me.txtAnswerChoice3.BackColor = System.Drawing.Color.Black
        Me.txtAnswerChoice3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAnswerChoice3.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtAnswerChoice3.Enabled = False
        Me.txtAnswerChoice3.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnswerChoice3.ForeColor = System.Drawing.Color.Yellow
        Me.txtAnswerChoice3.Location = New System.Drawing.Point(12, 331)
        Me.txtAnswerChoice3.Multiline = True
        Me.txtAnswerChoice3.Name = "txtAnswerChoice3"
        Me.txtAnswerChoice3.Size = New System.Drawing.Size(425, 63)
        Me.txtAnswerChoice3.TabIndex = 10
        '
        'txtAnswerChoice4
        '
        Me.txtAnswerChoice4.BackColor = System.Drawing.Color.Black
        Me.txtAnswerChoice4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAnswerChoice4.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtAnswerChoice4.Enabled = False
        Me.txtAnswerChoice4.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnswerChoice4.ForeColor = System.Drawing.Color.Yellow
        Me.txtAnswerChoice4.Location = New System.Drawing.Point(12, 416)
        Me.txtAnswerChoice4.Multiline = True
        Me.txtAnswerChoice4.Name = "txtAnswerChoice4"
        Me.txtAnswerChoice4.Size = New System.Drawing.Size(425, 63)
        Me.txtAnswerChoice4.TabIndex = 11
        '
        'txtTester
        '
        Me.txtTester.Location = New System.Drawing.Point(919, 12)
        Me.txtTester.Name = "txtTester"
        Me.txtTester.Size = New System.Drawing.Size(35, 20)
        Me.txtTester.TabIndex = 1
        Me.txtTester.Visible = False
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.BackColor = System.Drawing.Color.Black
        Me.lblCount.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCount.ForeColor = System.Drawing.Color.Yellow
        Me.lblCount.Location = New System.Drawing.Point(791, 224)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(25, 29)
        Me.lblCount.TabIndex = 12
        Me.lblCount.Text = "0"
        '
        'lblRightOrWrong
        '
        Me.lblRightOrWrong.AutoSize = True
        Me.lblRightOrWrong.BackColor = System.Drawing.Color.Black
        Me.lblRightOrWrong.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRightOrWrong.ForeColor = System.Drawing.Color.Yellow
        Me.lblRightOrWrong.Location = New System.Drawing.Point(791, 178)
        Me.lblRightOrWrong.Name = "lblRightOrWrong"
        Me.lblRightOrWrong.Size = New System.Drawing.Size(19, 29)
        Me.lblRightOrWrong.TabIndex = 13
        Me.lblRightOrWrong.Text = "."
        '
        'pic1
        '
        Me.pic1.Image = My.Resources.Resources.pointleft2
        Me.pic1.Location = New System.Drawing.Point(471, 163)
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(79, 63)
        Me.pic1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic1.TabIndex = 14
        Me.pic1.TabStop = False
        Me.pic1.Visible = False
        '
        'pic2
        '
        Me.pic2.Image = My.Resources.Resources.pointleft2
        Me.pic2.Location = New System.Drawing.Point(471, 246)
        Me.pic2.Name = "pic2"
        Me.pic2.Size = New System.Drawing.Size(79, 63)
        Me.pic2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic2.TabIndex = 15
        Me.pic2.TabStop = False
        Me.pic2.Visible = False
        '
        'pic3
        '
        Me.pic3.Image = My.Resources.Resources.pointleft2
        Me.pic3.Location = New System.Drawing.Point(471, 331)
        Me.pic3.Name = "pic3"
        Me.pic3.Size = New System.Drawing.Size(79, 63)
        Me.pic3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic3.TabIndex = 16
        Me.pic3.TabStop = False
        Me.pic3.Visible = False
        '
        'pic4
        '
        Me.pic4.Image = My.Resources.Resources.pointleft2
        Me.pic4.Location = New System.Drawing.Point(471, 416)
        Me.pic4.Name = "pic4"
        Me.pic4.Size = New System.Drawing.Size(79, 63)
        Me.pic4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic4.TabIndex = 17
        Me.pic4.TabStop = False
        Me.pic4.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'lblTimeGone
        '
        Me.lblTimeGone.AutoSize = True
        Me.lblTimeGone.BackColor = System.Drawing.Color.Black
        Me.lblTimeGone.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeGone.ForeColor = System.Drawing.Color.Yellow
        Me.lblTimeGone.Location = New System.Drawing.Point(791, 274)
        Me.lblTimeGone.Name = "lblTimeGone"
        Me.lblTimeGone.Size = New System.Drawing.Size(25, 29)
        Me.lblTimeGone.TabIndex = 18
        Me.lblTimeGone.Text = "0"
        '
        'lblScore
        '
        Me.lblScore.AutoSize = True
        Me.lblScore.BackColor = System.Drawing.Color.Black
        Me.lblScore.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScore.ForeColor = System.Drawing.Color.Yellow
        Me.lblScore.Location = New System.Drawing.Point(791, 329)
        Me.lblScore.Name = "lblScore"
        Me.lblScore.Size = New System.Drawing.Size(25, 29)
        Me.lblScore.TabIndex = 20
        Me.lblScore.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(584, 224)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 29)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Question Number"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(628, 274)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 29)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Time Elapsed"
        '
        'lblStop
        '
        Me.lblStop.AutoSize = True
        Me.lblStop.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStop.Location = New System.Drawing.Point(649, 329)
        Me.lblStop.Name = "lblStop"
        Me.lblStop.Size = New System.Drawing.Size(122, 29)
        Me.lblStop.TabIndex = 23
        Me.lblStop.Text = "           Score"
        '
        'lblQuestion
        '
        Me.lblQuestion.AutoSize = True
        Me.lblQuestion.BackColor = System.Drawing.Color.Black
        Me.lblQuestion.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuestion.ForeColor = System.Drawing.Color.Yellow
        Me.lblQuestion.Location = New System.Drawing.Point(12, 12)
        Me.lblQuestion.MinimumSize = New System.Drawing.Size(0, 50)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(25, 50)
        Me.lblQuestion.TabIndex = 24
        Me.lblQuestion.Text = "0"
        '
        'lblYourAnswerIs
        '
        Me.lblYourAnswerIs.AutoSize = True
        Me.lblYourAnswerIs.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYourAnswerIs.Location = New System.Drawing.Point(601, 178)
        Me.lblYourAnswerIs.Name = "lblYourAnswerIs"
        Me.lblYourAnswerIs.Size = New System.Drawing.Size(171, 29)
        Me.lblYourAnswerIs.TabIndex = 25
        Me.lblYourAnswerIs.Text = "Your answer is..."
        '
        'lbl10
        '
        Me.lbl10.AutoSize = True
        Me.lbl10.Enabled = False
        Me.lbl10.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl10.Location = New System.Drawing.Point(879, 173)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(19, 29)
        Me.lbl10.TabIndex = 26
        Me.lbl10.Text = "."
        '
        'lbl03
        '
        Me.lbl03.AutoSize = True
        Me.lbl03.Enabled = False
        Me.lbl03.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl03.Location = New System.Drawing.Point(879, 376)
        Me.lbl03.Name = "lbl03"
        Me.lbl03.Size = New System.Drawing.Size(19, 29)
        Me.lbl03.TabIndex = 27
        Me.lbl03.Text = "."
        '
        'lbl04
        '
        Me.lbl04.AutoSize = True
        Me.lbl04.Enabled = False
        Me.lbl04.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl04.Location = New System.Drawing.Point(879, 347)
        Me.lbl04.Name = "lbl04"
        Me.lbl04.Size = New System.Drawing.Size(19, 29)
        Me.lbl04.TabIndex = 28
        Me.lbl04.Text = "."
        '
        'lbl02
        '
        Me.lbl02.AutoSize = True
        Me.lbl02.Enabled = False
        Me.lbl02.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl02.Location = New System.Drawing.Point(879, 405)
        Me.lbl02.Name = "lbl02"
        Me.lbl02.Size = New System.Drawing.Size(19, 29)
        Me.lbl02.TabIndex = 29
        Me.lbl02.Text = "."
        '
        'lbl05
        '
        Me.lbl05.AutoSize = True
        Me.lbl05.Enabled = False
        Me.lbl05.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl05.Location = New System.Drawing.Point(879, 318)
        Me.lbl05.Name = "lbl05"
        Me.lbl05.Size = New System.Drawing.Size(19, 29)
        Me.lbl05.TabIndex = 30
        Me.lbl05.Text = "."
        '
        'lbl08
        '
        Me.lbl08.AutoSize = True
        Me.lbl08.Enabled = False
        Me.lbl08.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl08.Location = New System.Drawing.Point(880, 231)
        Me.lbl08.Name = "lbl08"
        Me.lbl08.Size = New System.Drawing.Size(19, 29)
        Me.lbl08.TabIndex = 31
        Me.lbl08.Text = "."
        '
        'lbl06
        '
        Me.lbl06.AutoSize = True
        Me.lbl06.Enabled = False
        Me.lbl06.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl06.Location = New System.Drawing.Point(880, 289)
        Me.lbl06.Name = "lbl06"
        Me.lbl06.Size = New System.Drawing.Size(19, 29)
        Me.lbl06.TabIndex = 32
        Me.lbl06.Text = "."
        '
        'lbl07
        '
        Me.lbl07.AutoSize = True
        Me.lbl07.Enabled = False
        Me.lbl07.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl07.Location = New System.Drawing.Point(880, 260)
        Me.lbl07.Name = "lbl07"
        Me.lbl07.Size = New System.Drawing.Size(19, 29)
        Me.lbl07.TabIndex = 33
        Me.lbl07.Text = "."
        '
        'lbl09
        '
        Me.lbl09.AutoSize = True
        Me.lbl09.Enabled = False
        Me.lbl09.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl09.Location = New System.Drawing.Point(879, 202)
        Me.lbl09.Name = "lbl09"
        Me.lbl09.Size = New System.Drawing.Size(19, 29)
        Me.lbl09.TabIndex = 34
        Me.lbl09.Text = "."
        '
        'lbl01
        '
        Me.lbl01.AutoSize = True
        Me.lbl01.Enabled = False
        Me.lbl01.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl01.Location = New System.Drawing.Point(879, 434)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(19, 29)
        Me.lbl01.TabIndex = 35
        Me.lbl01.Text = "."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(601, 376)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(170, 29)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Correct answers"
        '
        'lblCorrect
        '
        Me.lblCorrect.AutoSize = True
        Me.lblCorrect.BackColor = System.Drawing.Color.Black
        Me.lblCorrect.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCorrect.ForeColor = System.Drawing.Color.Yellow
        Me.lblCorrect.Location = New System.Drawing.Point(791, 376)
        Me.lblCorrect.Name = "lblCorrect"
        Me.lblCorrect.Size = New System.Drawing.Size(25, 29)
        Me.lblCorrect.TabIndex = 37
        Me.lblCorrect.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(601, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(359, 29)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "59 Questions to revise for AS Maths"
        '
        'lblWrong
        '
        Me.lblWrong.AutoSize = True
        Me.lblWrong.BackColor = System.Drawing.Color.Black
        Me.lblWrong.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWrong.ForeColor = System.Drawing.Color.Yellow
        Me.lblWrong.Location = New System.Drawing.Point(792, 418)
        Me.lblWrong.Name = "lblWrong"
        Me.lblWrong.Size = New System.Drawing.Size(25, 29)
        Me.lblWrong.TabIndex = 40
        Me.lblWrong.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(602, 418)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(163, 29)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Wrong answers"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1524, 748)
        Me.Controls.Add(Me.lblWrong)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCorrect)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbl01)
        Me.Controls.Add(Me.lbl09)
        Me.Controls.Add(Me.lbl07)
        Me.Controls.Add(Me.lbl06)
        Me.Controls.Add(Me.lbl08)
        Me.Controls.Add(Me.lbl05)
        Me.Controls.Add(Me.lbl02)
        Me.Controls.Add(Me.lbl04)
        Me.Controls.Add(Me.lbl03)
        Me.Controls.Add(Me.lbl10)
        Me.Controls.Add(Me.lblYourAnswerIs)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lblStop)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblScore)
        Me.Controls.Add(Me.lblTimeGone)
        Me.Controls.Add(Me.pic4)
        Me.Controls.Add(Me.pic3)
        Me.Controls.Add(Me.pic2)
        Me.Controls.Add(Me.pic1)
        Me.Controls.Add(Me.lblRightOrWrong)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.txtTester)
        Me.Controls.Add(Me.txtAnswerChoice4)
        Me.Controls.Add(Me.txtAnswerChoice3)
        Me.Controls.Add(Me.txtAnswerChoice2)
        Me.Controls.Add(Me.txtAnswerChoice1)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btngenerateNextQuestion)
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "Form1"
        Me.Text = "AS Revision"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btngenerateNextQuestion As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents txtAnswerChoice1 As System.Windows.Forms.TextBox
    Friend WithEvents txtAnswerChoice2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAnswerChoice3 As System.Windows.Forms.TextBox
    Friend WithEvents txtAnswerChoice4 As System.Windows.Forms.TextBox
    Friend WithEvents txtTester As System.Windows.Forms.TextBox
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblRightOrWrong As System.Windows.Forms.Label
    Friend WithEvents pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents pic2 As System.Windows.Forms.PictureBox
    Friend WithEvents pic3 As System.Windows.Forms.PictureBox
    Friend WithEvents pic4 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblTimeGone As System.Windows.Forms.Label
    Friend WithEvents lblScore As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStop As System.Windows.Forms.Label
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents lblYourAnswerIs As System.Windows.Forms.Label
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents lbl03 As System.Windows.Forms.Label
    Friend WithEvents lbl04 As System.Windows.Forms.Label
    Friend WithEvents lbl02 As System.Windows.Forms.Label
    Friend WithEvents lbl05 As System.Windows.Forms.Label
    Friend WithEvents lbl08 As System.Windows.Forms.Label
    Friend WithEvents lbl06 As System.Windows.Forms.Label
    Friend WithEvents lbl07 As System.Windows.Forms.Label
    Friend WithEvents lbl09 As System.Windows.Forms.Label
    Friend WithEvents lbl01 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCorrect As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblWrong As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
End Namespace
