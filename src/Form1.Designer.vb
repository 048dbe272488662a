<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PortNum = New System.Windows.Forms.MaskedTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextCall = New System.Windows.Forms.TextBox()
        Me.TextDate = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LabelNotice = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboUTCJST = New System.Windows.Forms.ComboBox()
        Me.TextTime = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextFreq = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextRSTRCV = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextRSTSENT = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextMode = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextFullName = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TextFirstName = New System.Windows.Forms.TextBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.TextQTH = New System.Windows.Forms.TextBox()
        Me.TextCity = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextCountry = New System.Windows.Forms.TextBox()
        Me.TextGrid = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextRem1 = New System.Windows.Forms.TextBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.TextRem2 = New System.Windows.Forms.TextBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextJCCG = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PortNum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 268)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(182, 55)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "受信"
        '
        'PortNum
        '
        Me.PortNum.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PortNum.Location = New System.Drawing.Point(107, 21)
        Me.PortNum.Mask = "9999"
        Me.PortNum.Name = "PortNum"
        Me.PortNum.Size = New System.Drawing.Size(51, 23)
        Me.PortNum.TabIndex = 2
        Me.PortNum.ValidatingType = GetType(Integer)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ポート番号"
        '
        'TextCall
        '
        Me.TextCall.Location = New System.Drawing.Point(73, 18)
        Me.TextCall.Name = "TextCall"
        Me.TextCall.Size = New System.Drawing.Size(153, 22)
        Me.TextCall.TabIndex = 1
        '
        'TextDate
        '
        Me.TextDate.Location = New System.Drawing.Point(73, 41)
        Me.TextDate.Name = "TextDate"
        Me.TextDate.Size = New System.Drawing.Size(153, 22)
        Me.TextDate.TabIndex = 4
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.MistyRose
        Me.Button2.Location = New System.Drawing.Point(484, 292)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(74, 22)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "クリアー"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button3.Location = New System.Drawing.Point(266, 285)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(202, 38)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = " Data to Hamlog"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'LabelNotice
        '
        Me.LabelNotice.AutoSize = True
        Me.LabelNotice.ForeColor = System.Drawing.Color.Red
        Me.LabelNotice.Location = New System.Drawing.Point(267, 11)
        Me.LabelNotice.Name = "LabelNotice"
        Me.LabelNotice.Size = New System.Drawing.Size(0, 15)
        Me.LabelNotice.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "CALL:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "DATE:"
        '
        'ComboUTCJST
        '
        Me.ComboUTCJST.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUTCJST.FormattingEnabled = True
        Me.ComboUTCJST.Location = New System.Drawing.Point(261, 42)
        Me.ComboUTCJST.Name = "ComboUTCJST"
        Me.ComboUTCJST.Size = New System.Drawing.Size(89, 23)
        Me.ComboUTCJST.TabIndex = 5
        '
        'TextTime
        '
        Me.TextTime.Location = New System.Drawing.Point(356, 42)
        Me.TextTime.Name = "TextTime"
        Me.TextTime.Size = New System.Drawing.Size(53, 22)
        Me.TextTime.TabIndex = 6
        Me.TextTime.Text = "00:00"
        Me.TextTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(440, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "FREQ:"
        '
        'TextFreq
        '
        Me.TextFreq.Location = New System.Drawing.Point(492, 42)
        Me.TextFreq.Name = "TextFreq"
        Me.TextFreq.Size = New System.Drawing.Size(64, 22)
        Me.TextFreq.TabIndex = 8
        Me.TextFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "RST_RCVD:"
        '
        'TextRSTRCV
        '
        Me.TextRSTRCV.Location = New System.Drawing.Point(105, 65)
        Me.TextRSTRCV.Name = "TextRSTRCV"
        Me.TextRSTRCV.Size = New System.Drawing.Size(66, 22)
        Me.TextRSTRCV.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(200, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 15)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "RST_SENT:"
        '
        'TextRSTSENT
        '
        Me.TextRSTSENT.Location = New System.Drawing.Point(281, 66)
        Me.TextRSTSENT.Name = "TextRSTSENT"
        Me.TextRSTSENT.Size = New System.Drawing.Size(67, 22)
        Me.TextRSTSENT.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(437, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 15)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "MODE:"
        '
        'TextMode
        '
        Me.TextMode.Location = New System.Drawing.Point(492, 65)
        Me.TextMode.Name = "TextMode"
        Me.TextMode.Size = New System.Drawing.Size(64, 22)
        Me.TextMode.TabIndex = 14
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox1.Location = New System.Drawing.Point(23, 99)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(89, 19)
        Me.CheckBox1.TabIndex = 20
        Me.CheckBox1.Text = "Full Name"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextFullName
        '
        Me.TextFullName.Location = New System.Drawing.Point(120, 96)
        Me.TextFullName.Name = "TextFullName"
        Me.TextFullName.Size = New System.Drawing.Size(153, 22)
        Me.TextFullName.TabIndex = 21
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox2.Location = New System.Drawing.Point(300, 99)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(95, 19)
        Me.CheckBox2.TabIndex = 22
        Me.CheckBox2.Text = "First Name"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'TextFirstName
        '
        Me.TextFirstName.Location = New System.Drawing.Point(403, 96)
        Me.TextFirstName.Name = "TextFirstName"
        Me.TextFirstName.Size = New System.Drawing.Size(153, 22)
        Me.TextFirstName.TabIndex = 23
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox3.Location = New System.Drawing.Point(55, 125)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(56, 19)
        Me.CheckBox3.TabIndex = 24
        Me.CheckBox3.Text = "QTH"
        Me.CheckBox3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox4.Location = New System.Drawing.Point(344, 124)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(51, 19)
        Me.CheckBox4.TabIndex = 25
        Me.CheckBox4.Text = "City"
        Me.CheckBox4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox5.Location = New System.Drawing.Point(24, 172)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(88, 19)
        Me.CheckBox5.TabIndex = 26
        Me.CheckBox5.Text = "Remarks1"
        Me.CheckBox5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TextQTH
        '
        Me.TextQTH.Location = New System.Drawing.Point(120, 120)
        Me.TextQTH.Name = "TextQTH"
        Me.TextQTH.Size = New System.Drawing.Size(153, 22)
        Me.TextQTH.TabIndex = 27
        '
        'TextCity
        '
        Me.TextCity.Location = New System.Drawing.Point(403, 120)
        Me.TextCity.Name = "TextCity"
        Me.TextCity.Size = New System.Drawing.Size(153, 22)
        Me.TextCity.TabIndex = 28
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(37, 147)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 15)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "COUNTRY:"
        '
        'TextCountry
        '
        Me.TextCountry.Location = New System.Drawing.Point(120, 144)
        Me.TextCountry.Name = "TextCountry"
        Me.TextCountry.Size = New System.Drawing.Size(153, 22)
        Me.TextCountry.TabIndex = 30
        '
        'TextGrid
        '
        Me.TextGrid.Location = New System.Drawing.Point(403, 144)
        Me.TextGrid.Name = "TextGrid"
        Me.TextGrid.Size = New System.Drawing.Size(153, 22)
        Me.TextGrid.TabIndex = 31
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(356, 146)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 15)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "GRID:"
        '
        'TextRem1
        '
        Me.TextRem1.Location = New System.Drawing.Point(120, 168)
        Me.TextRem1.Name = "TextRem1"
        Me.TextRem1.Size = New System.Drawing.Size(153, 22)
        Me.TextRem1.TabIndex = 33
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox6.Location = New System.Drawing.Point(307, 170)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(88, 19)
        Me.CheckBox6.TabIndex = 34
        Me.CheckBox6.Text = "Remarks2"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'TextRem2
        '
        Me.TextRem2.Location = New System.Drawing.Point(403, 168)
        Me.TextRem2.Name = "TextRem2"
        Me.TextRem2.Size = New System.Drawing.Size(153, 22)
        Me.TextRem2.TabIndex = 35
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(106, 236)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(47, 19)
        Me.CheckBox7.TabIndex = 36
        Me.CheckBox7.Text = "CQ"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(171, 236)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(34, 19)
        Me.CheckBox8.TabIndex = 37
        Me.CheckBox8.Text = "1"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(236, 236)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(34, 19)
        Me.CheckBox9.TabIndex = 38
        Me.CheckBox9.Text = "2"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(20, 22)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(59, 19)
        Me.RadioButton1.TabIndex = 39
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "JARL"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(84, 22)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(61, 19)
        Me.RadioButton2.TabIndex = 40
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "eQSL"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(180, 22)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(71, 19)
        Me.RadioButton3.TabIndex = 41
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "NoQSL"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox12)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.CheckBox11)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Location = New System.Drawing.Point(291, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(263, 79)
        Me.GroupBox2.TabIndex = 42
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "QSL"
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox12.Location = New System.Drawing.Point(181, 50)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(62, 19)
        Me.CheckBox12.TabIndex = 45
        Me.CheckBox12.Text = "hQSL"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox2.Location = New System.Drawing.Point(142, 21)
        Me.TextBox2.MaxLength = 2
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(23, 22)
        Me.TextBox2.TabIndex = 44
        Me.TextBox2.Text = "JE"
        '
        'TextBox1
        '
        Me.TextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox1.Location = New System.Drawing.Point(125, 47)
        Me.TextBox1.MaxLength = 1
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(15, 22)
        Me.TextBox1.TabIndex = 43
        Me.TextBox1.Text = "N"
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(20, 50)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(103, 19)
        Me.CheckBox11.TabIndex = 42
        Me.CheckBox11.Text = "8N, 8J、8K="
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox10.Location = New System.Drawing.Point(202, 295)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckBox10.Size = New System.Drawing.Size(60, 19)
        Me.CheckBox10.TabIndex = 43
        Me.CheckBox10.Text = "Auto"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(58, 207)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 15)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "JCC/G:"
        '
        'TextJCCG
        '
        Me.TextJCCG.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextJCCG.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextJCCG.Location = New System.Drawing.Point(120, 202)
        Me.TextJCCG.Name = "TextJCCG"
        Me.TextJCCG.Size = New System.Drawing.Size(153, 23)
        Me.TextJCCG.TabIndex = 45
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(579, 335)
        Me.Controls.Add(Me.TextJCCG)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.CheckBox8)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.TextRem2)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.TextRem1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextGrid)
        Me.Controls.Add(Me.TextCountry)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextCity)
        Me.Controls.Add(Me.TextQTH)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.TextFirstName)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.TextFullName)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextMode)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextRSTSENT)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextRSTRCV)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextFreq)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextTime)
        Me.Controls.Add(Me.ComboUTCJST)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelNotice)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextDate)
        Me.Controls.Add(Me.TextCall)
        Me.Controls.Add(Me.GroupBox1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "LinkerLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = My.MySettings.Default.LinkerLocation
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "LinkerUDP V1.4.3"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextCall As TextBox
    Friend WithEvents TextDate As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents LabelNotice As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboUTCJST As ComboBox
    Friend WithEvents TextTime As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextFreq As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextRSTRCV As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextRSTSENT As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TextMode As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents TextFullName As TextBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents TextFirstName As TextBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents TextQTH As TextBox
    Friend WithEvents TextCity As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TextCountry As TextBox
    Friend WithEvents TextGrid As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TextRem1 As TextBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents TextRem2 As TextBox
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents PortNum As MaskedTextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TextJCCG As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents CheckBox12 As CheckBox
End Class
