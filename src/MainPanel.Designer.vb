<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainPanel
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
        Me.lvDiff = New System.Windows.Forms.ListView()
        Me.lvNew = New System.Windows.Forms.ListView()
        Me.lblDiff = New System.Windows.Forms.Label()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.lblGone = New System.Windows.Forms.Label()
        Me.lvGone = New System.Windows.Forms.ListView()
        Me.lblICAO_Changed = New System.Windows.Forms.Label()
        Me.lvICAO_Changed = New System.Windows.Forms.ListView()
        Me.lblBase = New System.Windows.Forms.Label()
        Me.lblUpGrade = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.rbBase_FSX = New System.Windows.Forms.RadioButton()
        Me.rbBase_FS9 = New System.Windows.Forms.RadioButton()
        Me.gbUpgrade = New System.Windows.Forms.GroupBox()
        Me.rbUpgrade_PV5 = New System.Windows.Forms.RadioButton()
        Me.rbUpgrade_FSX = New System.Windows.Forms.RadioButton()
        Me.gbSource.SuspendLayout()
        Me.gbUpgrade.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvDiff
        '
        Me.lvDiff.HideSelection = False
        Me.lvDiff.Location = New System.Drawing.Point(12, 597)
        Me.lvDiff.Name = "lvDiff"
        Me.lvDiff.Size = New System.Drawing.Size(938, 180)
        Me.lvDiff.TabIndex = 0
        Me.lvDiff.UseCompatibleStateImageBehavior = False
        '
        'lvNew
        '
        Me.lvNew.HideSelection = False
        Me.lvNew.Location = New System.Drawing.Point(67, 198)
        Me.lvNew.Name = "lvNew"
        Me.lvNew.Size = New System.Drawing.Size(822, 164)
        Me.lvNew.TabIndex = 1
        Me.lvNew.UseCompatibleStateImageBehavior = False
        '
        'lblDiff
        '
        Me.lblDiff.AutoSize = True
        Me.lblDiff.Location = New System.Drawing.Point(385, 581)
        Me.lblDiff.Name = "lblDiff"
        Me.lblDiff.Size = New System.Drawing.Size(47, 13)
        Me.lblDiff.TabIndex = 2
        Me.lblDiff.Text = "Different"
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.Location = New System.Drawing.Point(427, 182)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(29, 13)
        Me.lblNew.TabIndex = 3
        Me.lblNew.Text = "New"
        '
        'lblGone
        '
        Me.lblGone.AutoSize = True
        Me.lblGone.Location = New System.Drawing.Point(412, 381)
        Me.lblGone.Name = "lblGone"
        Me.lblGone.Size = New System.Drawing.Size(44, 13)
        Me.lblGone.TabIndex = 5
        Me.lblGone.Text = "Deleted"
        '
        'lvGone
        '
        Me.lvGone.HideSelection = False
        Me.lvGone.Location = New System.Drawing.Point(67, 397)
        Me.lvGone.Name = "lvGone"
        Me.lvGone.Size = New System.Drawing.Size(822, 166)
        Me.lvGone.TabIndex = 4
        Me.lvGone.UseCompatibleStateImageBehavior = False
        '
        'lblICAO_Changed
        '
        Me.lblICAO_Changed.AutoSize = True
        Me.lblICAO_Changed.Location = New System.Drawing.Point(403, 9)
        Me.lblICAO_Changed.Name = "lblICAO_Changed"
        Me.lblICAO_Changed.Size = New System.Drawing.Size(78, 13)
        Me.lblICAO_Changed.TabIndex = 7
        Me.lblICAO_Changed.Text = "ICAO Changed"
        '
        'lvICAO_Changed
        '
        Me.lvICAO_Changed.HideSelection = False
        Me.lvICAO_Changed.Location = New System.Drawing.Point(388, 25)
        Me.lvICAO_Changed.Name = "lvICAO_Changed"
        Me.lvICAO_Changed.Size = New System.Drawing.Size(162, 142)
        Me.lvICAO_Changed.TabIndex = 6
        Me.lvICAO_Changed.UseCompatibleStateImageBehavior = False
        '
        'lblBase
        '
        Me.lblBase.AutoSize = True
        Me.lblBase.Location = New System.Drawing.Point(185, 56)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(31, 13)
        Me.lblBase.TabIndex = 8
        Me.lblBase.Text = "Base"
        '
        'lblUpGrade
        '
        Me.lblUpGrade.AutoSize = True
        Me.lblUpGrade.Location = New System.Drawing.Point(692, 56)
        Me.lblUpGrade.Name = "lblUpGrade"
        Me.lblUpGrade.Size = New System.Drawing.Size(48, 13)
        Me.lblUpGrade.TabIndex = 9
        Me.lblUpGrade.Text = "Upgrade"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(356, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(8, 8)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'gbSource
        '
        Me.gbSource.Controls.Add(Me.rbBase_FSX)
        Me.gbSource.Controls.Add(Me.rbBase_FS9)
        Me.gbSource.Location = New System.Drawing.Point(121, 72)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(166, 49)
        Me.gbSource.TabIndex = 11
        Me.gbSource.TabStop = False
        '
        'rbBase_FSX
        '
        Me.rbBase_FSX.AutoSize = True
        Me.rbBase_FSX.Location = New System.Drawing.Point(81, 19)
        Me.rbBase_FSX.Name = "rbBase_FSX"
        Me.rbBase_FSX.Size = New System.Drawing.Size(74, 17)
        Me.rbBase_FSX.TabIndex = 1
        Me.rbBase_FSX.TabStop = True
        Me.rbBase_FSX.Text = "FSX->PV4"
        Me.rbBase_FSX.UseVisualStyleBackColor = True
        '
        'rbBase_FS9
        '
        Me.rbBase_FS9.AutoSize = True
        Me.rbBase_FS9.Location = New System.Drawing.Point(18, 19)
        Me.rbBase_FS9.Name = "rbBase_FS9"
        Me.rbBase_FS9.Size = New System.Drawing.Size(44, 17)
        Me.rbBase_FS9.TabIndex = 0
        Me.rbBase_FS9.TabStop = True
        Me.rbBase_FS9.Text = "FS9"
        Me.rbBase_FS9.UseVisualStyleBackColor = True
        '
        'gbUpgrade
        '
        Me.gbUpgrade.Controls.Add(Me.rbUpgrade_PV5)
        Me.gbUpgrade.Controls.Add(Me.rbUpgrade_FSX)
        Me.gbUpgrade.Location = New System.Drawing.Point(641, 72)
        Me.gbUpgrade.Name = "gbUpgrade"
        Me.gbUpgrade.Size = New System.Drawing.Size(161, 49)
        Me.gbUpgrade.TabIndex = 12
        Me.gbUpgrade.TabStop = False
        '
        'rbUpgrade_PV5
        '
        Me.rbUpgrade_PV5.AutoSize = True
        Me.rbUpgrade_PV5.Location = New System.Drawing.Point(108, 19)
        Me.rbUpgrade_PV5.Name = "rbUpgrade_PV5"
        Me.rbUpgrade_PV5.Size = New System.Drawing.Size(45, 17)
        Me.rbUpgrade_PV5.TabIndex = 2
        Me.rbUpgrade_PV5.TabStop = True
        Me.rbUpgrade_PV5.Text = "PV5"
        Me.rbUpgrade_PV5.UseVisualStyleBackColor = True
        '
        'rbUpgrade_FSX
        '
        Me.rbUpgrade_FSX.AutoSize = True
        Me.rbUpgrade_FSX.Location = New System.Drawing.Point(14, 19)
        Me.rbUpgrade_FSX.Name = "rbUpgrade_FSX"
        Me.rbUpgrade_FSX.Size = New System.Drawing.Size(74, 17)
        Me.rbUpgrade_FSX.TabIndex = 1
        Me.rbUpgrade_FSX.TabStop = True
        Me.rbUpgrade_FSX.Text = "FSX->PV4"
        Me.rbUpgrade_FSX.UseVisualStyleBackColor = True
        '
        'MainPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 789)
        Me.Controls.Add(Me.gbUpgrade)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblUpGrade)
        Me.Controls.Add(Me.lblBase)
        Me.Controls.Add(Me.lblICAO_Changed)
        Me.Controls.Add(Me.lvICAO_Changed)
        Me.Controls.Add(Me.lblGone)
        Me.Controls.Add(Me.lvGone)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.lblDiff)
        Me.Controls.Add(Me.lvNew)
        Me.Controls.Add(Me.lvDiff)
        Me.Name = "MainPanel"
        Me.Text = "Form1"
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.gbUpgrade.ResumeLayout(False)
        Me.gbUpgrade.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvDiff As System.Windows.Forms.ListView
    Friend WithEvents lvNew As System.Windows.Forms.ListView
    Friend WithEvents lblDiff As System.Windows.Forms.Label
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents lblGone As System.Windows.Forms.Label
    Friend WithEvents lvGone As System.Windows.Forms.ListView
    Friend WithEvents lblICAO_Changed As System.Windows.Forms.Label
    Friend WithEvents lvICAO_Changed As System.Windows.Forms.ListView
    Friend WithEvents lblBase As System.Windows.Forms.Label
    Friend WithEvents lblUpGrade As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gbSource As System.Windows.Forms.GroupBox
    Friend WithEvents rbBase_FSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbBase_FS9 As System.Windows.Forms.RadioButton
    Friend WithEvents gbUpgrade As System.Windows.Forms.GroupBox
    Friend WithEvents rbUpgrade_PV5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbUpgrade_FSX As System.Windows.Forms.RadioButton

End Class
