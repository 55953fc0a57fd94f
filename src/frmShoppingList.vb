' Keeps a shopping list in two keyed collections, Favourites and Required, which are stored as an
' XML file in a fixed folder. On load, the form reads the file and fills the checkable list view
' from Required. While the form is open, the list view holds the current checked state, so edits
' and saves first rebuild Required from it. The collections are written back every time the form
' deactivates.
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Public Class frmShoppingList

    ''' <summary>
    ''' Keyed by item name, so adding a name that is already a key throws.
    ''' </summary>
    Public Favourites As New Collection()
    Public Required As New Collection()

    ''' <summary>
    ''' Entry point: runs the form's message loop until the form closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New frmShoppingList())
    End Sub 'Main

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Callers append the file name directly to this folder, so the trailing backslash is needed.
    ''' </summary>
    Private Function AppPath() As String
        AppPath = "\My Documents\"
    End Function

    ''' <summary>
    ''' Data must be loaded before the list is filled, because RefreshRequiredList only copies
    ''' Required.
    ''' </summary>
    Private Sub frmShoppingList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MsgBox("PD-Shopper Trial Version" & vbNewLine & _
        "Register at" & vbNewLine & _
        "pda.shopper.example", MsgBoxStyle.Information)
        LoadData()
        RefreshRequiredList()

    End Sub

