<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.cmdGo = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSource = New System.Windows.Forms.Button
        Me.cmdAbort = New System.Windows.Forms.Button
        Me.labSource = New System.Windows.Forms.Label
        Me.labDest = New System.Windows.Forms.Label
        Me.cmdDest = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.labMode = New System.Windows.Forms.Label
        Me.tbMode = New System.Windows.Forms.TrackBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.labProg = New System.Windows.Forms.Label
        Me.ofdSource = New System.Windows.Forms.OpenFileDialog
        Me.fbdDest = New System.Windows.Forms.FolderBrowserDialog
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtBaseName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        CType(Me.tbMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdGo
        '
        Me.cmdGo.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGo.Location = New System.Drawing.Point(12, 168)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(427, 40)
        Me.cmdGo.TabIndex = 0
        Me.cmdGo.Text = "GO!"
        Me.cmdGo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Source :"
        '
        'cmdSource
        '
        Me.cmdSource.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSource.Location = New System.Drawing.Point(460, 8)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdSource.Size = New System.Drawing.Size(106, 20)
        Me.cmdSource.TabIndex = 3
        Me.cmdSource.Text = "Browse"
        Me.cmdSource.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSource.UseVisualStyleBackColor = True
        '
        'cmdAbort
        '
        Me.cmdAbort.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.Location = New System.Drawing.Point(12, 168)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(427, 40)
        Me.cmdAbort.TabIndex = 4
        Me.cmdAbort.Text = "Abort!"
        Me.cmdAbort.UseVisualStyleBackColor = True
        Me.cmdAbort.Visible = False
        '
        'labSource
        '
        Me.labSource.BackColor = System.Drawing.SystemColors.Window
        Me.labSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labSource.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSource.Location = New System.Drawing.Point(134, 9)
        Me.labSource.Name = "labSource"
        Me.labSource.Size = New System.Drawing.Size(305, 20)
        Me.labSource.TabIndex = 5
        '
        'labDest
        '
        Me.labDest.BackColor = System.Drawing.SystemColors.Window
        Me.labDest.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labDest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDest.Location = New System.Drawing.Point(134, 43)
        Me.labDest.Name = "labDest"
        Me.labDest.Size = New System.Drawing.Size(305, 20)
        Me.labDest.TabIndex = 8
        '
        'cmdDest
        '
        Me.cmdDest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDest.Location = New System.Drawing.Point(460, 42)
        Me.cmdDest.Name = "cmdDest"
        Me.cmdDest.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdDest.Size = New System.Drawing.Size(106, 20)
        Me.cmdDest.TabIndex = 7
        Me.cmdDest.Text = "Browse"
        Me.cmdDest.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDest.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 24)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Destination Path :"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.labMode)
        Me.Panel1.Controls.Add(Me.tbMode)
        Me.Panel1.Location = New System.Drawing.Point(15, 110)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(550, 49)
        Me.Panel1.TabIndex = 9
        '
        'labMode
        '
        Me.labMode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labMode.Location = New System.Drawing.Point(429, 3)
        Me.labMode.Name = "labMode"
        Me.labMode.Size = New System.Drawing.Size(118, 42)
        Me.labMode.TabIndex = 1
        Me.labMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbMode
        '
        Me.tbMode.LargeChange = 1
        Me.tbMode.Location = New System.Drawing.Point(3, 3)
        Me.tbMode.Maximum = 13
        Me.tbMode.Minimum = 1
        Me.tbMode.Name = "tbMode"
        Me.tbMode.Size = New System.Drawing.Size(420, 45)
        Me.tbMode.TabIndex = 0
        Me.tbMode.Value = 12
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.labProg)
        Me.Panel2.Location = New System.Drawing.Point(452, 168)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(113, 39)
        Me.Panel2.TabIndex = 10
        '
        'labProg
        '
        Me.labProg.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labProg.Location = New System.Drawing.Point(7, 4)
        Me.labProg.Name = "labProg"
        Me.labProg.Size = New System.Drawing.Size(94, 30)
        Me.labProg.TabIndex = 0
        Me.labProg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ofdSource
        '
        Me.ofdSource.FileName = "OpenFileDialog1"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 24)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Base Name :"
        '
        'txtBaseName
        '
        Me.txtBaseName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBaseName.Location = New System.Drawing.Point(137, 79)
        Me.txtBaseName.Name = "txtBaseName"
        Me.txtBaseName.Size = New System.Drawing.Size(298, 13)
        Me.txtBaseName.TabIndex = 12
        Me.txtBaseName.Text = "Image"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(134, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(305, 20)
        Me.Label2.TabIndex = 13
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 220)
        Me.Controls.Add(Me.txtBaseName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.labDest)
        Me.Controls.Add(Me.cmdDest)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.labSource)
        Me.Controls.Add(Me.cmdSource)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdGo)
        Me.Controls.Add(Me.cmdAbort)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "VOB Frame Extractor"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.tbMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdSource As System.Windows.Forms.Button
    Friend WithEvents cmdAbort As System.Windows.Forms.Button
    Friend WithEvents labSource As System.Windows.Forms.Label
    Friend WithEvents labDest As System.Windows.Forms.Label
    Friend WithEvents cmdDest As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tbMode As System.Windows.Forms.TrackBar
    Friend WithEvents labMode As System.Windows.Forms.Label
    Friend WithEvents ofdSource As System.Windows.Forms.OpenFileDialog
    Friend WithEvents fbdDest As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBaseName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents labProg As System.Windows.Forms.Label

End Class
