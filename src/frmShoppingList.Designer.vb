Partial Public Class frmShoppingList
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvRequired As System.Windows.Forms.ListView
    Friend WithEvents colItems As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearChecked As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmShoppingList))
        Me.lvRequired = New System.Windows.Forms.ListView()
        Me.colItems = New System.Windows.Forms.ColumnHeader()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuAdd = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuClearChecked = New System.Windows.Forms.MenuItem()
        Me.mnuClearAll = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        '
        'lvRequired
        '
        Me.lvRequired.CheckBoxes = True
        Me.lvRequired.Columns.Add(Me.colItems)
        Me.lvRequired.FullRowSelect = True
        Me.lvRequired.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvRequired.Location = New System.Drawing.Point(5, 4)
        Me.lvRequired.Size = New System.Drawing.Size(231, 260)
        Me.lvRequired.View = System.Windows.Forms.View.Details
        '
        'colItems
        '
        Me.colItems.Text = "Items"
        Me.colItems.Width = 200
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuAdd)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.mnuAbout)
        '
        'mnuAdd
        '
        Me.mnuAdd.Text = "Add"
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.mnuClearChecked)
        Me.MenuItem1.MenuItems.Add(Me.mnuClearAll)
        Me.MenuItem1.Text = "Clear"
        '
        'mnuClearChecked
        '
        Me.mnuClearChecked.Text = "Checked Items"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Text = "All Items"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About"
        '
        'frmShoppingList
        '
        Me.Controls.Add(Me.lvRequired)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "PD-Shopper"

    End Sub

End Class
