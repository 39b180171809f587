<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchemes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstCommands As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstCategories As System.Windows.Forms.ListBox
    Friend WithEvents cboSchemes As ComboWLine
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cboSchemesSorted As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstRightClickCommands As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lstRightClickCategories As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lstCommands = New System.Windows.Forms.CheckedListBox
        Me.lstCategories = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lstRightClickCommands = New System.Windows.Forms.CheckedListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lstRightClickCategories = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cboSchemes = New ComboWLine
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cboSchemesSorted = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 512)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Scheme:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstCommands)
        Me.GroupBox3.Controls.Add(Me.lstCategories)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 80)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(352, 208)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Main Menu:"
        '
        'lstCommands
        '
        Me.lstCommands.CheckOnClick = True
        Me.lstCommands.DisplayMember = "NameWoutAmpersand"
        Me.lstCommands.Enabled = False
        Me.lstCommands.Location = New System.Drawing.Point(144, 40)
        Me.lstCommands.Name = "lstCommands"
        Me.lstCommands.Size = New System.Drawing.Size(200, 154)
        Me.lstCommands.Sorted = True
        Me.lstCommands.TabIndex = 1
        Me.lstCommands.ValueMember = "Item"
        '
        'lstCategories
        '
        Me.lstCategories.Enabled = False
        Me.lstCategories.Location = New System.Drawing.Point(8, 40)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(120, 147)
        Me.lstCategories.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Categories:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(144, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Commands:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstRightClickCommands)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.lstRightClickCategories)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 296)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 208)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Other items: right-click menus, buttons, etc."
        '
        'lstRightClickCommands
        '
        Me.lstRightClickCommands.CheckOnClick = True
        Me.lstRightClickCommands.DisplayMember = "Text"
        Me.lstRightClickCommands.Enabled = False
        Me.lstRightClickCommands.Location = New System.Drawing.Point(144, 40)
        Me.lstRightClickCommands.Name = "lstRightClickCommands"
        Me.lstRightClickCommands.Size = New System.Drawing.Size(200, 154)
        Me.lstRightClickCommands.Sorted = True
        Me.lstRightClickCommands.TabIndex = 12
        Me.lstRightClickCommands.ValueMember = "Item"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Categories:"
        '
        'lstRightClickCategories
        '
        Me.lstRightClickCategories.Enabled = False
        Me.lstRightClickCategories.Location = New System.Drawing.Point(8, 40)
        Me.lstRightClickCategories.Name = "lstRightClickCategories"
        Me.lstRightClickCategories.Size = New System.Drawing.Size(120, 147)
        Me.lstRightClickCategories.Sorted = True
        Me.lstRightClickCategories.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(144, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Commands:"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.Location = New System.Drawing.Point(280, 24)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(72, 21)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(280, 56)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 21)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(16, 40)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(144, 20)
        Me.txtName.TabIndex = 5
        Me.txtName.Text = ""
        '
        'cboSchemes
        '
        Me.cboSchemes.BackColor = System.Drawing.SystemColors.Window
        Me.cboSchemes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cboSchemes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchemes.Location = New System.Drawing.Point(72, 12)
        Me.cboSchemes.Name = "cboSchemes"
        Me.cboSchemes.Size = New System.Drawing.Size(144, 21)
        Me.cboSchemes.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(392, 24)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(392, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'cboSchemesSorted
        '
        Me.cboSchemesSorted.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchemesSorted.Location = New System.Drawing.Point(400, 312)
        Me.cboSchemesSorted.Name = "cboSchemesSorted"
        Me.cboSchemesSorted.Size = New System.Drawing.Size(64, 21)
        Me.cboSchemesSorted.Sorted = True
        Me.cboSchemesSorted.TabIndex = 5
        Me.cboSchemesSorted.Visible = False
        '
        'frmSchemes
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(464, 536)
        Me.Controls.Add(Me.cboSchemesSorted)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cboSchemes)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchemes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manage schemes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
