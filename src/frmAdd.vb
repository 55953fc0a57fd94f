''' <summary>
''' Lets the user add favourites and pick which of them go onto the main form's required list. On
''' load it hides the main form and lists only the favourites not already required. A typed name is
''' trimmed, capitalised and added both to the shared Favourites collection and, checked, to the
''' list view. On closing, every checked row is added to Required, keyed by name, and the main form
''' is shown again.
''' </summary>
Public Class frmAdd
    Private MainForm As frmShoppingList

    ''' <summary>
    ''' The main form must be supplied here because Load, Closing and the handlers all read its
    ''' Favourites and Required collections.
    ''' </summary>
    Public Sub New(ByVal MainForm As frmShoppingList)
        MyBase.New()
        InitializeComponent()
        Me.MainForm = MainForm
    End Sub 'New

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Once ten favourites exist, no more can be added from this form.
        If MainForm.Favourites.Count >= 10 Then
            MsgBox("Only 10 items allowed in the trial version of PD-Shopper." + vbCrLf + "Register at" + vbCrLf + "pda.example", 48, Nothing)
        Else
            txtNew.Text = Trim(txtNew.Text)
            ' Blank input is rejected before Substring(0, 1), which would otherwise fail on an
            ' empty string; for example "  milk " becomes "Milk".
            If txtNew.Text = "" Then Exit Sub
            txtNew.Text = txtNew.Text.Substring(0, 1).ToUpper() + txtNew.Text.Substring(1)
            Dim item As New ShoppingItem
            item.ItemName = txtNew.Text
            Try
                ' The name is the key, so a duplicate throws here and the list view row is never
                ' created.
                MainForm.Favourites.Add(item, txtNew.Text)
                item = Nothing
                Dim lvItem As New ListViewItem
                lvItem.Text = txtNew.Text
                ' New rows start checked so that closing copies them into Required.
                lvItem.Checked = True
                lvFavourites.Items.Add(lvItem)
            Catch
                MsgBox("Cannot Add Duplicate Items", MsgBoxStyle.Exclamation)
            End Try

            txtNew.Text = ""
            txtNew.Focus()
        End If
    End Sub 'btnAdd_Click

    Private Sub frmAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MainForm.Hide()
        For Each Favourite As ShoppingItem In MainForm.Favourites
            Dim bFound As Boolean = False
            ' This is a case-sensitive name comparison, so favourites already required are left
            ' out of the list.
            For Each req As ShoppingItem In MainForm.Required
                If req.ItemName = Favourite.ItemName Then bFound = True
            Next req
            If bFound = False Then
                Dim lvItem As New ListViewItem
                lvItem.Text = Favourite.ItemName
                lvFavourites.Items.Add(lvItem)
                lvItem = Nothing
            End If
        Next Favourite
    End Sub

    Private Sub frmAdd_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Several duplicates on close produce only one warning.
        Dim bAlreadyWarned As Boolean = False
        For Each lvItem As ListViewItem In lvFavourites.Items
            If lvItem.Checked = True Then
                Try
                    Dim item As New ShoppingItem
                    item.ItemName = lvItem.Text
                    item.ItemChecked = False
                    MainForm.Required.Add(item, item.ItemName)
                Catch
                    If Not bAlreadyWarned Then
                        MsgBox("Cannot Add Duplicate Items", MsgBoxStyle.Exclamation)
                    End If
                    bAlreadyWarned = True
                End Try

            End If
        Next lvItem
        InputPanel1.Enabled = False
        MainForm.Show()
    End Sub 'frmAdd_Closing

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        ' Exit For removes only the first selected row and stops enumerating after the collection
        ' changes.
        For Each lvi As ListViewItem In lvFavourites.Items
            If lvi.Selected = True Then
                MainForm.Favourites.Remove(lvi.Text)
                lvFavourites.Items.Remove(lvi)
                Exit For
            End If
        Next lvi

    End Sub 'mnuDelete_Click

    Private Sub mnuLV_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLV.Popup
        If lvFavourites.SelectedIndices.Count >= 1 Then
            mnuDelete.Enabled = True
        Else
            mnuDelete.Enabled = False
        End If
    End Sub 'mnuLV_Popup


    Private Sub txtNew_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNew.GotFocus
        Me.InputPanel1.Enabled = True
    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        If InputPanel1.Enabled Then
            Dim r As Rectangle = InputPanel1.VisibleDesktop
            ' While the input panel is up, the list ends 5 pixels above the visible desktop's
            ' bottom; for example, a visible height of 188 with Top 20 gives a height of 163.
            Me.lvFavourites.Height = r.Height - 5 - Me.lvFavourites.Top
        Else
            ' This restores the fixed height used when the panel is hidden.
            Me.lvFavourites.Height = 216
        End If
    End Sub


End Class 'frmAdd
