Imports System.Windows.Forms.Form

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_InformationPanelSmall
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_InformationPanelSmall))
        Me.Status_PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Status_Text_Label1 = New System.Windows.Forms.Label()
        Me.Status_PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Status_PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.InfoPanelSmallListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.Status_PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Status_PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Status_PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Status_PictureBox1
        '
        Me.Status_PictureBox1.Image = CType(resources.GetObject("Status_PictureBox1.Image"), System.Drawing.Image)
        Me.Status_PictureBox1.Location = New System.Drawing.Point(119, 133)
        Me.Status_PictureBox1.Name = "Status_PictureBox1"
        Me.Status_PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.Status_PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Status_PictureBox1.TabIndex = 41
        Me.Status_PictureBox1.TabStop = False
        Me.Status_PictureBox1.Visible = False
        '
        'Status_Text_Label1
        '
        Me.Status_Text_Label1.Location = New System.Drawing.Point(99, 152)
        Me.Status_Text_Label1.Name = "Status_Text_Label1"
        Me.Status_Text_Label1.Size = New System.Drawing.Size(61, 35)
        Me.Status_Text_Label1.TabIndex = 40
        Me.Status_Text_Label1.Text = "Storage 1"
        Me.Status_Text_Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Status_Text_Label1.Visible = False
        '
        'Status_PictureBox2
        '
        Me.Status_PictureBox2.Image = CType(resources.GetObject("Status_PictureBox2.Image"), System.Drawing.Image)
        Me.Status_PictureBox2.Location = New System.Drawing.Point(184, 133)
        Me.Status_PictureBox2.Name = "Status_PictureBox2"
        Me.Status_PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.Status_PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Status_PictureBox2.TabIndex = 43
        Me.Status_PictureBox2.TabStop = False
        Me.Status_PictureBox2.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(164, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 35)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Storage 2"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'Status_PictureBox3
        '
        Me.Status_PictureBox3.Image = CType(resources.GetObject("Status_PictureBox3.Image"), System.Drawing.Image)
        Me.Status_PictureBox3.Location = New System.Drawing.Point(249, 133)
        Me.Status_PictureBox3.Name = "Status_PictureBox3"
        Me.Status_PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.Status_PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Status_PictureBox3.TabIndex = 45
        Me.Status_PictureBox3.TabStop = False
        Me.Status_PictureBox3.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(229, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 35)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Storage 3"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'InfoPanelSmallListView
        '
        Me.InfoPanelSmallListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.InfoPanelSmallListView.Location = New System.Drawing.Point(12, 12)
        Me.InfoPanelSmallListView.MultiSelect = False
        Me.InfoPanelSmallListView.Name = "InfoPanelSmallListView"
        Me.InfoPanelSmallListView.Size = New System.Drawing.Size(300, 191)
        Me.InfoPanelSmallListView.TabIndex = 47
        Me.InfoPanelSmallListView.UseCompatibleStateImageBehavior = False
        Me.InfoPanelSmallListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Action"
        Me.ColumnHeader1.Width = 178
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        Me.ColumnHeader2.Width = 118
        '
        'Form_InformationPanelSmall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(324, 215)
        Me.ControlBox = False
        Me.Controls.Add(Me.Status_PictureBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Status_PictureBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Status_PictureBox1)
        Me.Controls.Add(Me.Status_Text_Label1)
        Me.Controls.Add(Me.InfoPanelSmallListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_InformationPanelSmall"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CaltaTor - Processing ..."
        CType(Me.Status_PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Status_PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Status_PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Status_PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Status_Text_Label1 As System.Windows.Forms.Label
    Friend WithEvents Status_PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Status_PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents InfoPanelSmallListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
End Class