#Region " Get & Set Data "

    ''' <summary>
    ''' Appends to the existing collections. Favourites keeps only the first ten rows in ascending
    ''' item order, so a file holding fifteen favourites yields ten, and the next SaveData writes
    ''' back those ten.
    ''' </summary>
    Public Sub LoadData()
        ' Read the xml into the dataset
        Dim ds As New DataSet("New DataSet")
        Dim fs As FileStream = Nothing
        Dim xs As XmlTextReader = Nothing
        ' Any exception, such as a missing file, a missing table or a duplicate name, is swallowed
        ' and stops loading at that point; items already added stay.
        Try
            fs = New FileStream(AppPath() & Globals.xmlFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            xs = New XmlTextReader(fs)
            xs.XmlResolver = Nothing
            ' SaveData writes no schema, so tables and string columns are inferred from the
            ' elements.
            ds.ReadXml(xs)
            Dim CurrentTable As DataTable = ds.Tables("Favourites")
            Dim rows() As DataRow
            ' The empty filter selects every row, and the sort string orders them by item.
            rows = CurrentTable.Select("", "Item asc")
            Dim row As DataRow
            Dim i As Integer = 0
            Dim Favourite As ShoppingItem
            For Each row In rows
                i += 1
                If i <= 10 Then
                    Favourite = New ShoppingItem
                    Favourite.ItemName = row("item").ToString
                    Favourites.Add(Favourite, row("item").ToString)
                    Favourite = Nothing
                End If
            Next
            CurrentTable = Nothing

            Dim RequiredItem As ShoppingItem
            CurrentTable = ds.Tables("Required")
            rows = CurrentTable.Select("", "Item asc")
            For Each row In rows
                RequiredItem = New ShoppingItem
                RequiredItem.ItemName = row("item").ToString
                ' The value was saved as the text True or False; implicit conversion turns it back
                ' into a Boolean.
                RequiredItem.ItemChecked = row("checked")
                Required.Add(RequiredItem, row("item").ToString)
                RequiredItem = Nothing
            Next
            CurrentTable = Nothing

        Catch ex As Exception
        Finally
            ' Close the FileStream, TextReader and DataSet, also when reading failed
            ds = Nothing
            If xs IsNot Nothing Then xs.Close()
            If fs IsNot Nothing Then fs.Close()
            xs = Nothing
            fs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Syncs Required from the list so checked states are current, then writes both collections as
    ''' two tables, truncating any previous file.
    ''' </summary>
    Public Sub SaveData()
        UpdateRequiredCollection()
        ' With both collections empty and no file yet, nothing is written; an old file is emptied.
        If (Favourites.Count = 0 And Required.Count = 0) And Not File.Exists(AppPath() & Globals.xmlFilename) Then Exit Sub

        ' Create the dataset
        Dim ds As New DataSet("PD-Shopper")
        ds.Namespace = "NetFrameWork"

        ' Add the table
        Dim tblFavourites As New DataTable("Favourites")
        Dim ShoppingItemColumn As DataColumn = New DataColumn("item")

        ' Add our columns
        tblFavourites.Columns.Add(ShoppingItemColumn)

        ' Add the table to the dataset 
        ds.Tables.Add(tblFavourites)

        Dim row As DataRow
        Dim Item As ShoppingItem
        For Each Item In Favourites
            ' Create the new DataRow objects 
            row = tblFavourites.NewRow()
            row("item") = Item.ItemName
            tblFavourites.Rows.Add(row)
        Next

        ' Call AcceptChanges to commit the changes.
        ds.AcceptChanges()

        Dim tblRequired As New DataTable("Required")
        Dim ShoppingItemColumn2 As DataColumn = New DataColumn("item")
        ' Columns default to strings, so the Boolean below is stored as True or False text.
        Dim CheckedColumn As DataColumn = New DataColumn("checked")

        ' Add our columns
        tblRequired.Columns.Add(ShoppingItemColumn2)
        tblRequired.Columns.Add(CheckedColumn)
        ' Add the table to the dataset 
        ds.Tables.Add(tblRequired)
        For Each Item In Required
            ' Create the new DataRow objects 
            row = tblRequired.NewRow()
            row("item") = Item.ItemName
            row("checked") = Item.ItemChecked
            tblRequired.Rows.Add(row)
        Next

        ' Call AcceptChanges to commit the changes.
        ds.AcceptChanges()

        '  Open the file with write permissions
        Dim fs As New FileStream(AppPath() & Globals.xmlFilename, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
        If fs Is Nothing Then
            MsgBox("Unable to open file for writing", MsgBoxStyle.Critical)
            Return
        End If

        ' Create the XmlTextWriter wrapped around the FileStream
        Dim xs As New XmlTextWriter(fs, Encoding.Unicode)

        ' Do the write 
        ds.WriteXml(xs, XmlWriteMode.IgnoreSchema)

        ' Close the fileStream and DataSet
        xs.Flush()
        xs.Close()
        fs.Close()
        xs = Nothing
        fs = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Replaces the list contents with Required's items, copying each name and checked state.
    ''' </summary>
    Private Sub RefreshRequiredList()
        lvRequired.Items.Clear()
        Dim Item As ShoppingItem
        Dim lvItem As ListViewItem
        For Each Item In Required
            lvItem = New ListViewItem
            lvItem.Text = Item.ItemName
            lvItem.Checked = Item.ItemChecked
            lvRequired.Items.Add(lvItem)
            lvItem = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Syncing before the dialog receives this form and refreshing after it closes makes the list
    ''' show whatever Required holds at that point.
    ''' </summary>
    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        UpdateRequiredCollection()

        Dim AddForm As New frmAdd(Me)
        AddForm.ShowDialog()

        RefreshRequiredList()
    End Sub

    Private Sub mnuClearChecked_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearChecked.Click
        ' Sync first so that the keys in Required match the list texts used for removal below.
        UpdateRequiredCollection()

        'Now remove checked items
        Dim lvItem As ListViewItem
        For Each lvItem In lvRequired.Items
            If lvItem.Checked Then
                ' Removes by key, the item's text; the list is then rebuilt from Required.
                Required.Remove(lvItem.Text)
            End If
        Next

        RefreshRequiredList()
    End Sub

    Private Sub mnuClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearAll.Click
        Dim Ans As Integer
        Ans = MsgBox("Clear All Required Items", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
        If Ans = MsgBoxResult.Yes Then
            lvRequired.Items.Clear()
            ' The list is emptied as well, so later rebuilds from it keep Required empty.
            Required = New Collection()
        End If
    End Sub

    ''' <summary>
    ''' Required is replaced by items built from the list rows and keyed by their text. For example,
    ''' rows Milk (checked) and Eggs (unchecked) give items Milk with True and Eggs with False.
    ''' </summary>
    Private Sub UpdateRequiredCollection()
        Required = New Collection()
        'Build the collection again with current checked status
        Dim lvItem As ListViewItem
        Dim Item As ShoppingItem
        For Each lvItem In lvRequired.Items
            Item = New ShoppingItem
            Item.ItemName = lvItem.Text
            Item.ItemChecked = lvItem.Checked
            Required.Add(Item, lvItem.Text)
            Item = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Required is left empty here and is refilled from the list before the next add, clear or
    ''' save.
    ''' </summary>
    Private Sub lvRequired_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvRequired.Click
        Dim lvItem As ListViewItem
        Required = New Collection()
        For Each lvItem In lvRequired.Items
            If lvItem.Selected Then
                lvItem.Checked = Not lvItem.Checked
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves on every deactivation, including when the add dialog opens, not just on exit.
    ''' </summary>
    Private Sub frmShoppingList_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        SaveData()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' The version text is written inline rather than taken from AppVersion.
        Dim sMessage As String = "Personal Digital Shopper" & vbNewLine & "Version: 1.0" & vbNewLine
        sMessage += "Register at" & vbNewLine
        sMessage += Globals.WEBSITE
        MsgBox(sMessage, MsgBoxStyle.Information)
    End Sub
End Class
