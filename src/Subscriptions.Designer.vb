Partial Class Subscriptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents listThreads As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents btnDoIt As System.Windows.Forms.Button
    'NOTE: Do not modify the procedure below with the code editor. Use the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Subscriptions))
        Me.Button1 = New System.Windows.Forms.Button
        Me.listThreads = New System.Windows.Forms.CheckedListBox
        Me.btnDoIt = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Slave = New AxSHDocVw.AxWebBrowser
        CType(Me.Slave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(360, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Select All"
        '
        'listThreads
        '
        Me.listThreads.Location = New System.Drawing.Point(8, 40)
        Me.listThreads.Name = "listThreads"
        Me.listThreads.Size = New System.Drawing.Size(456, 244)
        Me.listThreads.TabIndex = 1
        '
        'btnDoIt
        '
        Me.btnDoIt.Location = New System.Drawing.Point(8, 288)
        Me.btnDoIt.Name = "btnDoIt"
        Me.btnDoIt.Size = New System.Drawing.Size(144, 24)
        Me.btnDoIt.TabIndex = 2
        Me.btnDoIt.Text = "Unsubscribe Selection"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Unsubscribe from Threads"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(376, 288)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Cancel"
        '
        'Slave
        '
        Me.Slave.Enabled = True
        Me.Slave.Location = New System.Drawing.Point(168, 288)
        Me.Slave.OcxState = CType(resources.GetObject("Slave.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Slave.Size = New System.Drawing.Size(40, 24)
        Me.Slave.TabIndex = 5
        Me.Slave.Visible = False
        '
        'Subscriptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 326)
        Me.Controls.Add(Me.Slave)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDoIt)
        Me.Controls.Add(Me.listThreads)
        Me.Controls.Add(Me.Button1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Subscriptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Subscriptions"
        CType(Me.Slave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Slave As AxSHDocVw.AxWebBrowser
End Class
