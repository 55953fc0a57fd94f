Partial Class frmAdd
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub 'Dispose

#Region " Windows Form Designer generated code "

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtNew As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lvFavourites As System.Windows.Forms.ListView
    Friend WithEvents colFavItems As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLV As System.Windows.Forms.ContextMenu
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAdd))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtNew = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lvFavourites = New System.Windows.Forms.ListView
        Me.colFavItems = New System.Windows.Forms.ColumnHeader
        Me.mnuLV = New System.Windows.Forms.ContextMenu
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 26)
        Me.Label1.Size = New System.Drawing.Size(100, 14)
        Me.Label1.Text = "New Item:"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Size = New System.Drawing.Size(132, 12)
        Me.Label2.Text = "Add Required Items"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Size = New System.Drawing.Size(240, 1)
        '
        'txtNew
        '
        Me.txtNew.Location = New System.Drawing.Point(64, 24)
        Me.txtNew.Size = New System.Drawing.Size(124, 20)
        Me.txtNew.Text = ""
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(192, 24)
        Me.btnAdd.Size = New System.Drawing.Size(44, 20)
        Me.btnAdd.Text = "Add"
        '
        'lvFavourites
        '
        Me.lvFavourites.CheckBoxes = True
        Me.lvFavourites.Columns.Add(Me.colFavItems)
        Me.lvFavourites.ContextMenu = Me.mnuLV
        Me.lvFavourites.FullRowSelect = True
        Me.lvFavourites.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvFavourites.Location = New System.Drawing.Point(5, 48)
        Me.lvFavourites.Size = New System.Drawing.Size(231, 216)
        Me.lvFavourites.View = System.Windows.Forms.View.Details
        '
        'colFavItems
        '
        Me.colFavItems.Text = "Items"
        Me.colFavItems.Width = 200
        '
        'mnuLV
        '
        Me.mnuLV.MenuItems.Add(Me.mnuDelete)
        '
        'mnuDelete
        '
        Me.mnuDelete.Text = "Delete"
        '
        'frmAdd
        '
        Me.ClientSize = New System.Drawing.Size(240, 267)
        Me.Controls.Add(Me.lvFavourites)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.txtNew)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PD-Shopper"

    End Sub

#End Region

End Class
