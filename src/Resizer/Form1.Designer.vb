Namespace Resizer
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents TextBoxFileList As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCompression As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWidth As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxHeight As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSelectFiles As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelCurrentWork As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBoxWidth = New System.Windows.Forms.TextBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ButtonSelectFiles = New System.Windows.Forms.Button
        Me.TextBoxFileList = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxHeight = New System.Windows.Forms.TextBox
        Me.TextBoxCompression = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxFilename = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.LabelCurrentWork = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TextBoxWidth
        '
        Me.TextBoxWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxWidth.Location = New System.Drawing.Point(160, 40)
        Me.TextBoxWidth.Name = "TextBoxWidth"
        Me.TextBoxWidth.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.TextBoxWidth.Size = New System.Drawing.Size(40, 13)
        Me.TextBoxWidth.TabIndex = 0
        Me.TextBoxWidth.Text = "500"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(456, 16)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "Resize"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'ButtonSelectFiles
        '
        Me.ButtonSelectFiles.Location = New System.Drawing.Point(16, 16)
        Me.ButtonSelectFiles.Name = "ButtonSelectFiles"
        Me.ButtonSelectFiles.TabIndex = 3
        Me.ButtonSelectFiles.Text = "Select files"
        '
        'TextBoxFileList
        '
        Me.TextBoxFileList.Location = New System.Drawing.Point(16, 64)
        Me.TextBoxFileList.Multiline = True
        Me.TextBoxFileList.Name = "TextBoxFileList"
        Me.TextBoxFileList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxFileList.Size = New System.Drawing.Size(520, 408)
        Me.TextBoxFileList.TabIndex = 4
        Me.TextBoxFileList.Text = ""
        Me.TextBoxFileList.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "File list:"
        '
        'TextBoxHeight
        '
        Me.TextBoxHeight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxHeight.Location = New System.Drawing.Point(272, 40)
        Me.TextBoxHeight.Name = "TextBoxHeight"
        Me.TextBoxHeight.Size = New System.Drawing.Size(40, 13)
        Me.TextBoxHeight.TabIndex = 7
        Me.TextBoxHeight.Text = "400"
        '
        'TextBoxCompression
        '
        Me.TextBoxCompression.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxCompression.Location = New System.Drawing.Point(392, 40)
        Me.TextBoxCompression.Name = "TextBoxCompression"
        Me.TextBoxCompression.Size = New System.Drawing.Size(32, 13)
        Me.TextBoxCompression.TabIndex = 8
        Me.TextBoxCompression.Text = "75"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(104, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Max width"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(208, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Max height"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(320, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Compression"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(104, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "File prefix"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxFilename.Location = New System.Drawing.Point(160, 16)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.Size = New System.Drawing.Size(264, 13)
        Me.TextBoxFilename.TabIndex = 13
        Me.TextBoxFilename.Text = "Small-"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(400, 528)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "www.harborlane.example"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(16, 480)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(512, 16)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.TabIndex = 15
        '
        'LabelCurrentWork
        '
        Me.LabelCurrentWork.Location = New System.Drawing.Point(16, 504)
        Me.LabelCurrentWork.Name = "LabelCurrentWork"
        Me.LabelCurrentWork.Size = New System.Drawing.Size(512, 16)
        Me.LabelCurrentWork.TabIndex = 16
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(552, 560)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelCurrentWork, Me.ProgressBar, Me.Label6, Me.TextBoxFilename, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.TextBoxCompression, Me.TextBoxHeight, Me.Label1, Me.TextBoxFileList, Me.ButtonSelectFiles, Me.ButtonOK, Me.TextBoxWidth})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(560, 576)
        Me.MinimumSize = New System.Drawing.Size(560, 576)
        Me.Name = "Form1"
        Me.Text = "Harbor Lane Resizer"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
