<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fbd = New System.Windows.Forms.FolderBrowserDialog
        Me.lstInFiles = New System.Windows.Forms.ListBox
        Me.ofd = New System.Windows.Forms.OpenFileDialog
        Me.txtOutFile = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnAddFiles = New System.Windows.Forms.Button
        Me.btnRemoveFiles = New System.Windows.Forms.Button
        Me.btnProcess = New System.Windows.Forms.Button
        Me.txtOutputWindow = New System.Windows.Forms.TextBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'fbd
        '
        Me.fbd.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'lstInFiles
        '
        Me.lstInFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInFiles.FormattingEnabled = True
        Me.lstInFiles.ItemHeight = 18
        Me.lstInFiles.Location = New System.Drawing.Point(31, 26)
        Me.lstInFiles.Name = "lstInFiles"
        Me.lstInFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstInFiles.Size = New System.Drawing.Size(451, 148)
        Me.lstInFiles.Sorted = True
        Me.lstInFiles.TabIndex = 0
        '
        'ofd
        '
        Me.ofd.FileName = "OpenFileDialog1"
        '
        'txtOutFile
        '
        Me.txtOutFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutFile.Location = New System.Drawing.Point(31, 215)
        Me.txtOutFile.Name = "txtOutFile"
        Me.txtOutFile.Size = New System.Drawing.Size(451, 24)
        Me.txtOutFile.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Output file"
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Location = New System.Drawing.Point(509, 26)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(111, 40)
        Me.btnAddFiles.TabIndex = 5
        Me.btnAddFiles.Text = "Add Files"
        Me.btnAddFiles.UseVisualStyleBackColor = True
        '
        'btnRemoveFiles
        '
        Me.btnRemoveFiles.Location = New System.Drawing.Point(509, 72)
        Me.btnRemoveFiles.Name = "btnRemoveFiles"
        Me.btnRemoveFiles.Size = New System.Drawing.Size(111, 37)
        Me.btnRemoveFiles.TabIndex = 6
        Me.btnRemoveFiles.Text = "Remove Files"
        Me.btnRemoveFiles.UseVisualStyleBackColor = True
        '
        'btnProcess
        '
        Me.btnProcess.Location = New System.Drawing.Point(509, 202)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(111, 37)
        Me.btnProcess.TabIndex = 7
        Me.btnProcess.Text = "Process"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'txtOutputWindow
        '
        Me.txtOutputWindow.Location = New System.Drawing.Point(31, 268)
        Me.txtOutputWindow.Multiline = True
        Me.txtOutputWindow.Name = "txtOutputWindow"
        Me.txtOutputWindow.ReadOnly = True
        Me.txtOutputWindow.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutputWindow.Size = New System.Drawing.Size(589, 166)
        Me.txtOutputWindow.TabIndex = 8
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(509, 137)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(111, 37)
        Me.btnClear.TabIndex = 9
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 446)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtOutputWindow)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.btnRemoveFiles)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtOutFile)
        Me.Controls.Add(Me.lstInFiles)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fbd As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lstInFiles As System.Windows.Forms.ListBox
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtOutFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAddFiles As System.Windows.Forms.Button
    Friend WithEvents btnRemoveFiles As System.Windows.Forms.Button
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents txtOutputWindow As System.Windows.Forms.TextBox
    Friend WithEvents btnClear As System.Windows.Forms.Button

End Class
