Imports System.Drawing
Imports Microsoft.Win32
Imports Net.Talnotra.FileDefaultIconChanger.Files

''' <summary>
''' The jobs of the main window, run as the program runs them.
''' </summary>
<Collection("Program")>
Public Class MainFormTests

    Private Shared Function Open() As MainForm
        ' The form is shown, not only constructed, so its window and controls exist as they do in
        ' a normal run.
        Dim form As New MainForm()
        form.Show()
        Return form
    End Function

    Private Shared Function SelectType(form As MainForm, extension As String) As ListViewItem
        ' Single fails the test if the type is missing from the list or listed twice.
        Dim item As ListViewItem = form.iconsList.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = extension)
        item.Selected = True
        ' DoEvents lets the selection-change handlers run before the caller checks the form.
        Application.DoEvents()
        Return item
    End Function

    Private Shared Function DefaultIcon() As Object
        ' Reads the default value of txtfile\DefaultIcon, which Reset sets to the blue icon at
        ' index 0.
        Return Registry.ClassesRoot.OpenSubKey("txtfile\DefaultIcon").GetValue(String.Empty)
    End Function

    <Fact>
    Public Sub Start_ListsTypesThatHaveAProgramButNotIcoOrExe()
        ProgramFixture.Reset()
        Using form As MainForm = Open()
            ' Each row is flattened into its cells joined by "|". The rows are sorted before
            ' comparing, because the form's row order is not tested.
            Dim rows = form.iconsList.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToList()

            ' Only txt and log are expected. Exe and ico are left out, and orphan has no class
            ' name in the registry. The log class has no description, and the expected second cell
            ' is built from the extension.
            Assert.Equal({"log|log ファイル|logfile", "txt|Text Document|txtfile"}, rows.OrderBy(Function(r) r))
            ' The title must end with the version in parentheses.
            Assert.EndsWith(" ( ver.1.0.0.0 )", form.Text)
            Assert.True(form.closeButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Select_ShowsDescriptionAndLargeIcon()
        ProgramFixture.Reset()
        Using form As MainForm = Open()
            SelectType(form, "txt")

            Assert.Equal(".txt ( Text Document ) ", form.targetExplanation.Text)
            ' The pixel at the centre of the 32 by 32 preview must match the blue icon, which is
            ' the icon Reset sets for txt.
            Assert.Equal(Color.FromArgb(40, 80, 220).ToArgb(), DirectCast(form.largeIconPreveiw.Image, Bitmap).GetPixel(16, 16).ToArgb())
            Assert.True(form.changeIconButton.Enabled)
            ' Reset leaves no history, so the history button stays disabled.
            Assert.False(form.historyButton.Enabled)

            SelectType(form, "log")

            ' Log has no DefaultIcon key, so selecting it clears the preview.
            Assert.Null(form.largeIconPreveiw.Image)
        End Using
    End Sub

    <Fact>
    Public Sub Change_WritesDefaultIconAndKeepsHistory()
        ProgramFixture.Reset()
        Using form As MainForm = Open()
            Dim item As ListViewItem = SelectType(form, "txt")
            ' The answer is armed before the click, because the dialog is modal and the click
            ' returns only after the dialog closes.
            ProgramFixture.Answer(Of IconDialog)(Sub(d)
                                                      d.fileNameBox.Text = ProgramFixture.Icon("red")
                                                      d.iconIndexBox.Value = 0
                                                      d.okButton.PerformClick()
                                                  End Sub)
            form.changeIconButton.PerformClick()

            ' The registry value is the chosen file followed by a comma and the index.
            Assert.Equal(ProgramFixture.Icon("red") & ",0", DefaultIcon())
            ' The small icon for the row must now show the red icon's colour at its centre.
            Assert.Equal(Color.FromArgb(220, 40, 40).ToArgb(), DirectCast(form.icons.Images(item.ImageKey), Bitmap).GetPixel(8, 8).ToArgb())
            Assert.True(form.historyButton.Enabled)
            ' The history is read back from disk, which shows that the change was saved right
            ' away, not only when the form closes.
            Dim history As IconHistory = DataFile.FromFile(ProgramFixture.DataFileName).History("txt")
            ' The icon being replaced is listed first and the newly chosen icon second.
            Assert.Equal({ProgramFixture.Icon("blue"), ProgramFixture.Icon("red")}, history.Select(Function(h) h.FileName))
        End Using
    End Sub

    <Fact>
    Public Sub History_AppliesTheChosenEarlierIcon()
        Dim data As New DataFile()
        ' Blue is the earlier entry and green the current one, and the registry is set to green to
        ' match.
        data.History.Add("txt", New IconHistory() From {
            New IconHistoryItem() With {.FileName = ProgramFixture.Icon("blue"), .IconIndex = 0},
            New IconHistoryItem() With {.FileName = ProgramFixture.Icon("green"), .IconIndex = 0}})
        data.History("txt").Extension = "txt"
        ProgramFixture.Reset(data)
        ProgramFixture.SetKey("txtfile\DefaultIcon", ProgramFixture.Icon("green") & ",0")
        Using form As MainForm = Open()
            SelectType(form, "txt")
            ProgramFixture.Answer(Of HistoryForm)(Sub(h)
                                                       ' Selecting row 0 picks blue, which differs from the
                                                       ' icon currently set.
                                                       h.historyList.Items(0).Selected = True
                                                       h.okButton.PerformClick()
                                                   End Sub)
            form.historyButton.PerformClick()

            Assert.Equal(ProgramFixture.Icon("blue") & ",0", DefaultIcon())
        End Using
    End Sub

    <Fact>
    Public Sub Language_RelabelsTheWindowAndIsKept()
        ProgramFixture.Reset()
        Using form As MainForm = Open()
            ' Each choice opens the options window through the changeOption link and answers it
            ' with the given language.
            Dim choose = Sub(language As String)
                             ProgramFixture.Answer(Of OptionForm)(Sub(o)
                                                                       o.SelectedLanguage = language
                                                                       o.okButton.PerformClick()
                                                                   End Sub)
                             ' LinkClicked cannot be raised from outside the control, so the
                             ' protected OnLinkClicked is invoked by reflection with the label's
                             ' first link.
                             GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.changeOption, {New LinkLabelLinkClickedEventArgs(form.changeOption.Links(0))})
                         End Sub

            choose("en-US")

            ' The checks cover both a button and a ListView column header, the two ways
            ' LanguageManager applies resources, and confirm the language is stored in the
            ' settings.
            Assert.Equal("&Change icon...", form.changeIconButton.Text)
            Assert.Equal("Extension", form.ColumnHeader1.Text)
            Assert.Equal("en-US", Global.Net.Talnotra.FileDefaultIconChanger.My.MySettings.Default.UserLanguage)
            Assert.Equal("File Default Icon Changer ( ver.1.0.0.0 )", form.Text)

            ' Switching back shows that resources are applied on every change, not only the first
            ' time.
            choose("ja-JP")

            Assert.Equal("アイコンを変更(&C)...", form.changeIconButton.Text)
            Assert.Equal("拡張子", form.ColumnHeader1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Close_SavesTheDataFile()
        ProgramFixture.Reset()
        ' No Using block here, because the close button itself must close and dispose the form.
        Dim form As MainForm = Open()

        form.closeButton.PerformClick()

        Assert.True(form.IsDisposed)
        ' Reset deleted the data folder, so the file exists only if closing saved it.
        Assert.True(IO.File.Exists(ProgramFixture.DataFileName))
    End Sub
End Class
