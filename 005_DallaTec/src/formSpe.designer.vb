<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class formSpe
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdVersion = New System.Windows.Forms.Button()
        Me.picScrollBase = New System.Windows.Forms.Panel()
        Me.picScrollData = New System.Windows.Forms.Panel()
        Me._Panel_0 = New System.Windows.Forms.Panel()
        Me._cmd_0 = New System.Windows.Forms.Button()
        Me._cboText_0 = New System.Windows.Forms.ComboBox()
        Me._fra_0 = New System.Windows.Forms.GroupBox()
        Me._lst_0 = New System.Windows.Forms.ListBox()
        Me._txt_0 = New System.Windows.Forms.TextBox()
        Me._cboList_0 = New System.Windows.Forms.ComboBox()
        Me._chk_0 = New System.Windows.Forms.CheckBox()
        Me._lbl_0 = New System.Windows.Forms.Label()
        Me._lblHip_0 = New System.Windows.Forms.Label()
        Me._lblFraTitle_0 = New System.Windows.Forms.Label()
        Me._lblHead_0 = New System.Windows.Forms.Label()
        Me._lblInfo1_0 = New System.Windows.Forms.Label()
        Me._lblTitle_0 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cboList = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cboText = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.chk = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmd = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lbl = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblFraTitle = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblHead = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblHip = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblInfo1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblTitle = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lst = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me.txt = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picScrollBase.SuspendLayout()
        Me.picScrollData.SuspendLayout()
        CType(Me.cboList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFraTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblHead, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblHip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblInfo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdVersion
        '
        Me.cmdVersion.BackColor = System.Drawing.SystemColors.Control
        Me.cmdVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdVersion.Location = New System.Drawing.Point(8, 396)
        Me.cmdVersion.Name = "cmdVersion"
        Me.cmdVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdVersion.Size = New System.Drawing.Size(81, 25)
        Me.cmdVersion.TabIndex = 12
        Me.cmdVersion.Text = "バージョン..."
        Me.cmdVersion.UseVisualStyleBackColor = False
        Me.cmdVersion.Visible = False
        '
        'picScrollBase
        '
        Me.picScrollBase.AutoScroll = True
        Me.picScrollBase.BackColor = System.Drawing.SystemColors.Control
        Me.picScrollBase.Controls.Add(Me.picScrollData)
        Me.picScrollBase.Cursor = System.Windows.Forms.Cursors.Default
        Me.picScrollBase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picScrollBase.Location = New System.Drawing.Point(0, 0)
        Me.picScrollBase.Name = "picScrollBase"
        Me.picScrollBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picScrollBase.Size = New System.Drawing.Size(549, 385)
        Me.picScrollBase.TabIndex = 2
        '
        'picScrollData
        '
        Me.picScrollData.BackColor = System.Drawing.SystemColors.Control
        Me.picScrollData.Controls.Add(Me._Panel_0)
        Me.picScrollData.Controls.Add(Me._cmd_0)
        Me.picScrollData.Controls.Add(Me._cboText_0)
        Me.picScrollData.Controls.Add(Me._fra_0)
        Me.picScrollData.Controls.Add(Me._lst_0)
        Me.picScrollData.Controls.Add(Me._txt_0)
        Me.picScrollData.Controls.Add(Me._cboList_0)
        Me.picScrollData.Controls.Add(Me._chk_0)
        Me.picScrollData.Controls.Add(Me._lbl_0)
        Me.picScrollData.Controls.Add(Me._lblHip_0)
        Me.picScrollData.Controls.Add(Me._lblFraTitle_0)
        Me.picScrollData.Controls.Add(Me._lblHead_0)
        Me.picScrollData.Controls.Add(Me._lblInfo1_0)
        Me.picScrollData.Controls.Add(Me._lblTitle_0)
        Me.picScrollData.Cursor = System.Windows.Forms.Cursors.Default
        Me.picScrollData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picScrollData.Location = New System.Drawing.Point(0, 0)
        Me.picScrollData.Name = "picScrollData"
        Me.picScrollData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picScrollData.Size = New System.Drawing.Size(567, 385)
        Me.picScrollData.TabIndex = 3
        '
        '_Panel_0
        '
        Me._Panel_0.Location = New System.Drawing.Point(56, 263)
        Me._Panel_0.Name = "_Panel_0"
        Me._Panel_0.Size = New System.Drawing.Size(214, 50)
        Me._Panel_0.TabIndex = 19
        Me._Panel_0.Visible = False
        '
        '_cmd_0
        '
        Me._cmd_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmd_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmd_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._cmd_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd.SetIndex(Me._cmd_0, CType(0, Short))
        Me._cmd_0.Location = New System.Drawing.Point(184, 212)
        Me._cmd_0.Name = "_cmd_0"
        Me._cmd_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmd_0.Size = New System.Drawing.Size(161, 19)
        Me._cmd_0.TabIndex = 10
        Me._cmd_0.UseVisualStyleBackColor = False
        Me._cmd_0.Visible = False
        '
        '_cboText_0
        '
        Me._cboText_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboText_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboText_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._cboText_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboText_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboText.SetIndex(Me._cboText_0, CType(0, Short))
        Me._cboText_0.Location = New System.Drawing.Point(184, 96)
        Me._cboText_0.Name = "_cboText_0"
        Me._cboText_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboText_0.Size = New System.Drawing.Size(161, 20)
        Me._cboText_0.TabIndex = 9
        Me._cboText_0.Visible = False
        '
        '_fra_0
        '
        Me._fra_0.BackColor = System.Drawing.SystemColors.Control
        Me._fra_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._fra_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._fra_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fra_0.Location = New System.Drawing.Point(4, 8)
        Me._fra_0.Name = "_fra_0"
        Me._fra_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fra_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fra_0.Size = New System.Drawing.Size(537, 57)
        Me._fra_0.TabIndex = 8
        Me._fra_0.TabStop = False
        Me._fra_0.Visible = False
        '
        '_lst_0
        '
        Me._lst_0.BackColor = System.Drawing.SystemColors.Window
        Me._lst_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lst_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lst_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst.SetIndex(Me._lst_0, CType(0, Short))
        Me._lst_0.ItemHeight = 12
        Me._lst_0.Location = New System.Drawing.Point(184, 120)
        Me._lst_0.Name = "_lst_0"
        Me._lst_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lst_0.Size = New System.Drawing.Size(161, 16)
        Me._lst_0.TabIndex = 7
        Me._lst_0.Visible = False
        '
        '_txt_0
        '
        Me._txt_0.AcceptsReturn = True
        Me._txt_0.BackColor = System.Drawing.SystemColors.Window
        Me._txt_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txt_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txt_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txt_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txt.SetIndex(Me._txt_0, CType(0, Short))
        Me._txt_0.Location = New System.Drawing.Point(184, 140)
        Me._txt_0.MaxLength = 0
        Me._txt_0.Name = "_txt_0"
        Me._txt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txt_0.Size = New System.Drawing.Size(161, 19)
        Me._txt_0.TabIndex = 6
        Me._txt_0.Visible = False
        '
        '_cboList_0
        '
        Me._cboList_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboList_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboList_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._cboList_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboList.SetIndex(Me._cboList_0, CType(0, Short))
        Me._cboList_0.Location = New System.Drawing.Point(184, 72)
        Me._cboList_0.Name = "_cboList_0"
        Me._cboList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboList_0.Size = New System.Drawing.Size(161, 20)
        Me._cboList_0.TabIndex = 5
        Me._cboList_0.Visible = False
        '
        '_chk_0
        '
        Me._chk_0.AutoSize = True
        Me._chk_0.BackColor = System.Drawing.SystemColors.Control
        Me._chk_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chk_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chk_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk.SetIndex(Me._chk_0, CType(0, Short))
        Me._chk_0.Location = New System.Drawing.Point(184, 188)
        Me._chk_0.Name = "_chk_0"
        Me._chk_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chk_0.Size = New System.Drawing.Size(15, 14)
        Me._chk_0.TabIndex = 4
        Me._chk_0.UseVisualStyleBackColor = False
        Me._chk_0.Visible = False
        '
        '_lbl_0
        '
        Me._lbl_0.BackColor = System.Drawing.Color.Transparent
        Me._lbl_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.SetIndex(Me._lbl_0, CType(0, Short))
        Me._lbl_0.Location = New System.Drawing.Point(184, 164)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(161, 17)
        Me._lbl_0.TabIndex = 16
        Me._lbl_0.UseMnemonic = False
        Me._lbl_0.Visible = False
        '
        '_lblHip_0
        '
        Me._lblHip_0.AutoSize = True
        Me._lblHip_0.BackColor = System.Drawing.Color.Transparent
        Me._lblHip_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHip_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblHip_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHip.SetIndex(Me._lblHip_0, CType(0, Short))
        Me._lblHip_0.Location = New System.Drawing.Point(348, 76)
        Me._lblHip_0.Name = "_lblHip_0"
        Me._lblHip_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHip_0.Size = New System.Drawing.Size(0, 12)
        Me._lblHip_0.TabIndex = 18
        Me._lblHip_0.UseMnemonic = False
        Me._lblHip_0.Visible = False
        '
        '_lblFraTitle_0
        '
        Me._lblFraTitle_0.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me._lblFraTitle_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFraTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFraTitle_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblFraTitle_0.ForeColor = System.Drawing.SystemColors.Window
        Me.lblFraTitle.SetIndex(Me._lblFraTitle_0, CType(0, Short))
        Me._lblFraTitle_0.Location = New System.Drawing.Point(36, 72)
        Me._lblFraTitle_0.Name = "_lblFraTitle_0"
        Me._lblFraTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFraTitle_0.Size = New System.Drawing.Size(145, 17)
        Me._lblFraTitle_0.TabIndex = 17
        Me._lblFraTitle_0.UseMnemonic = False
        Me._lblFraTitle_0.Visible = False
        '
        '_lblHead_0
        '
        Me._lblHead_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._lblHead_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblHead_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHead_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblHead_0.ForeColor = System.Drawing.SystemColors.Window
        Me.lblHead.SetIndex(Me._lblHead_0, CType(0, Short))
        Me._lblHead_0.Location = New System.Drawing.Point(4, 72)
        Me._lblHead_0.Name = "_lblHead_0"
        Me._lblHead_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHead_0.Size = New System.Drawing.Size(29, 17)
        Me._lblHead_0.TabIndex = 15
        Me._lblHead_0.UseMnemonic = False
        Me._lblHead_0.Visible = False
        '
        '_lblInfo1_0
        '
        Me._lblInfo1_0.AutoSize = True
        Me._lblInfo1_0.BackColor = System.Drawing.Color.Transparent
        Me._lblInfo1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblInfo1_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblInfo1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo1.SetIndex(Me._lblInfo1_0, CType(0, Short))
        Me._lblInfo1_0.Location = New System.Drawing.Point(400, 76)
        Me._lblInfo1_0.Name = "_lblInfo1_0"
        Me._lblInfo1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblInfo1_0.Size = New System.Drawing.Size(0, 12)
        Me._lblInfo1_0.TabIndex = 14
        Me._lblInfo1_0.UseMnemonic = False
        Me._lblInfo1_0.Visible = False
        '
        '_lblTitle_0
        '
        Me._lblTitle_0.BackColor = System.Drawing.Color.Transparent
        Me._lblTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTitle_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblTitle_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.SetIndex(Me._lblTitle_0, CType(0, Short))
        Me._lblTitle_0.Location = New System.Drawing.Point(36, 92)
        Me._lblTitle_0.Name = "_lblTitle_0"
        Me._lblTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTitle_0.Size = New System.Drawing.Size(145, 36)
        Me._lblTitle_0.TabIndex = 13
        Me._lblTitle_0.UseMnemonic = False
        Me._lblTitle_0.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(388, 396)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(476, 396)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'formSpe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(566, 430)
        Me.Controls.Add(Me.cmdVersion)
        Me.Controls.Add(Me.picScrollBase)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(2, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formSpe"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.picScrollBase.ResumeLayout(False)
        Me.picScrollData.ResumeLayout(False)
        Me.picScrollData.PerformLayout()
        CType(Me.cboList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFraTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblHead, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblHip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblInfo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents _Panel_0 As System.Windows.Forms.Panel
End Class
