<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_RasterCalc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_RasterCalc))
        Me.TxtExpression = New System.Windows.Forms.TextBox
        Me.CmdGo = New System.Windows.Forms.Button
        Me.LabResult = New System.Windows.Forms.Label
        Me.CmbA = New System.Windows.Forms.ComboBox
        Me.CmbC = New System.Windows.Forms.ComboBox
        Me.CmbD = New System.Windows.Forms.ComboBox
        Me.CmbB = New System.Windows.Forms.ComboBox
        Me.Cmd7 = New System.Windows.Forms.Button
        Me.Cmd0 = New System.Windows.Forms.Button
        Me.Cmd1 = New System.Windows.Forms.Button
        Me.Cmd2 = New System.Windows.Forms.Button
        Me.Cmd3 = New System.Windows.Forms.Button
        Me.Cmd6 = New System.Windows.Forms.Button
        Me.Cmd5 = New System.Windows.Forms.Button
        Me.Cmd4 = New System.Windows.Forms.Button
        Me.Cmd9 = New System.Windows.Forms.Button
        Me.Cmd8 = New System.Windows.Forms.Button
        Me.CmdMultiply = New System.Windows.Forms.Button
        Me.CmdDivide = New System.Windows.Forms.Button
        Me.CmdDecimal = New System.Windows.Forms.Button
        Me.CmdMinus = New System.Windows.Forms.Button
        Me.CmdPlus = New System.Windows.Forms.Button
        Me.CmdTan = New System.Windows.Forms.Button
        Me.CmdCos = New System.Windows.Forms.Button
        Me.CmdSin = New System.Windows.Forms.Button
        Me.CmdPower = New System.Windows.Forms.Button
        Me.CmdG = New System.Windows.Forms.Button
        Me.CmdGE = New System.Windows.Forms.Button
        Me.CmdE = New System.Windows.Forms.Button
        Me.CmdLE = New System.Windows.Forms.Button
        Me.CmdL = New System.Windows.Forms.Button
        Me.CmdNOT = New System.Windows.Forms.Button
        Me.CmdXOR = New System.Windows.Forms.Button
        Me.CmdOR = New System.Windows.Forms.Button
        Me.CmdAND = New System.Windows.Forms.Button
        Me.CmdIF = New System.Windows.Forms.Button
        Me.CmdA = New System.Windows.Forms.Button
        Me.CmdD = New System.Windows.Forms.Button
        Me.CmdC = New System.Windows.Forms.Button
        Me.CmdB = New System.Windows.Forms.Button
        Me.CmdASIN = New System.Windows.Forms.Button
        Me.CmdACOS = New System.Windows.Forms.Button
        Me.CmdATAN = New System.Windows.Forms.Button
        Me.CmdLeft = New System.Windows.Forms.Button
        Me.CmdRight = New System.Windows.Forms.Button
        Me.CmdNE = New System.Windows.Forms.Button
        Me.CmdFloor = New System.Windows.Forms.Button
        Me.CmdRound = New System.Windows.Forms.Button
        Me.CmdCeiling = New System.Windows.Forms.Button
        Me.CmdMax = New System.Windows.Forms.Button
        Me.CmdMin = New System.Windows.Forms.Button
        Me.CmdLog = New System.Windows.Forms.Button
        Me.CmdLog10 = New System.Windows.Forms.Button
        Me.CmdLn = New System.Windows.Forms.Button
        Me.CmdExp = New System.Windows.Forms.Button
        Me.CmdAVG = New System.Windows.Forms.Button
        Me.CmdSUM = New System.Windows.Forms.Button
        Me.CmdABS = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CmdPi = New System.Windows.Forms.Button
        Me.CmdRad = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CmdDelimiter = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CmdSqr = New System.Windows.Forms.Button
        Me.CmdSqrt = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.LabNoData = New System.Windows.Forms.Label
        Me.CmdNoData = New System.Windows.Forms.Button
        Me.CmdHelp = New System.Windows.Forms.Button
        Me.CmdViewLog = New System.Windows.Forms.Button
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtExpression
        '
        Me.TxtExpression.Location = New System.Drawing.Point(4, 126)
        Me.TxtExpression.Multiline = True
        Me.TxtExpression.Name = "txtExpression"
        Me.TxtExpression.Size = New System.Drawing.Size(189, 70)
        Me.TxtExpression.TabIndex = 0
        '
        'CmdGo
        '
        Me.CmdGo.Enabled = False
        Me.CmdGo.Location = New System.Drawing.Point(4, 230)
        Me.CmdGo.Name = "cmdGo"
        Me.CmdGo.Size = New System.Drawing.Size(104, 25)
        Me.CmdGo.TabIndex = 1
        Me.CmdGo.Text = "Go"
        Me.CmdGo.UseVisualStyleBackColor = True
        '
        'LabResult
        '
        Me.LabResult.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.LabResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabResult.ForeColor = System.Drawing.Color.Red
        Me.LabResult.Location = New System.Drawing.Point(4, 199)
        Me.LabResult.Name = "labResult"
        Me.LabResult.Size = New System.Drawing.Size(189, 28)
        Me.LabResult.TabIndex = 2
        '
        'CmbA
        '
        Me.CmbA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbA.FormattingEnabled = True
        Me.CmbA.Location = New System.Drawing.Point(61, 4)
        Me.CmbA.Name = "cmbA"
        Me.CmbA.Size = New System.Drawing.Size(132, 21)
        Me.CmbA.TabIndex = 7
        '
        'CmbC
        '
        Me.CmbC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbC.FormattingEnabled = True
        Me.CmbC.Location = New System.Drawing.Point(61, 66)
        Me.CmbC.Name = "cmbC"
        Me.CmbC.Size = New System.Drawing.Size(132, 21)
        Me.CmbC.TabIndex = 8
        '
        'CmbD
        '
        Me.CmbD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbD.FormattingEnabled = True
        Me.CmbD.Location = New System.Drawing.Point(62, 97)
        Me.CmbD.Name = "cmbD"
        Me.CmbD.Size = New System.Drawing.Size(131, 21)
        Me.CmbD.TabIndex = 9
        '
        'CmbB
        '
        Me.CmbB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbB.FormattingEnabled = True
        Me.CmbB.Location = New System.Drawing.Point(61, 35)
        Me.CmbB.Name = "cmbB"
        Me.CmbB.Size = New System.Drawing.Size(132, 21)
        Me.CmbB.TabIndex = 10
        '
        'Cmd7
        '
        Me.Cmd7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd7.Location = New System.Drawing.Point(47, 32)
        Me.Cmd7.Name = "cmd7"
        Me.Cmd7.Size = New System.Drawing.Size(40, 25)
        Me.Cmd7.TabIndex = 32
        Me.Cmd7.Tag = "7"
        Me.Cmd7.Text = "7"
        Me.Cmd7.UseVisualStyleBackColor = True
        '
        'Cmd0
        '
        Me.Cmd0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd0.Location = New System.Drawing.Point(91, 119)
        Me.Cmd0.Name = "cmd0"
        Me.Cmd0.Size = New System.Drawing.Size(40, 25)
        Me.Cmd0.TabIndex = 33
        Me.Cmd0.Tag = "0"
        Me.Cmd0.Text = "0"
        Me.Cmd0.UseVisualStyleBackColor = True
        '
        'Cmd1
        '
        Me.Cmd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd1.Location = New System.Drawing.Point(47, 90)
        Me.Cmd1.Name = "cmd1"
        Me.Cmd1.Size = New System.Drawing.Size(40, 25)
        Me.Cmd1.TabIndex = 34
        Me.Cmd1.Tag = "1"
        Me.Cmd1.Text = "1"
        Me.Cmd1.UseVisualStyleBackColor = True
        '
        'Cmd2
        '
        Me.Cmd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd2.Location = New System.Drawing.Point(91, 90)
        Me.Cmd2.Name = "cmd2"
        Me.Cmd2.Size = New System.Drawing.Size(40, 25)
        Me.Cmd2.TabIndex = 35
        Me.Cmd2.Tag = "2"
        Me.Cmd2.Text = "2"
        Me.Cmd2.UseVisualStyleBackColor = True
        '
        'Cmd3
        '
        Me.Cmd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd3.Location = New System.Drawing.Point(135, 90)
        Me.Cmd3.Name = "cmd3"
        Me.Cmd3.Size = New System.Drawing.Size(40, 25)
        Me.Cmd3.TabIndex = 36
        Me.Cmd3.Tag = "3"
        Me.Cmd3.Text = "3"
        Me.Cmd3.UseVisualStyleBackColor = True
        '
        'Cmd6
        '
        Me.Cmd6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd6.Location = New System.Drawing.Point(135, 61)
        Me.Cmd6.Name = "cmd6"
        Me.Cmd6.Size = New System.Drawing.Size(40, 25)
        Me.Cmd6.TabIndex = 37
        Me.Cmd6.Tag = "6"
        Me.Cmd6.Text = "6"
        Me.Cmd6.UseVisualStyleBackColor = True
        '
        'Cmd5
        '
        Me.Cmd5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd5.Location = New System.Drawing.Point(91, 61)
        Me.Cmd5.Name = "cmd5"
        Me.Cmd5.Size = New System.Drawing.Size(40, 25)
        Me.Cmd5.TabIndex = 38
        Me.Cmd5.Tag = "5"
        Me.Cmd5.Text = "5"
        Me.Cmd5.UseVisualStyleBackColor = True
        '
        'Cmd4
        '
        Me.Cmd4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd4.Location = New System.Drawing.Point(47, 61)
        Me.Cmd4.Name = "cmd4"
        Me.Cmd4.Size = New System.Drawing.Size(40, 25)
        Me.Cmd4.TabIndex = 39
        Me.Cmd4.Tag = "4"
        Me.Cmd4.Text = "4"
        Me.Cmd4.UseVisualStyleBackColor = True
        '
        'Cmd9
        '
        Me.Cmd9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd9.Location = New System.Drawing.Point(135, 32)
        Me.Cmd9.Name = "cmd9"
        Me.Cmd9.Size = New System.Drawing.Size(40, 25)
        Me.Cmd9.TabIndex = 40
        Me.Cmd9.Tag = "9"
        Me.Cmd9.Text = "9"
        Me.Cmd9.UseVisualStyleBackColor = True
        '
        'Cmd8
        '
        Me.Cmd8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd8.Location = New System.Drawing.Point(91, 32)
        Me.Cmd8.Name = "cmd8"
        Me.Cmd8.Size = New System.Drawing.Size(40, 25)
        Me.Cmd8.TabIndex = 41
        Me.Cmd8.Tag = "8"
        Me.Cmd8.Text = "8"
        Me.Cmd8.UseVisualStyleBackColor = True
        '
        'CmdMultiply
        '
        Me.CmdMultiply.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMultiply.Location = New System.Drawing.Point(4, 90)
        Me.CmdMultiply.Name = "cmdMultiply"
        Me.CmdMultiply.Size = New System.Drawing.Size(40, 25)
        Me.CmdMultiply.TabIndex = 42
        Me.CmdMultiply.Tag = "*"
        Me.CmdMultiply.Text = "*"
        Me.CmdMultiply.UseVisualStyleBackColor = True
        '
        'CmdDivide
        '
        Me.CmdDivide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDivide.Location = New System.Drawing.Point(4, 119)
        Me.CmdDivide.Name = "cmdDivide"
        Me.CmdDivide.Size = New System.Drawing.Size(40, 25)
        Me.CmdDivide.TabIndex = 44
        Me.CmdDivide.Tag = "/"
        Me.CmdDivide.Text = "/"
        Me.CmdDivide.UseVisualStyleBackColor = True
        '
        'CmdDecimal
        '
        Me.CmdDecimal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDecimal.Location = New System.Drawing.Point(135, 119)
        Me.CmdDecimal.Name = "cmdDecimal"
        Me.CmdDecimal.Size = New System.Drawing.Size(40, 25)
        Me.CmdDecimal.TabIndex = 46
        Me.CmdDecimal.Tag = ds.sETDefaultDecimalSeperator
        Me.CmdDecimal.Text = ds.sETDefaultDecimalSeperator
        Me.CmdDecimal.UseVisualStyleBackColor = True
        '
        'CmdMinus
        '
        Me.CmdMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMinus.Location = New System.Drawing.Point(4, 61)
        Me.CmdMinus.Name = "cmdMinus"
        Me.CmdMinus.Size = New System.Drawing.Size(40, 25)
        Me.CmdMinus.TabIndex = 47
        Me.CmdMinus.Tag = "-"
        Me.CmdMinus.Text = "-"
        Me.CmdMinus.UseVisualStyleBackColor = True
        '
        'CmdPlus
        '
        Me.CmdPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPlus.Location = New System.Drawing.Point(4, 32)
        Me.CmdPlus.Name = "cmdPlus"
        Me.CmdPlus.Size = New System.Drawing.Size(40, 25)
        Me.CmdPlus.TabIndex = 48
        Me.CmdPlus.Tag = "+"
        Me.CmdPlus.Text = "+"
        Me.CmdPlus.UseVisualStyleBackColor = True
        '
        'CmdTan
        '
        Me.CmdTan.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdTan.Location = New System.Drawing.Point(88, 3)
        Me.CmdTan.Name = "cmdTan"
        Me.CmdTan.Size = New System.Drawing.Size(40, 25)
        Me.CmdTan.TabIndex = 49
        Me.CmdTan.Text = "Tan"
        Me.CmdTan.UseVisualStyleBackColor = True
        '
        'CmdCos
        '
        Me.CmdCos.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCos.Location = New System.Drawing.Point(45, 3)
        Me.CmdCos.Name = "cmdCos"
        Me.CmdCos.Size = New System.Drawing.Size(40, 25)
        Me.CmdCos.TabIndex = 50
        Me.CmdCos.Text = "Cos"
        Me.CmdCos.UseVisualStyleBackColor = True
        '
        'CmdSin
        '
        Me.CmdSin.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSin.Location = New System.Drawing.Point(2, 3)
        Me.CmdSin.Name = "cmdSin"
        Me.CmdSin.Size = New System.Drawing.Size(40, 25)
        Me.CmdSin.TabIndex = 51
        Me.CmdSin.Text = "Sin"
        Me.CmdSin.UseVisualStyleBackColor = True
        '
        'CmdPower
        '
        Me.CmdPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPower.Location = New System.Drawing.Point(4, 3)
        Me.CmdPower.Name = "cmdPower"
        Me.CmdPower.Size = New System.Drawing.Size(40, 25)
        Me.CmdPower.TabIndex = 52
        Me.CmdPower.Tag = "^"
        Me.CmdPower.Text = "^"
        Me.CmdPower.UseVisualStyleBackColor = True
        '
        'CmdG
        '
        Me.CmdG.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdG.Location = New System.Drawing.Point(179, 119)
        Me.CmdG.Name = "cmdG"
        Me.CmdG.Size = New System.Drawing.Size(40, 25)
        Me.CmdG.TabIndex = 53
        Me.CmdG.Tag = ">"
        Me.CmdG.Text = ">"
        Me.CmdG.UseVisualStyleBackColor = True
        '
        'CmdGE
        '
        Me.CmdGE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdGE.Location = New System.Drawing.Point(179, 90)
        Me.CmdGE.Name = "cmdGE"
        Me.CmdGE.Size = New System.Drawing.Size(40, 25)
        Me.CmdGE.TabIndex = 54
        Me.CmdGE.Tag = "=>"
        Me.CmdGE.Text = "=>"
        Me.CmdGE.UseVisualStyleBackColor = True
        '
        'CmdE
        '
        Me.CmdE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdE.Location = New System.Drawing.Point(179, 61)
        Me.CmdE.Name = "cmdE"
        Me.CmdE.Size = New System.Drawing.Size(40, 25)
        Me.CmdE.TabIndex = 55
        Me.CmdE.Tag = "="
        Me.CmdE.Text = "="
        Me.CmdE.UseVisualStyleBackColor = True
        '
        'CmdLE
        '
        Me.CmdLE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLE.Location = New System.Drawing.Point(179, 32)
        Me.CmdLE.Name = "cmdLE"
        Me.CmdLE.Size = New System.Drawing.Size(40, 25)
        Me.CmdLE.TabIndex = 56
        Me.CmdLE.Tag = "<="
        Me.CmdLE.Text = "<="
        Me.CmdLE.UseVisualStyleBackColor = True
        '
        'CmdL
        '
        Me.CmdL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdL.Location = New System.Drawing.Point(179, 3)
        Me.CmdL.Name = "cmdL"
        Me.CmdL.Size = New System.Drawing.Size(40, 25)
        Me.CmdL.TabIndex = 57
        Me.CmdL.Tag = "<"
        Me.CmdL.Text = "<"
        Me.CmdL.UseVisualStyleBackColor = True
        '
        'CmdNOT
        '
        Me.CmdNOT.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNOT.Location = New System.Drawing.Point(222, 119)
        Me.CmdNOT.Name = "cmdNOT"
        Me.CmdNOT.Size = New System.Drawing.Size(40, 25)
        Me.CmdNOT.TabIndex = 58
        Me.CmdNOT.Tag = "Not"
        Me.CmdNOT.Text = "Not"
        Me.CmdNOT.UseVisualStyleBackColor = True
        '
        'CmdXOR
        '
        Me.CmdXOR.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdXOR.Location = New System.Drawing.Point(222, 90)
        Me.CmdXOR.Name = "cmdXOR"
        Me.CmdXOR.Size = New System.Drawing.Size(40, 25)
        Me.CmdXOR.TabIndex = 59
        Me.CmdXOR.Tag = "XOR"
        Me.CmdXOR.Text = "XOR"
        Me.CmdXOR.UseVisualStyleBackColor = True
        '
        'CmdOR
        '
        Me.CmdOR.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOR.Location = New System.Drawing.Point(222, 61)
        Me.CmdOR.Name = "cmdOR"
        Me.CmdOR.Size = New System.Drawing.Size(40, 25)
        Me.CmdOR.TabIndex = 60
        Me.CmdOR.Tag = "OR"
        Me.CmdOR.Text = "OR"
        Me.CmdOR.UseVisualStyleBackColor = True
        '
        'CmdAND
        '
        Me.CmdAND.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAND.Location = New System.Drawing.Point(222, 32)
        Me.CmdAND.Name = "cmdAND"
        Me.CmdAND.Size = New System.Drawing.Size(40, 25)
        Me.CmdAND.TabIndex = 61
        Me.CmdAND.Tag = "AND"
        Me.CmdAND.Text = "AND"
        Me.CmdAND.UseVisualStyleBackColor = True
        '
        'CmdIF
        '
        Me.CmdIF.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdIF.Location = New System.Drawing.Point(222, 3)
        Me.CmdIF.Name = "cmdIF"
        Me.CmdIF.Size = New System.Drawing.Size(40, 25)
        Me.CmdIF.TabIndex = 62
        Me.CmdIF.Tag = "If"
        Me.CmdIF.Text = "If"
        Me.CmdIF.UseVisualStyleBackColor = True
        '
        'CmdA
        '
        Me.CmdA.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdA.Location = New System.Drawing.Point(2, 2)
        Me.CmdA.Name = "cmdA"
        Me.CmdA.Size = New System.Drawing.Size(56, 25)
        Me.CmdA.TabIndex = 63
        Me.CmdA.Text = "A"
        Me.CmdA.UseVisualStyleBackColor = True
        '
        'CmdD
        '
        Me.CmdD.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdD.Location = New System.Drawing.Point(3, 95)
        Me.CmdD.Name = "cmdD"
        Me.CmdD.Size = New System.Drawing.Size(56, 25)
        Me.CmdD.TabIndex = 64
        Me.CmdD.Text = "D"
        Me.CmdD.UseVisualStyleBackColor = True
        '
        'CmdC
        '
        Me.CmdC.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdC.Location = New System.Drawing.Point(2, 64)
        Me.CmdC.Name = "cmdC"
        Me.CmdC.Size = New System.Drawing.Size(56, 25)
        Me.CmdC.TabIndex = 65
        Me.CmdC.Text = "C"
        Me.CmdC.UseVisualStyleBackColor = True
        '
        'CmdB
        '
        Me.CmdB.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdB.Location = New System.Drawing.Point(2, 33)
        Me.CmdB.Name = "cmdB"
        Me.CmdB.Size = New System.Drawing.Size(56, 25)
        Me.CmdB.TabIndex = 66
        Me.CmdB.Text = "B"
        Me.CmdB.UseVisualStyleBackColor = True
        '
        'CmdASIN
        '
        Me.CmdASIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdASIN.Location = New System.Drawing.Point(2, 34)
        Me.CmdASIN.Name = "cmdASIN"
        Me.CmdASIN.Size = New System.Drawing.Size(40, 25)
        Me.CmdASIN.TabIndex = 69
        Me.CmdASIN.Text = "ASin"
        Me.CmdASIN.UseVisualStyleBackColor = True
        '
        'CmdACOS
        '
        Me.CmdACOS.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdACOS.Location = New System.Drawing.Point(45, 34)
        Me.CmdACOS.Name = "cmdACOS"
        Me.CmdACOS.Size = New System.Drawing.Size(40, 25)
        Me.CmdACOS.TabIndex = 68
        Me.CmdACOS.Text = "ACos"
        Me.CmdACOS.UseVisualStyleBackColor = True
        '
        'CmdATAN
        '
        Me.CmdATAN.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdATAN.Location = New System.Drawing.Point(88, 34)
        Me.CmdATAN.Name = "cmdATAN"
        Me.CmdATAN.Size = New System.Drawing.Size(40, 25)
        Me.CmdATAN.TabIndex = 67
        Me.CmdATAN.Text = "ATan"
        Me.CmdATAN.UseVisualStyleBackColor = True
        '
        'CmdLeft
        '
        Me.CmdLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLeft.Location = New System.Drawing.Point(47, 3)
        Me.CmdLeft.Name = "cmdLeft"
        Me.CmdLeft.Size = New System.Drawing.Size(40, 25)
        Me.CmdLeft.TabIndex = 70
        Me.CmdLeft.Tag = "("
        Me.CmdLeft.Text = "("
        Me.CmdLeft.UseVisualStyleBackColor = True
        '
        'CmdRight
        '
        Me.CmdRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRight.Location = New System.Drawing.Point(91, 3)
        Me.CmdRight.Name = "cmdRight"
        Me.CmdRight.Size = New System.Drawing.Size(40, 25)
        Me.CmdRight.TabIndex = 71
        Me.CmdRight.Tag = ")"
        Me.CmdRight.Text = ")"
        Me.CmdRight.UseVisualStyleBackColor = True
        '
        'CmdNE
        '
        Me.CmdNE.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdNE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNE.Location = New System.Drawing.Point(135, 3)
        Me.CmdNE.Name = "cmdNE"
        Me.CmdNE.Size = New System.Drawing.Size(40, 25)
        Me.CmdNE.TabIndex = 72
        Me.CmdNE.Tag = "<>"
        Me.CmdNE.Text = "<>"
        Me.CmdNE.UseVisualStyleBackColor = True
        '
        'CmdFloor
        '
        Me.CmdFloor.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdFloor.Location = New System.Drawing.Point(3, 3)
        Me.CmdFloor.Name = "cmdFloor"
        Me.CmdFloor.Size = New System.Drawing.Size(52, 25)
        Me.CmdFloor.TabIndex = 73
        Me.CmdFloor.Tag = "Int"
        Me.CmdFloor.Text = "Int"
        Me.CmdFloor.UseVisualStyleBackColor = True
        '
        'CmdRound
        '
        Me.CmdRound.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRound.Location = New System.Drawing.Point(3, 31)
        Me.CmdRound.Name = "cmdRound"
        Me.CmdRound.Size = New System.Drawing.Size(52, 25)
        Me.CmdRound.TabIndex = 74
        Me.CmdRound.Tag = "Round"
        Me.CmdRound.Text = "Round"
        Me.CmdRound.UseVisualStyleBackColor = True
        '
        'CmdCeiling
        '
        Me.CmdCeiling.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCeiling.Location = New System.Drawing.Point(57, 3)
        Me.CmdCeiling.Name = "cmdCeiling"
        Me.CmdCeiling.Size = New System.Drawing.Size(52, 25)
        Me.CmdCeiling.TabIndex = 75
        Me.CmdCeiling.Tag = "Ceiling"
        Me.CmdCeiling.Text = "Ceiling"
        Me.CmdCeiling.UseVisualStyleBackColor = True
        '
        'CmdMax
        '
        Me.CmdMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMax.Location = New System.Drawing.Point(45, 34)
        Me.CmdMax.Name = "cmdMax"
        Me.CmdMax.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CmdMax.Size = New System.Drawing.Size(40, 25)
        Me.CmdMax.TabIndex = 76
        Me.CmdMax.Tag = "Max"
        Me.CmdMax.Text = "Max"
        Me.CmdMax.UseVisualStyleBackColor = True
        '
        'CmdMin
        '
        Me.CmdMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMin.Location = New System.Drawing.Point(45, 3)
        Me.CmdMin.Name = "cmdMin"
        Me.CmdMin.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CmdMin.Size = New System.Drawing.Size(40, 25)
        Me.CmdMin.TabIndex = 77
        Me.CmdMin.Tag = "Min"
        Me.CmdMin.Text = "Min"
        Me.CmdMin.UseVisualStyleBackColor = True
        '
        'CmdLog
        '
        Me.CmdLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLog.Location = New System.Drawing.Point(3, 3)
        Me.CmdLog.Name = "cmdLog"
        Me.CmdLog.Size = New System.Drawing.Size(45, 25)
        Me.CmdLog.TabIndex = 79
        Me.CmdLog.Tag = "Log"
        Me.CmdLog.Text = "Log"
        Me.CmdLog.UseVisualStyleBackColor = True
        '
        'CmdLog10
        '
        Me.CmdLog10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLog10.Location = New System.Drawing.Point(51, 3)
        Me.CmdLog10.Name = "cmdLog10"
        Me.CmdLog10.Size = New System.Drawing.Size(45, 25)
        Me.CmdLog10.TabIndex = 80
        Me.CmdLog10.Tag = "Log10"
        Me.CmdLog10.Text = "Log10"
        Me.CmdLog10.UseVisualStyleBackColor = True
        '
        'CmdLn
        '
        Me.CmdLn.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLn.Location = New System.Drawing.Point(51, 32)
        Me.CmdLn.Name = "cmdLn"
        Me.CmdLn.Size = New System.Drawing.Size(45, 25)
        Me.CmdLn.TabIndex = 81
        Me.CmdLn.Tag = "Ln"
        Me.CmdLn.Text = "Ln"
        Me.CmdLn.UseVisualStyleBackColor = True
        '
        'CmdExp
        '
        Me.CmdExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExp.Location = New System.Drawing.Point(3, 32)
        Me.CmdExp.Name = "cmdExp"
        Me.CmdExp.Size = New System.Drawing.Size(45, 25)
        Me.CmdExp.TabIndex = 82
        Me.CmdExp.Tag = "Exp"
        Me.CmdExp.Text = "Exp"
        Me.CmdExp.UseVisualStyleBackColor = True
        '
        'CmdAVG
        '
        Me.CmdAVG.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAVG.Location = New System.Drawing.Point(3, 34)
        Me.CmdAVG.Name = "cmdAVG"
        Me.CmdAVG.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CmdAVG.Size = New System.Drawing.Size(40, 25)
        Me.CmdAVG.TabIndex = 83
        Me.CmdAVG.Tag = "Average"
        Me.CmdAVG.Text = "Average"
        Me.CmdAVG.UseVisualStyleBackColor = True
        '
        'CmdSUM
        '
        Me.CmdSUM.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSUM.Location = New System.Drawing.Point(3, 3)
        Me.CmdSUM.Name = "cmdSUM"
        Me.CmdSUM.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CmdSUM.Size = New System.Drawing.Size(40, 25)
        Me.CmdSUM.TabIndex = 84
        Me.CmdSUM.Tag = "Sum"
        Me.CmdSUM.Text = "Sum"
        Me.CmdSUM.UseVisualStyleBackColor = True
        '
        'CmdABS
        '
        Me.CmdABS.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdABS.Location = New System.Drawing.Point(57, 31)
        Me.CmdABS.Name = "cmdABS"
        Me.CmdABS.Size = New System.Drawing.Size(52, 25)
        Me.CmdABS.TabIndex = 87
        Me.CmdABS.Tag = "Abs"
        Me.CmdABS.Text = "Abs"
        Me.CmdABS.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.CmdPi)
        Me.Panel1.Controls.Add(Me.CmdRad)
        Me.Panel1.Controls.Add(Me.CmdSin)
        Me.Panel1.Controls.Add(Me.CmdATAN)
        Me.Panel1.Controls.Add(Me.CmdACOS)
        Me.Panel1.Controls.Add(Me.CmdTan)
        Me.Panel1.Controls.Add(Me.CmdCos)
        Me.Panel1.Controls.Add(Me.CmdASIN)
        Me.Panel1.Location = New System.Drawing.Point(293, 63)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(175, 64)
        Me.Panel1.TabIndex = 88
        '
        'CmdPi
        '
        Me.CmdPi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPi.Location = New System.Drawing.Point(130, 34)
        Me.CmdPi.Name = "cmdPi"
        Me.CmdPi.Size = New System.Drawing.Size(40, 25)
        Me.CmdPi.TabIndex = 71
        Me.CmdPi.Tag = "PI"
        Me.CmdPi.Text = "PI"
        Me.CmdPi.UseVisualStyleBackColor = True
        '
        'CmdRad
        '
        Me.CmdRad.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRad.Location = New System.Drawing.Point(130, 3)
        Me.CmdRad.Name = "cmdRad"
        Me.CmdRad.Size = New System.Drawing.Size(40, 25)
        Me.CmdRad.TabIndex = 70
        Me.CmdRad.Tag = "Rad"
        Me.CmdRad.Text = "Rad"
        Me.CmdRad.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.CmdAVG)
        Me.Panel2.Controls.Add(Me.CmdMax)
        Me.Panel2.Controls.Add(Me.CmdSUM)
        Me.Panel2.Controls.Add(Me.CmdMin)
        Me.Panel2.Location = New System.Drawing.Point(201, 63)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(89, 64)
        Me.Panel2.TabIndex = 89
        '
        'CmdDelimiter
        '
        Me.CmdDelimiter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelimiter.Location = New System.Drawing.Point(47, 119)
        Me.CmdDelimiter.Name = "cmdDelimiter"
        Me.CmdDelimiter.Size = New System.Drawing.Size(40, 25)
        Me.CmdDelimiter.TabIndex = 90
        Me.CmdDelimiter.Tag = ","
        Me.CmdDelimiter.Text = ","
        Me.CmdDelimiter.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.CmdSqr)
        Me.Panel3.Controls.Add(Me.CmdSqrt)
        Me.Panel3.Controls.Add(Me.CmdABS)
        Me.Panel3.Controls.Add(Me.CmdFloor)
        Me.Panel3.Controls.Add(Me.CmdRound)
        Me.Panel3.Controls.Add(Me.CmdCeiling)
        Me.Panel3.Location = New System.Drawing.Point(201, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(160, 60)
        Me.Panel3.TabIndex = 91
        '
        'CmdSqr
        '
        Me.CmdSqr.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSqr.Location = New System.Drawing.Point(111, 31)
        Me.CmdSqr.Name = "cmdSQR"
        Me.CmdSqr.Size = New System.Drawing.Size(44, 25)
        Me.CmdSqr.TabIndex = 89
        Me.CmdSqr.Tag = "Sqr"
        Me.CmdSqr.Text = "Sqr"
        Me.CmdSqr.UseVisualStyleBackColor = True
        '
        'CmdSqrt
        '
        Me.CmdSqrt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSqrt.Location = New System.Drawing.Point(111, 3)
        Me.CmdSqrt.Name = "cmdSQRT"
        Me.CmdSqrt.Size = New System.Drawing.Size(44, 25)
        Me.CmdSqrt.TabIndex = 88
        Me.CmdSqrt.Tag = "Sqrt"
        Me.CmdSqrt.Text = "Sqrt"
        Me.CmdSqrt.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.CmdLog)
        Me.Panel4.Controls.Add(Me.CmdExp)
        Me.Panel4.Controls.Add(Me.CmdLog10)
        Me.Panel4.Controls.Add(Me.CmdLn)
        Me.Panel4.Location = New System.Drawing.Point(367, 1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(101, 60)
        Me.Panel4.TabIndex = 92
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.Cmd8)
        Me.Panel5.Controls.Add(Me.Cmd7)
        Me.Panel5.Controls.Add(Me.Cmd0)
        Me.Panel5.Controls.Add(Me.CmdDelimiter)
        Me.Panel5.Controls.Add(Me.Cmd1)
        Me.Panel5.Controls.Add(Me.Cmd2)
        Me.Panel5.Controls.Add(Me.CmdNE)
        Me.Panel5.Controls.Add(Me.Cmd3)
        Me.Panel5.Controls.Add(Me.CmdRight)
        Me.Panel5.Controls.Add(Me.Cmd6)
        Me.Panel5.Controls.Add(Me.CmdLeft)
        Me.Panel5.Controls.Add(Me.Cmd5)
        Me.Panel5.Controls.Add(Me.Cmd4)
        Me.Panel5.Controls.Add(Me.Cmd9)
        Me.Panel5.Controls.Add(Me.CmdMultiply)
        Me.Panel5.Controls.Add(Me.CmdDivide)
        Me.Panel5.Controls.Add(Me.CmdIF)
        Me.Panel5.Controls.Add(Me.CmdDecimal)
        Me.Panel5.Controls.Add(Me.CmdAND)
        Me.Panel5.Controls.Add(Me.CmdMinus)
        Me.Panel5.Controls.Add(Me.CmdOR)
        Me.Panel5.Controls.Add(Me.CmdPlus)
        Me.Panel5.Controls.Add(Me.CmdXOR)
        Me.Panel5.Controls.Add(Me.CmdPower)
        Me.Panel5.Controls.Add(Me.CmdNOT)
        Me.Panel5.Controls.Add(Me.CmdG)
        Me.Panel5.Controls.Add(Me.CmdL)
        Me.Panel5.Controls.Add(Me.CmdGE)
        Me.Panel5.Controls.Add(Me.CmdLE)
        Me.Panel5.Controls.Add(Me.CmdE)
        Me.Panel5.Location = New System.Drawing.Point(201, 129)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(267, 149)
        Me.Panel5.TabIndex = 93
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.SystemColors.Control
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLogo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLogo.Image = Global.App.ImageResources.ets2
        Me.picLogo.Location = New System.Drawing.Point(1, 1)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLogo.Size = New System.Drawing.Size(199, 49)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picLogo.TabIndex = 31
        Me.picLogo.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.LabNoData)
        Me.Panel6.Controls.Add(Me.CmdNoData)
        Me.Panel6.Location = New System.Drawing.Point(201, 280)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(174, 32)
        Me.Panel6.TabIndex = 94
        '
        'LabNoData
        '
        Me.LabNoData.AutoSize = True
        Me.LabNoData.Location = New System.Drawing.Point(91, 9)
        Me.LabNoData.Name = "labNoData"
        Me.LabNoData.Size = New System.Drawing.Size(0, 13)
        Me.LabNoData.TabIndex = 46
        '
        'CmdNoData
        '
        Me.CmdNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNoData.Location = New System.Drawing.Point(2, 3)
        Me.CmdNoData.Name = "cmdNodata"
        Me.CmdNoData.Size = New System.Drawing.Size(83, 25)
        Me.CmdNoData.TabIndex = 45
        Me.CmdNoData.Tag = "nd"
        Me.CmdNoData.Text = "nd"
        Me.CmdNoData.UseVisualStyleBackColor = True
        '
        'CmdHelp
        '
        Me.CmdHelp.Location = New System.Drawing.Point(2, 3)
        Me.CmdHelp.Name = "cmdHelp"
        Me.CmdHelp.Size = New System.Drawing.Size(83, 25)
        Me.CmdHelp.TabIndex = 95
        Me.CmdHelp.Text = "Help"
        Me.CmdHelp.UseVisualStyleBackColor = True
        '
        'CmdViewLog
        '
        Me.CmdViewLog.Location = New System.Drawing.Point(114, 230)
        Me.CmdViewLog.Name = "cmdViewLog"
        Me.CmdViewLog.Size = New System.Drawing.Size(79, 25)
        Me.CmdViewLog.TabIndex = 96
        Me.CmdViewLog.Text = "View &Log"
        Me.CmdViewLog.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.CmdViewLog)
        Me.Panel7.Controls.Add(Me.TxtExpression)
        Me.Panel7.Controls.Add(Me.CmdGo)
        Me.Panel7.Controls.Add(Me.LabResult)
        Me.Panel7.Controls.Add(Me.CmbA)
        Me.Panel7.Controls.Add(Me.CmbC)
        Me.Panel7.Controls.Add(Me.CmbD)
        Me.Panel7.Controls.Add(Me.CmbB)
        Me.Panel7.Controls.Add(Me.CmdB)
        Me.Panel7.Controls.Add(Me.CmdA)
        Me.Panel7.Controls.Add(Me.CmdC)
        Me.Panel7.Controls.Add(Me.CmdD)
        Me.Panel7.Location = New System.Drawing.Point(1, 53)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(199, 259)
        Me.Panel7.TabIndex = 97
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.CmdHelp)
        Me.Panel8.Location = New System.Drawing.Point(378, 280)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(90, 32)
        Me.Panel8.TabIndex = 98
        '
        'frmETG_RasterCalc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 313)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETG_RasterCalc"
        Me.Text = "Raster Calculator"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TxtExpression As System.Windows.Forms.TextBox
    Friend WithEvents CmdGo As System.Windows.Forms.Button
    Friend WithEvents LabResult As System.Windows.Forms.Label
    Friend WithEvents CmbA As System.Windows.Forms.ComboBox
    Friend WithEvents CmbC As System.Windows.Forms.ComboBox
    Friend WithEvents CmbD As System.Windows.Forms.ComboBox
    Friend WithEvents CmbB As System.Windows.Forms.ComboBox
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Cmd7 As System.Windows.Forms.Button
    Friend WithEvents Cmd0 As System.Windows.Forms.Button
    Friend WithEvents Cmd1 As System.Windows.Forms.Button
    Friend WithEvents Cmd2 As System.Windows.Forms.Button
    Friend WithEvents Cmd3 As System.Windows.Forms.Button
    Friend WithEvents Cmd6 As System.Windows.Forms.Button
    Friend WithEvents Cmd5 As System.Windows.Forms.Button
    Friend WithEvents Cmd4 As System.Windows.Forms.Button
    Friend WithEvents Cmd9 As System.Windows.Forms.Button
    Friend WithEvents Cmd8 As System.Windows.Forms.Button
    Friend WithEvents CmdMultiply As System.Windows.Forms.Button
    Friend WithEvents CmdDivide As System.Windows.Forms.Button
    Friend WithEvents CmdDecimal As System.Windows.Forms.Button
    Friend WithEvents CmdMinus As System.Windows.Forms.Button
    Friend WithEvents CmdPlus As System.Windows.Forms.Button
    Friend WithEvents CmdTan As System.Windows.Forms.Button
    Friend WithEvents CmdCos As System.Windows.Forms.Button
    Friend WithEvents CmdSin As System.Windows.Forms.Button
    Friend WithEvents CmdPower As System.Windows.Forms.Button
    Friend WithEvents CmdG As System.Windows.Forms.Button
    Friend WithEvents CmdGE As System.Windows.Forms.Button
    Friend WithEvents CmdE As System.Windows.Forms.Button
    Friend WithEvents CmdLE As System.Windows.Forms.Button
    Friend WithEvents CmdL As System.Windows.Forms.Button
    Friend WithEvents CmdNOT As System.Windows.Forms.Button
    Friend WithEvents CmdXOR As System.Windows.Forms.Button
    Friend WithEvents CmdOR As System.Windows.Forms.Button
    Friend WithEvents CmdAND As System.Windows.Forms.Button
    Friend WithEvents CmdIF As System.Windows.Forms.Button
    Friend WithEvents CmdA As System.Windows.Forms.Button
    Friend WithEvents CmdD As System.Windows.Forms.Button
    Friend WithEvents CmdC As System.Windows.Forms.Button
    Friend WithEvents CmdB As System.Windows.Forms.Button
    Friend WithEvents CmdASIN As System.Windows.Forms.Button
    Friend WithEvents CmdACOS As System.Windows.Forms.Button
    Friend WithEvents CmdATAN As System.Windows.Forms.Button
    Friend WithEvents CmdLeft As System.Windows.Forms.Button
    Friend WithEvents CmdRight As System.Windows.Forms.Button
    Friend WithEvents CmdNE As System.Windows.Forms.Button
    Friend WithEvents CmdFloor As System.Windows.Forms.Button
    Friend WithEvents CmdRound As System.Windows.Forms.Button
    Friend WithEvents CmdCeiling As System.Windows.Forms.Button
    Friend WithEvents CmdMax As System.Windows.Forms.Button
    Friend WithEvents CmdMin As System.Windows.Forms.Button
    Friend WithEvents CmdLog As System.Windows.Forms.Button
    Friend WithEvents CmdLog10 As System.Windows.Forms.Button
    Friend WithEvents CmdLn As System.Windows.Forms.Button
    Friend WithEvents CmdExp As System.Windows.Forms.Button
    Friend WithEvents CmdAVG As System.Windows.Forms.Button
    Friend WithEvents CmdSUM As System.Windows.Forms.Button
    Friend WithEvents CmdABS As System.Windows.Forms.Button
    Friend WithEvents CmdDelimiter As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents CmdPi As System.Windows.Forms.Button
    Friend WithEvents CmdRad As System.Windows.Forms.Button
    Friend WithEvents CmdSqrt As System.Windows.Forms.Button
    Friend WithEvents CmdSqr As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CmdNoData As System.Windows.Forms.Button
    Friend WithEvents CmdHelp As System.Windows.Forms.Button
    Friend WithEvents LabNoData As System.Windows.Forms.Label
    Friend WithEvents CmdViewLog As System.Windows.Forms.Button
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
End Class
