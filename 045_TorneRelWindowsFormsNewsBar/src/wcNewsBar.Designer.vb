Imports TorneRel.Libraries.WebService
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcNewsBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcNewsBar))
        Me.ListViewNews = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'ListViewNews
        '
        Me.ListViewNews.BackColor = System.Drawing.Color.Black
        Me.ListViewNews.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewNews.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ListViewNews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewNews.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ListViewNews.ForeColor = System.Drawing.Color.Yellow
        Me.ListViewNews.FullRowSelect = True
        Me.ListViewNews.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewNews.Location = New System.Drawing.Point(0, 0)
        Me.ListViewNews.Margin = New System.Windows.Forms.Padding(0)
        Me.ListViewNews.Name = "ListViewNews"
        Me.ListViewNews.Size = New System.Drawing.Size(655, 416)
        Me.ListViewNews.SmallImageList = Me.ImageList1
        Me.ListViewNews.TabIndex = 4
        Me.ListViewNews.UseCompatibleStateImageBehavior = False
        Me.ListViewNews.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Column1"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Column2"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "Season 2 Alpha Logo.ico")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "netplwiz_dll_Ico9_ico_Ico1.ico")
        '
        'wcNewsBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewNews)
        Me.Name = "wcNewsBar"
        Me.Size = New System.Drawing.Size(655, 416)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewNews As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog

End Class
