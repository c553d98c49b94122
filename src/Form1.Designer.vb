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

    Friend WithEvents oProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lbAllFolders As System.Windows.Forms.ListBox
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.oProgress = New System.Windows.Forms.ProgressBar
        Me.lblFile = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.lbAllFolders = New System.Windows.Forms.ListBox
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'oProgress
        '
        Me.oProgress.Anchor = (((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.oProgress.Location = New System.Drawing.Point(8, 304)
        Me.oProgress.Name = "oProgress"
        Me.oProgress.Size = New System.Drawing.Size(664, 8)
        Me.oProgress.TabIndex = 11
        '
        'lblFile
        '
        Me.lblFile.Anchor = (((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.lblFile.Location = New System.Drawing.Point(8, 248)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(664, 48)
        Me.lblFile.TabIndex = 10
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.Anchor = ((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.Location = New System.Drawing.Point(8, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(664, 224)
        Me.ListView1.TabIndex = 9
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Datei"
        Me.ColumnHeader1.Width = 176
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Eigentümer"
        Me.ColumnHeader2.Width = 93
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "CheckSum"
        '
        'lbAllFolders
        '
        Me.lbAllFolders.Location = New System.Drawing.Point(432, 320)
        Me.lbAllFolders.Name = "lbAllFolders"
        Me.lbAllFolders.Size = New System.Drawing.Size(120, 95)
        Me.lbAllFolders.TabIndex = 12
        Me.lbAllFolders.Visible = False
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Größe"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 341)
        Me.Controls.Add(Me.lbAllFolders)
        Me.Controls.Add(Me.oProgress)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "Form1"
        Me.Text = "DoubleCheck"
        Me.ResumeLayout(False)

    End Sub

End Class
