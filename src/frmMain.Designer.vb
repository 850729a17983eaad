<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPathToTheme = New System.Windows.Forms.TextBox
        Me.cmdCreate = New System.Windows.Forms.Button
        Me.txtFlashmenu = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdSelectFlashmenu = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTheme = New System.Windows.Forms.TextBox
        Me.cmdSelectTheme = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPathToMnu = New System.Windows.Forms.TextBox
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.dlgSelectThm = New System.Windows.Forms.OpenFileDialog
        Me.dlgSelectSWF = New System.Windows.Forms.OpenFileDialog
        Me.dlgSavezip = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(333, 153)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 24
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(180, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Path to the Themes"
        '
        'txtPathToTheme
        '
        Me.txtPathToTheme.Location = New System.Drawing.Point(183, 127)
        Me.txtPathToTheme.Name = "txtPathToTheme"
        Me.txtPathToTheme.Size = New System.Drawing.Size(172, 20)
        Me.txtPathToTheme.TabIndex = 22
        Me.txtPathToTheme.Text = "tpa\user\theme"
        '
        'cmdCreate
        '
        Me.cmdCreate.Location = New System.Drawing.Point(5, 153)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(75, 23)
        Me.cmdCreate.TabIndex = 21
        Me.cmdCreate.Text = "Create it!"
        Me.cmdCreate.UseVisualStyleBackColor = True
        '
        'txtFlashmenu
        '
        Me.txtFlashmenu.Location = New System.Drawing.Point(45, 77)
        Me.txtFlashmenu.Name = "txtFlashmenu"
        Me.txtFlashmenu.ReadOnly = True
        Me.txtFlashmenu.Size = New System.Drawing.Size(369, 20)
        Me.txtFlashmenu.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(43, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Flashmenu"
        '
        'cmdSelectFlashmenu
        '
        Me.cmdSelectFlashmenu.Location = New System.Drawing.Point(5, 74)
        Me.cmdSelectFlashmenu.Name = "cmdSelectFlashmenu"
        Me.cmdSelectFlashmenu.Size = New System.Drawing.Size(31, 23)
        Me.cmdSelectFlashmenu.TabIndex = 18
        Me.cmdSelectFlashmenu.Text = "..."
        Me.cmdSelectFlashmenu.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(42, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Theme"
        '
        'txtTheme
        '
        Me.txtTheme.Location = New System.Drawing.Point(45, 23)
        Me.txtTheme.Name = "txtTheme"
        Me.txtTheme.ReadOnly = True
        Me.txtTheme.Size = New System.Drawing.Size(369, 20)
        Me.txtTheme.TabIndex = 13
        '
        'cmdSelectTheme
        '
        Me.cmdSelectTheme.Location = New System.Drawing.Point(5, 20)
        Me.cmdSelectTheme.Name = "cmdSelectTheme"
        Me.cmdSelectTheme.Size = New System.Drawing.Size(31, 23)
        Me.cmdSelectTheme.TabIndex = 15
        Me.cmdSelectTheme.Text = "..."
        Me.cmdSelectTheme.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Path to Flashmenus"
        '
        'txtPathToMnu
        '
        Me.txtPathToMnu.Location = New System.Drawing.Point(5, 127)
        Me.txtPathToMnu.Name = "txtPathToMnu"
        Me.txtPathToMnu.Size = New System.Drawing.Size(172, 20)
        Me.txtPathToMnu.TabIndex = 16
        Me.txtPathToMnu.Text = "tpa\preset\system\desktop\flash"
        '
        'lstLog
        '
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(5, 204)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(409, 186)
        Me.lstLog.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Log"
        '
        'dlgSelectThm
        '
        Me.dlgSelectThm.DefaultExt = "thm"
        Me.dlgSelectThm.FileName = "*.thm"
        Me.dlgSelectThm.Filter = "Sony Ericson Theme (*.thm)|*.thm"
        '
        'dlgSelectSWF
        '
        Me.dlgSelectSWF.DefaultExt = "swf"
        Me.dlgSelectSWF.FileName = "*.swf"
        Me.dlgSelectSWF.Filter = "Sony Ericson Flashmenu (*.swf)|*.swf"
        '
        'dlgSavezip
        '
        Me.dlgSavezip.FileName = "Theme.zip"
        Me.dlgSavezip.Filter = "SeTool-Misc File (*.zip)|*.zip"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 183)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtPathToTheme)
        Me.Controls.Add(Me.cmdCreate)
        Me.Controls.Add(Me.txtFlashmenu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdSelectFlashmenu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTheme)
        Me.Controls.Add(Me.cmdSelectTheme)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPathToMnu)
        Me.Name = "frmMain"
        Me.Text = "Easy Flashmenu V 1.0 Beta - By Ralnono 4 SollaZo.de"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPathToTheme As System.Windows.Forms.TextBox
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents txtFlashmenu As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSelectFlashmenu As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTheme As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectTheme As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPathToMnu As System.Windows.Forms.TextBox
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dlgSelectThm As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSelectSWF As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSavezip As System.Windows.Forms.SaveFileDialog
End Class
