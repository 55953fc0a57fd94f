<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the main window as Main does, in a working folder of its own, and drives it from a timer
''' whose ticks go on inside the modal loops of the dialog and the message boxes.
''' A ticked row is written as its name followed by "*".
''' </summary>
Public Class ShoppingListTests
    Implements IDisposable

    Private Const TrialNotice As String = "PD-Shopper Trial Version" & vbNewLine & "Register at" & vbNewLine & "pda.shopper.example"
    ''' <summary>
    ''' Captured when the fixture is built, before the constructor changes the current directory, so
    ''' that Dispose can put it back.
    ''' </summary>
    Private ReadOnly StartFolder As String = Environment.CurrentDirectory
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly SavedFile As String = Path.Combine(Folder, "\My Documents\PD-Shopper.xml")
    ' The text of each message box answered, in order.
    Private ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts in an empty folder of its own
    ''' with an empty Messages list. The current directory is shared by the whole process, which is
    ''' why the assembly turns off parallel test runs.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = StartFolder
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>The file as SaveData writes it; names are separated by commas.</summary>
    Private Shared Function SavedXml(ByVal favourites As String, ByVal required As String) As String
        ' Tests compare a saved file to this text character for character, so no whitespace is
        ' added between elements. Each ticked name gives its checked element the Boolean's text.
        ' For example, "Bread*" becomes <item>Bread</item><checked>True</checked>.
        Dim xml As String = "<PD-Shopper xmlns=""NetFrameWork"">"
        For Each name As String In favourites.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            xml &= "<Favourites><item>" & name & "</item></Favourites>"
        Next
        For Each name As String In required.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            xml &= "<Required><item>" & name.TrimEnd("*"c) & "</item><checked>" & name.EndsWith("*") & "</checked></Required>"
        Next
        Return xml & "</PD-Shopper>"
    End Function

    Private Sub WriteSaved(ByVal favourites As String, ByVal required As String)
        Directory.CreateDirectory(Path.GetDirectoryName(SavedFile))
        File.WriteAllText(SavedFile, SavedXml(favourites, required))
    End Sub

    ''' <summary>
    ''' Starts the main window as Main does and answers the trial notice; then each step runs on a
    ''' tick of its own, and the program ends after the last.
    ''' </summary>
    Private Function Run(ByVal ParamArray steps() As Action(Of frmShoppingList)) As frmShoppingList
        Dim main As New frmShoppingList()
        ' The program opens the trial notice as soon as it starts, so the first step always
        ' answers it with OK. The caller's steps run after that, in the order given.
        Dim queue As New Queue(Of Action(Of frmShoppingList))({Answer("OK")}.Concat(steps))
        Dim failure As Exception = Nothing
        ' A Windows Forms timer ticks on the UI thread through the message loop. Because of that,
        ' it keeps ticking inside any nested modal loop.
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' One interval after the last step has been posted, the timer stops and ExitThread
                ' ends the loop that Application.Run started.
                If queue.Count = 0 Then
                    timer.Stop()
                    Application.ExitThread()
                    Return
                End If
                ' Posted, so that the ticks go on inside a dialog or message box that the step opens.
                Dim [step] As Action(Of frmShoppingList) = queue.Dequeue()
                main.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            [step](main)
                        Catch ex As Exception
                            ' Only the first exception is kept, because later ones are usually its
                            ' consequences. A failing step does not stop the steps that follow it.
                            failure = If(failure, ex)
                        End Try
                    End Sub))
            End Sub
        timer.Start()
        ' This call blocks until ExitThread. The stored exception is then rethrown through
        ' ExceptionDispatchInfo, so the test failure shows the step's own stack trace.
        Application.Run(main)
        timer.Dispose()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Return main
    End Function

    ''' <summary>Notes the text of the open message box and clicks its button of that name.</summary>
    Private Function Answer(ByVal button As String) As Action(Of frmShoppingList)
        Return Sub(main)
                   ' This picks the most recently opened form whose type is named MessageBoxForm,
                   ' and reads its text from a non-public field by reflection. If no box is open,
                   ' Last throws, and the exception is recorded as the test's failure.
                   Dim box As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "MessageBoxForm")
                   Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                   box.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function

    ''' <summary>Raises what the device raises itself, such as a tap or the loss of focus.</summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String)
        ' This invokes the protected On... method by reflection with empty event arguments, so the
        ' control's handlers run as they would for a tap, a popup or a loss of focus.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
    End Sub

    Private Shared Function AddDialog() As frmAdd
        ' Single throws when the Add dialog is not open or is open twice, so a step that calls
        ' this also checks that exactly one dialog is shown.
        Return Application.OpenForms.OfType(Of frmAdd)().Single()
    End Function

    Private Shared Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) If(i.Checked, i.Text & "*", i.Text)).ToArray()
    End Function

    Private Shared Function Names(ByVal items As Collection) As String()
        Return items.Cast(Of ShoppingItem)().Select(Function(i) i.ItemName).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheTrialNoticeThenTheEmptyList()
        Run(Sub(main)
                Assert.True(main.Visible)
                Assert.Equal({"Add", "Clear", "About"}, main.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
                Assert.Empty(Rows(main.lvRequired))
            End Sub)
        ' Starting and closing without any other action shows exactly one message box.
        Assert.Equal({TrialNotice}, Messages)
    End Sub

    <Fact>
    Public Sub LoadingSortsTheListWithItsTicksAndKeepsTheFirstTenFavourites()
        ' Twelve favourites are saved in reverse order. After loading, only A to J remain, so the
        ' list is sorted before it is cut to ten. The required rows also come back sorted, and
        ' Bread keeps its tick.
        WriteSaved("L,K,J,I,H,G,F,E,D,C,B,A", "Tea,Bread*,Jam")
        Dim main As frmShoppingList = Run(Sub(m) Assert.Equal({"Bread*", "Jam", "Tea"}, Rows(m.lvRequired)))
        Assert.Equal({"A", "B", "C", "D", "E", "F", "G", "H", "I", "J"}, Names(main.Favourites))
    End Sub

    <Fact>
    Public Sub LosingFocusSavesBothListsWithTheirTicksUnlessBothAreEmpty()
        ' With both lists empty, losing focus writes no file at all.
        Run(Sub(main) Raise(main, "OnDeactivate"))
        Assert.False(File.Exists(SavedFile))

        ' Loading sorts the list to Eggs, Milk, so Items(1) is Milk. The saved text is therefore
        ' "Eggs,Milk" with only Milk ticked, both lists in sorted order.
        WriteSaved("Milk,Eggs", "Milk,Eggs")
        Run(Sub(main)
                main.lvRequired.Items(1).Checked = True
                Raise(main, "OnDeactivate")
            End Sub)
        Assert.Equal(SavedXml("Eggs,Milk", "Eggs,Milk*"), File.ReadAllText(SavedFile))
    End Sub

    <Fact>
    Public Sub AddDialogListsFavouritesNotOnTheListAndAddsTheTickedOnesUnticked()
        ' Bread is already required, so the dialog offers only Eggs, Milk and Tea. Ticking rows 0
        ' and 2 adds Eggs and Tea. Bread keeps its tick, and the new rows arrive unticked.
        WriteSaved("Bread,Eggs,Milk,Tea", "Bread*")
        Run(Sub(main) main.mnuAdd.PerformClick(),
            Sub(main)
                ' The main window stays hidden while the Add dialog is open, and it shows again
                ' once the dialog closes.
                Assert.False(main.Visible)
                Dim dialog As frmAdd = AddDialog()
                Assert.Equal({"Eggs", "Milk", "Tea"}, Rows(dialog.lvFavourites))
                dialog.lvFavourites.Items(0).Checked = True
                dialog.lvFavourites.Items(2).Checked = True
                dialog.Close()
            End Sub,
            Sub(main)
                Assert.True(main.Visible)
                Assert.Equal({"Bread*", "Eggs", "Tea"}, Rows(main.lvRequired))
            End Sub)
    End Sub

    <Fact>
    Public Sub AddDialogRefusesItemsAlreadyOnTheListWithOneWarning()
        ' Both names are already on the list. The Messages assertion shows that the two refused
        ' adds raise a single warning box between them.
        WriteSaved("Bread", "Jam,Tea")
        Run(Sub(main) main.mnuAdd.PerformClick(),
            Sub(main)
                Dim dialog As frmAdd = AddDialog()
                For Each name As String In {"Jam", "Tea"}
                    dialog.txtNew.Text = name
                    dialog.btnAdd.PerformClick()
                Next
                dialog.Close()
            End Sub,
            Answer("OK"),
            Sub(main) Assert.Equal({"Jam", "Tea"}, Rows(main.lvRequired)))
        Assert.Equal({TrialNotice, "Cannot Add Duplicate Items"}, Messages)
    End Sub

    <Fact>
    Public Sub NewFavouriteIsTrimmedCapitalisedAndTicked()
        Dim main As frmShoppingList = Run(
            Sub(m) m.mnuAdd.PerformClick(),
            Sub(m)
                Dim dialog As frmAdd = AddDialog()
                ' The entry is trimmed to "milk", given a capital first letter, and added ticked.
                ' The text box is then emptied.
                dialog.txtNew.Text = "  milk  "
                dialog.btnAdd.PerformClick()
                Assert.Equal({"Milk*"}, Rows(dialog.lvFavourites))
                Assert.Equal("", dialog.txtNew.Text)
                dialog.Close()
            End Sub)
        Assert.Equal({"Milk"}, Names(main.Favourites))
    End Sub

    <Fact>
    Public Sub NewFavouriteRefusesEmptyEntriesDuplicatesAndMoreThanTen()
        WriteSaved("Milk", "")
        Run(Sub(main) main.mnuAdd.PerformClick(),
            Sub(main)
                Dim dialog As frmAdd = AddDialog()
                ' A blank entry is refused with no message box. "milk" counts as a duplicate of
                ' the saved "Milk" in spite of the case, so only one warning appears.
                dialog.txtNew.Text = "   "
                dialog.btnAdd.PerformClick()
                dialog.txtNew.Text = "milk"
                dialog.btnAdd.PerformClick()
            End Sub,
            Answer("OK"),
            Sub(main)
                Assert.Equal({"Milk"}, Rows(AddDialog().lvFavourites))
                AddDialog().Close()
            End Sub)

        ' Messages carries over into the second Run. Index 2 is that run's trial notice, and index
        ' 3 is the limit warning shown for an eleventh favourite.
        WriteSaved("A,B,C,D,E,F,G,H,I,J", "")
        Dim full As frmShoppingList = Run(
            Sub(main) main.mnuAdd.PerformClick(),
            Sub(main)
                Dim dialog As frmAdd = AddDialog()
                dialog.txtNew.Text = "Tea"
                dialog.btnAdd.PerformClick()
            End Sub,
            Answer("OK"),
            Sub(main) AddDialog().Close())
        Assert.Equal(10, full.Favourites.Count)
        Assert.Equal("Cannot Add Duplicate Items", Messages(1))
        Assert.StartsWith("Only 10 items allowed in the trial version", Messages(3))
        Assert.Equal(4, Messages.Count)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedFavouriteAndIsDisabledWithoutASelection()
        WriteSaved("Eggs,Milk", "")
        Dim main As frmShoppingList = Run(
            Sub(m) m.mnuAdd.PerformClick(),
            Sub(m)
                Dim dialog As frmAdd = AddDialog()
                ' The list's context menu is popped up first with nothing selected, then again
                ' with row 1 selected. Delete is enabled only on the second popup, and it removes
                ' Milk.
                Raise(dialog.mnuLV, "OnPopup")
                Assert.False(dialog.mnuDelete.Enabled)
                dialog.lvFavourites.Items(1).Selected = True
                Raise(dialog.mnuLV, "OnPopup")
                Assert.True(dialog.mnuDelete.Enabled)
                dialog.mnuDelete.PerformClick()
                Assert.Equal({"Eggs"}, Rows(dialog.lvFavourites))
                dialog.Close()
            End Sub)
        Assert.Equal({"Eggs"}, Names(main.Favourites))
    End Sub

    <Fact>
    Public Sub TappingARowTicksIt()
        WriteSaved("Bread,Milk", "Bread,Milk")
        Run(Sub(main)
                ' A tap ticks the selected row, here Milk, and leaves the other row alone.
                main.lvRequired.Items(1).Selected = True
                Raise(main.lvRequired, "OnClick")
                Assert.Equal({"Bread", "Milk*"}, Rows(main.lvRequired))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClearCheckedItemsRemovesTheTickedItems()
        WriteSaved("Bread,Eggs,Milk", "Bread*,Eggs,Milk*")
        Run(Sub(main)
                ' Bread and Milk are ticked, so only Eggs remains.
                main.mnuClearChecked.PerformClick()
                Assert.Equal({"Eggs"}, Rows(main.lvRequired))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClearAllItemsEmptiesTheListOnlyAfterYes()
        WriteSaved("Bread,Eggs", "Bread,Eggs")
        ' Answering No leaves both rows in place. Answering Yes empties both the ListView and the
        ' Required collection.
        Run(Sub(main) main.mnuClearAll.PerformClick(),
            Answer("No"),
            Sub(main)
                Assert.Equal({"Bread", "Eggs"}, Rows(main.lvRequired))
                main.mnuClearAll.PerformClick()
            End Sub,
            Answer("Yes"),
            Sub(main)
                Assert.Empty(Rows(main.lvRequired))
                Assert.Equal(0, main.Required.Count)
            End Sub)
        Assert.Equal("Clear All Required Items", Messages(1))
    End Sub

    <Fact>
    Public Sub AboutShowsNameVersionAndWebsite()
        Run(Sub(main) main.mnuAbout.PerformClick(), Answer("OK"))
        ' The About box text is checked as a whole, line breaks included.
        Assert.Equal("Personal Digital Shopper" & vbNewLine & "Version: 1.0" & vbNewLine & "Register at" & vbNewLine & "pda.shopper.example", Messages(1))
    End Sub

    <Fact>
    Public Sub InputPanelRisesWithFocusInTheNewItemBoxAndFallsWhenTheDialogCloses()
        ' The dialog is kept outside the steps so that its panel and list can be checked after it
        ' has closed.
        Dim dialog As frmAdd = Nothing
        Run(Sub(main) main.mnuAdd.PerformClick(),
            Sub(main)
                dialog = AddDialog()
                Assert.False(dialog.InputPanel1.Enabled)
                dialog.txtNew.Focus()
                Assert.True(dialog.InputPanel1.Enabled)
                ' Once the panel is up, VisibleDesktop is the working area less the panel's
                ' height. The list's height must then follow that height less 5 and 48, so this
                ' value depends on the screen the test runs on.
                Assert.Equal(dialog.InputPanel1.VisibleDesktop.Height - 5 - 48, dialog.lvFavourites.Height)
                dialog.Close()
            End Sub)
        Assert.False(dialog.InputPanel1.Enabled)
        ' Closing the dialog lowers the panel, and the list goes back to a fixed height of 216.
        Assert.Equal(216, dialog.lvFavourites.Height)
    End Sub
End Class
