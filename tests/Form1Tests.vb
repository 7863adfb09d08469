''' <summary>
''' One test a job: each starts the real window and works it through its buttons, menus and keys.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own window
    ''' and temporary folder, and Dispose tears both down afterwards.
    ''' </summary>
    Private ReadOnly form As New htmlViewer2.Form1()
    ''' <summary>
    ''' GetRandomFileName gives each test its own empty folder under the temp path, so the files
    ''' written by the Open and Save tests never collide.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub New()
        ' The form is shown before any test runs, so the tests can assert on its Visible state and
        ' Ui.Answer can find the modal windows it opens through Application.OpenForms.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' The recursive delete also removes any files a test wrote there.
        Directory.Delete(folder, True)
    End Sub

    Private Function Ctl(Of T)(name As String) As T
        ' Ui.Find reads a non-public instance property of that exact name by reflection, so a
        ' renamed control makes GetProperty return Nothing and the call fails.
        Return Ui.Find(Of T)(form, name)
    End Function

    Private ReadOnly Property Editor As RichTextBox
        Get
            Return Ctl(Of RichTextBox)("txtContent")
        End Get
    End Property

    Private Function Status() As String
        Return Ctl(Of Label)("lblStatus").Text
    End Function

    Private Function Info() As String
        Return Ctl(Of Label)("lblFileInfo").Text
    End Function

    Private Function Click(name As String, ParamArray answers() As Object) As List(Of String)
        ' The control is typed as Object, so PerformClick is late-bound and works for both buttons
        ' and menu items; the returned list holds the text of each message box the click opened,
        ' in order.
        Return Ui.Answer(Sub() Ctl(Of Object)(name).PerformClick(), answers)
    End Function

    Private Sub SetFind(find As String, Optional replace As String = "", Optional matchCase As Boolean = False, Optional wholeWord As Boolean = False)
        Ctl(Of TextBox)("txtFind").Text = find
        Ctl(Of TextBox)("txtReplace").Text = replace
        Ctl(Of CheckBox)("chkMatchCase").Checked = matchCase
        Ctl(Of CheckBox)("chkWholeWord").Checked = wholeWord
    End Sub

    <Fact>
    Public Sub StartShowsTheNewTemplate()
        Assert.StartsWith("<!DOCTYPE html>", Editor.Text)
        Assert.Contains("<h1>New HTML Document</h1>", Editor.Text)
        Assert.Equal("Ready", Status())
        Assert.Equal("New document | Syntax Highlighting: Enabled", Info())
    End Sub

    <Fact>
    Public Sub NewAsksBeforeDroppingChanges()
        Editor.Text = "changed"
        ' Cancel on the save prompt keeps the edit, and Yes followed by Cancel on the save dialog
        ' keeps it too; only No, on the menu item, discards it and brings back the template.
        Assert.Equal({"Current file has been modified. Save changes?"}, Click("btnNew", DialogResult.Cancel))
        Assert.Equal("changed", Editor.Text)
        Assert.Equal({"Current file has been modified. Save changes?"}, Click("btnNew", DialogResult.Yes, DialogResult.Cancel))
        Assert.Equal("changed", Editor.Text)
        Assert.Equal({"Current file has been modified. Save changes?"}, Click("newToolStripMenuItem", DialogResult.No))
        Assert.StartsWith("<!DOCTYPE html>", Editor.Text)
        Assert.Equal("Ready", Status())
    End Sub

    <Fact>
    Public Sub OpenLoadsTheChosenFile()
        Dim first = Path.Combine(folder, "page.html")
        File.WriteAllText(first, "<p>Hi</p>")
        ' A string answer is typed into the dialog's file name box before Open is clicked, and the
        ' empty result shows that no message box followed.
        Assert.Empty(Click("btnOpen", first))
        Assert.Equal("page.html", Ctl(Of TextBox)("txtFileName").Text)
        Assert.Equal("<p>Hi</p>", Editor.Text)
        Assert.Equal("Ready - page.html", Status())
        ' The size is the character count of "<p>Hi</p>", which is 9 ASCII bytes.
        Assert.StartsWith($"Path: {folder} | Size: 9 bytes | Modified: ", Info())

        Dim second = Path.Combine(folder, "other.htm")
        File.WriteAllText(second, "<b>x</b>")
        Assert.Empty(Click("openToolStripMenuItem", second))
        Assert.Equal("<b>x</b>", Editor.Text)
        Assert.Equal("Ready - other.htm", Status())

        ' FileShare.None keeps the file locked until End Using, so reading it fails inside the
        ' click, and OK closes the error box.
        Using locked As New FileStream(first, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.StartsWith("Error opening file: ", Click("btnOpen", first, DialogResult.OK).Single())
        End Using
        ' After the failed open, the file name and status still show the previously loaded file.
        Assert.Equal("other.htm", Ctl(Of TextBox)("txtFileName").Text)
        Assert.Equal("Ready - other.htm", Status())
    End Sub

    <Fact>
    Public Sub SaveAsksForAPathOnceThenWritesThere()
        Dim target = Path.Combine(folder, "saved.html")
        ' The first save takes a path from the dialog and then OK on the success box. The later
        ' menu save is given only OK, so any second file dialog would use it up and the text check
        ' would fail.
        Assert.Equal({"File saved successfully."}, Click("btnSave", target, DialogResult.OK))
        Assert.Equal(Editor.Text, File.ReadAllText(target))
        Assert.Equal("Ready - saved.html", Status())

        Editor.Text = "<p>edited</p>"
        Assert.Equal({"File saved successfully."}, Click("saveToolStripMenuItem", DialogResult.OK))
        Assert.Equal("<p>edited</p>", File.ReadAllText(target))
    End Sub

    <Fact>
    Public Sub SyntaxHighlightingColoursTagsWhileEnabled()
        Editor.Text = "<b>x</b>"
        ' In "<b>x</b>", index 0 is the tag's "<" and index 3 is the text "x".
        Assert.Equal(Color.Blue, ColourAt(0))
        Assert.Equal(Color.Black, ColourAt(3))
        Click("disableSyntaxHighlightingToolStripMenuItem")
        Assert.Equal(Color.Black, ColourAt(0))
        Assert.EndsWith("Syntax Highlighting: Disabled", Info())
        Click("enableSyntaxHighlightingToolStripMenuItem")
        Assert.Equal(Color.Blue, ColourAt(0))
        Assert.EndsWith("Syntax Highlighting: Enabled", Info())
    End Sub

    ''' <summary>
    ''' Selecting one character changes the editor's selection as a side effect, and SelectionColor
    ''' reports that character's colour.
    ''' </summary>
    Private Function ColourAt(index As Integer) As Color
        Editor.Select(index, 1)
        Return Editor.SelectionColor
    End Function

    <Fact>
    Public Sub ValidateListsEachProblem()
        Assert.Equal({"No problems found." & vbCrLf & "HTML passed basic validation."}, Click("validateHTMLToolStripMenuItem", DialogResult.OK))
        ' Each fault in this input maps to one expected line; the stray quote mark inside the
        ' second paragraph is the input for the last one.
        Editor.Text = "<html><body><font>x</font><img src=""a.png""><p id=""a""></p><p id=""a"">""</p></body></html>"
        Dim shown = Click("validateHTMLToolStripMenuItem", DialogResult.OK).Single()
        Assert.Equal(String.Join(vbCrLf, "Validation Results", "==================", "",
                                 "Missing <head> tag.",
                                 "Deprecated tag found: <font>",
                                 "Image missing ALT attribute: <img src=""a.png"">",
                                 "Duplicate ID found: a",
                                 "Possible unclosed attribute quote."), shown)
    End Sub

    <Fact>
    Public Sub StatisticsCountTheDocument()
        ' The two vbLf breaks give 3 lines, and "Go here" gives the 2 visible words. The 15 tags
        ' are the opening and closing pairs of html, body, a, table, form, script and style, plus
        ' the img.
        Editor.Text = "<html><body>" & vbLf & "<a href=""x"">Go here</a><img src=""i.png""><table></table>" & vbLf &
                      "<form></form><script></script><style></style></body></html>"
        Dim shown = Click("documentStatisticsToolStripMenuItem", DialogResult.OK).Single()
        Assert.Equal(String.Join(vbCrLf, "HTML DOCUMENT STATISTICS", "========================", "",
                                 "Lines: 3", $"Characters: {Editor.Text.Length}", "Words (visible text): 2", "HTML Tags: 15", "",
                                 "Links: 1", "Images: 1", "Tables: 1", "Forms: 1", "Scripts: 1", "Styles: 1"), shown)
    End Sub

    <Fact>
    Public Sub FindSelectsTheNextMatchAndWraps()
        ' Without match case, "ab" matches at 0, at 3 ("Ab") and at 6 (inside "abc"), and the
        ' fourth search wraps back to 0.
        Editor.Text = "ab Ab abc"
        SetFind("ab")
        Click("btnFind")
        Assert.Equal(0, Editor.SelectionStart)
        Assert.Equal(2, Editor.SelectionLength)
        ' Ui.Press calls the protected OnKeyDown or OnKeyUp by reflection, so Enter in the find
        ' box and F3 on key up each act as find next.
        Ui.Press(Ctl(Of TextBox)("txtFind"), Keys.Enter)
        Assert.Equal(3, Editor.SelectionStart)
        Ui.Press(Editor, Keys.F3, up:=True)
        Assert.Equal(6, Editor.SelectionStart)
        Click("btnFind")
        Assert.Equal(0, Editor.SelectionStart)

        ' With whole word, the match inside "abc" at 6 is skipped, so the search goes from 0 to 3
        ' and then wraps to 0.
        SetFind("ab", wholeWord:=True)
        Click("btnFind")
        Assert.Equal(3, Editor.SelectionStart)
        Click("btnFind")
        Assert.Equal(0, Editor.SelectionStart)

        ' The selection is at 0, and with match case the next "ab" is the one at 6, not "Ab" at 3.
        SetFind("ab", matchCase:=True)
        Click("btnFind")
        Assert.Equal(6, Editor.SelectionStart)

        SetFind("zz")
        Assert.Equal({"Cannot find ""zz"""}, Click("btnFind", DialogResult.OK))
        SetFind("")
        Assert.Equal({"Please enter text to find."}, Click("btnFind", DialogResult.OK))
    End Sub

    <Fact>
    Public Sub ReplaceChangesTheSelectedOrNextMatch()
        Editor.Text = "cat cat cat"
        SetFind("cat", "dog")
        Click("btnFind")
        ' The first Replace changes the match that Find selected. Enter in the replace box then
        ' finds and replaces the next match.
        Click("btnReplace")
        Assert.Equal("dog cat cat", Editor.Text)
        Ui.Press(Ctl(Of TextBox)("txtReplace"), Keys.Enter)
        Assert.Equal("dog dog cat", Editor.Text)
        Assert.Equal("Modified", Status())

        ' The selected "dog" does not match "zz", so nothing changes and a not-found box is shown.
        Editor.Select(0, 3)
        SetFind("zz", "x")
        Assert.Equal({"Cannot find ""zz"""}, Click("btnReplace", DialogResult.OK))
        Assert.Equal("dog dog cat", Editor.Text)
    End Sub

    <Fact>
    Public Sub ReplaceAllReplacesEachMatch()
        Editor.Text = "Cat cat category"
        SetFind("cat", "dog", matchCase:=True)
        ' With match case, "cat" matches at 4 and inside "category" at 8, giving 2 replacements;
        ' whole word leaves only the match at 4.
        Assert.Equal({"Replaced 2 occurrence(s)."}, Click("btnReplaceAll", DialogResult.OK))
        Assert.Equal("Cat dog dogegory", Editor.Text)

        Editor.Text = "Cat cat category"
        SetFind("cat", "dog", matchCase:=True, wholeWord:=True)
        Assert.Equal({"Replaced 1 occurrence(s)."}, Click("btnReplaceAll", DialogResult.OK))
        Assert.Equal("Cat dog category", Editor.Text)

        Editor.Text = "<DIV></div>"
        ' Without match case, both "DIV" and "div" match, and "$0" is inserted as written, not as
        ' a regex group.
        SetFind("div", "$0")
        Assert.Equal({"Replaced 2 occurrence(s)."}, Click("btnReplaceAll", DialogResult.OK))
        Assert.Equal("<$0></$0>", Editor.Text)
    End Sub

    <Fact>
    Public Sub ClosingAModifiedDocumentAsksFirst()
        Editor.Text = "changed"
        ' Close runs inside Ui.Answer so the save prompt gets answered. Cancel, or Yes followed by
        ' a cancelled save dialog, keeps the window open.
        Assert.Equal({"Save changes before closing?"}, Ui.Answer(AddressOf form.Close, DialogResult.Cancel))
        Assert.True(form.Visible)
        Assert.Equal({"Save changes before closing?"}, Ui.Answer(AddressOf form.Close, DialogResult.Yes, DialogResult.Cancel))
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub ViewMenuShowsTheChosenPanes()
        Dim preview = Ctl(Of WebBrowser)("webBrowser")
        ' The list ends on the both choice, so the editor and the preview are both visible when
        ' the test finishes.
        For Each choice In {"sourceToolStripMenuItem", "previewToolStripMenuItem", "sourceToolStripMenuItem", "bothToolStripMenuItem"}
            Click(choice)
            Assert.Equal(choice <> "previewToolStripMenuItem", Editor.Visible)
            Assert.Equal(choice <> "sourceToolStripMenuItem", preview.Visible)
        Next
    End Sub

    <Fact>
    Public Sub FormatIndentsNestedTags()
        Editor.Text = "<!DOCTYPE html><html><body><div><p>Hi</p><br/></div><!-- c --></body></html>"
        Click("formatHTMLToolStripMenuItem")
        ' The comment stays on the line of the closing div tag, and splitting on either newline
        ' style keeps the check independent of which line ending is used.
        Assert.Equal({"<!DOCTYPE html>", "<html>", vbTab & "<body>", vbTab & vbTab & "<div>", vbTab & vbTab & vbTab & "<p>Hi</p>",
                      vbTab & vbTab & vbTab & "<br/>", vbTab & vbTab & "</div><!-- c -->", vbTab & "</body>", "</html>"},
                     Editor.Text.Split({vbCrLf, vbLf}, StringSplitOptions.None))
    End Sub

    <Fact>
    Public Sub ReplacedTextCarriesNoFindHighlight()
        Editor.Text = "ab ab"
        SetFind("ab", "xy")
        Click("btnFind")
        Assert.Equal(Color.Yellow, Editor.SelectionBackColor)
        Click("btnReplace")
        Assert.Equal("xy ab", Editor.Text)
        Editor.Select(0, 2)
        ' Selecting the replaced text shows that its find highlight is gone.
        Assert.Equal(Color.White, Editor.SelectionBackColor)
    End Sub

    <Fact>
    Public Sub ExitWithoutSavingAsksOnce()
        Editor.Text = "changed"
        ' The single expected text shows there is only one prompt, and No lets the window close
        ' without saving.
        Assert.Equal({"Save changes before exiting?"}, Click("exitToolStripMenuItem", DialogResult.No))
        Assert.False(form.Visible)
    End Sub
End Class
