Namespace Nordatix.MiniFramework.Windows.ProgressBar
Partial Class ProgressDialog
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.pbar = New System.Windows.Forms.ProgressBar()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pbar
        '
        Me.pbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbar.Location = New System.Drawing.Point(0, 0)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(294, 23)
        Me.pbar.TabIndex = 0
        '
        'btnStop
        '
        Me.btnStop.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnStop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(0, 22)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(294, 23)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = ""
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'ProgressDialog
        '
        Me.AcceptButton = Me.btnStop
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnStop
        Me.ClientSize = New System.Drawing.Size(294, 45)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.pbar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        AddHandler Me.FormClosing, AddressOf Me.ProgressDialog_FormClosing
        AddHandler Me.Load, AddressOf Me.ProgressDialog_Load
        Me.ResumeLayout(False)

    End Sub

#End Region
    Private pbar As System.Windows.Forms.ProgressBar
    Private btnStop As System.Windows.Forms.Button
End Class
End Namespace
