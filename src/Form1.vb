' A Windows Forms HTML editor that builds its menus, buttons, rich-text editor, find/replace panel
' and web-browser preview in code, then sends every user action to handlers on this class. Shared
' fields hold the open path, the modified flag and the highlighting switch; most editing paths end
' by setting the flag, refreshing the two status labels and recolouring the editor. Colouring runs
' regexes over the editor text and colours each match by selecting it, so the colouring code saves
' and restores the user's selection and detaches the TextChanged handler while it works. New, Open
' and closing ask to save first when the flag is set, and stop if that save leaves the flag set.
Imports System.Text.RegularExpressions

Public Class Form1
    ' State variables
    Private currentFilePath As String = ""
    ''' <summary>
    ''' Set by edits, renames and replaces; cleared by a successful save, an open, New, or answering
    ''' No on exit.
    ''' </summary>
    Private isModified As Boolean = False
    ''' <summary>
    ''' Gates the recolouring after edits, opens, replaces and formatting, and picks the wording in
    ''' the file-info label.
    ''' </summary>
    Private syntaxHighlightingEnabled As Boolean = True
    Private lastCursorPosition As Integer = 0
    ''' <summary>
    ''' Holds the offset just past the most recent find match.
    ''' </summary>
    Private lastFindPosition As Integer = 0
    Private isFindReplaceVisible As Boolean = False

    ' Colors for syntax highlighting
    Private ReadOnly tagColor As Color = Color.Blue
    ''' <summary>
    ''' HighlightHTML applies these in the order tag, attribute, value, comment, so where matches
    ''' overlap the later colour wins.
    ''' </summary>
    Private ReadOnly attributeColor As Color = Color.Red
    Private ReadOnly valueColor As Color = Color.DarkOrange
    Private ReadOnly commentColor As Color = Color.Green
    Private ReadOnly textColor As Color = Color.Black
    Private ReadOnly defaultBackground As Color = Color.White
    ''' <summary>
    ''' Background given to a find match; ClearFindHighlights paints the whole document back to
    ''' defaultBackground.
    ''' </summary>
    Private ReadOnly findHighlightColor As Color = Color.Yellow

    ' For managing highlighting
    Private isHighlighting As Boolean = False

    Public Sub New()
        ' SetupLayout writes TabIndex on the fields this call creates, so the controls must exist
        ' before it runs.
        InitializeControls() ' Initialize controls first
        SetupLayout()        ' Then setup layout
        Me.Text = "HTML File Manager 0.01"
        Me.Size = New Size(900, 800)
        Me.WindowState = FormWindowState.Maximized
        ' The editor sets its own font at creation, so this form-level font does not decide the
        ' editor's typeface.
        Me.Font = New Font("Consolas", 11)
    End Sub

    ''' <summary>
    ''' Creates every control and wires its handler. Menu items and toolbar buttons point at the
    ''' same New, Open and Save handlers, so both routes behave the same. The left side uses fixed
    ''' positions, and the rest relies on docking.
    ''' </summary>
    Private Sub InitializeControls()
        ' Menu Strip
        menuStrip = New MenuStrip()

        ' File Menu
        fileToolStripMenuItem = New ToolStripMenuItem("&File")
        ' This ToolStripMenuItem constructor takes an EventHandler, which fits OpenFile's (sender,
        ' e) signature directly.
        openToolStripMenuItem = New ToolStripMenuItem("&Open...", Nothing, AddressOf OpenFile)
        saveToolStripMenuItem = New ToolStripMenuItem("&Save", Nothing, AddressOf SaveFile)
        newToolStripMenuItem = New ToolStripMenuItem("&New", Nothing, AddressOf NewFile)
        exitToolStripMenuItem = New ToolStripMenuItem("E&xit", Nothing, AddressOf ExitApp)
        fileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {
        newToolStripMenuItem, openToolStripMenuItem, saveToolStripMenuItem,
        New ToolStripSeparator(), exitToolStripMenuItem})

        ' View Menu
        viewToolStripMenuItem = New ToolStripMenuItem("&View")
        ' The mode numbers match the cases in SetViewMode: 0 source only, 1 preview only, 2 both.
        sourceToolStripMenuItem = New ToolStripMenuItem("&Source Only", Nothing, Sub() SetViewMode(0))
        previewToolStripMenuItem = New ToolStripMenuItem("&Preview Only", Nothing, Sub() SetViewMode(1))
        bothToolStripMenuItem = New ToolStripMenuItem("&Both Views", Nothing, Sub() SetViewMode(2))
        viewToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {
        sourceToolStripMenuItem, previewToolStripMenuItem, bothToolStripMenuItem})

        ' Tools Menu
        toolsToolStripMenuItem = New ToolStripMenuItem("&Tools")
        syntaxHighlightingToolStripMenuItem = New ToolStripMenuItem("Syntax Highlighting")
        ' The lambdas let parameterless subs serve as click handlers.
        enableSyntaxHighlightingToolStripMenuItem = New ToolStripMenuItem("Enable", Nothing, Sub() EnableSyntaxHighlighting())
        disableSyntaxHighlightingToolStripMenuItem = New ToolStripMenuItem("Disable", Nothing, Sub() DisableSyntaxHighlighting())
        formatHTMLToolStripMenuItem = New ToolStripMenuItem("Format HTML", Nothing, Sub() FormatHTML())
        validateHTMLToolStripMenuItem = New ToolStripMenuItem("Validate HTML", Nothing, Sub() ValidateHTML())
        documentStatisticsToolStripMenuItem = New ToolStripMenuItem("Document Statistics", Nothing, Sub() ShowDocumentStatistics())

        syntaxHighlightingToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {
        enableSyntaxHighlightingToolStripMenuItem, disableSyntaxHighlightingToolStripMenuItem})
        toolsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {
        syntaxHighlightingToolStripMenuItem,
        New ToolStripSeparator(),
        formatHTMLToolStripMenuItem, validateHTMLToolStripMenuItem, documentStatisticsToolStripMenuItem})

        menuStrip.Items.AddRange(New ToolStripItem() {
            fileToolStripMenuItem, viewToolStripMenuItem, toolsToolStripMenuItem})

        ' Split Container for editor and preview
        splitContainer = New SplitContainer()
        splitContainer.Dock = DockStyle.Fill
        ' Vertical orientation places Panel1, the editor side, on the left and Panel2, the preview
        ' side, on the right.
        splitContainer.Orientation = Orientation.Vertical
        ' OnLoad calls SetViewMode(2) later, which resets this to half the form width.
        splitContainer.SplitterDistance = 0

        ' Create a panel for the left side
        Dim leftPanel = New Panel()
        leftPanel.Dock = DockStyle.Fill

        ' File name
        Dim lblFileName = New Label()
        lblFileName.Text = "File Name:"
        lblFileName.Location = New Point(10, 10)
        lblFileName.Size = New Size(60, 20)

        txtFileName = New TextBox()
        txtFileName.Location = New Point(75, 10)
        txtFileName.Size = New Size(290, 20)
        ' OpenFile and NewFile also set this box, which fires this handler, so they clear
        ' isModified after the assignment. The box does not change currentFilePath; it only
        ' supplies the name the Save dialog suggests.
        AddHandler txtFileName.TextChanged, AddressOf FileNameChanged

        ' Control buttons
        btnNew = New Button()
        btnNew.Text = "New"
        btnNew.Location = New Point(10, 45)
        btnNew.Size = New Size(80, 30)
        AddHandler btnNew.Click, AddressOf NewFile

        btnOpen = New Button()
        btnOpen.Text = "Open..."
        btnOpen.Location = New Point(100, 45)
        btnOpen.Size = New Size(80, 30)
        AddHandler btnOpen.Click, AddressOf OpenFile

        btnSave = New Button()
        btnSave.Text = "Save"
        btnSave.Location = New Point(190, 45)
        btnSave.Size = New Size(80, 30)
        AddHandler btnSave.Click, AddressOf SaveFile

        btnView = New Button()
        btnView.Text = "Preview"
        btnView.Location = New Point(280, 45)
        btnView.Size = New Size(80, 30)
        ' The preview is refreshed only through this button; edits do not update the browser.
        AddHandler btnView.Click, AddressOf PreviewHtml

        ' Content editor
        txtContent = New RichTextBox()
        txtContent.Multiline = True
        txtContent.ScrollBars = RichTextBoxScrollBars.Both
        txtContent.Location = New Point(10, 88)
        txtContent.Size = New Size(755, 630)
        txtContent.Font = New Font("Consolas", 11)
        txtContent.BackColor = defaultBackground
        ' Each change marks the document modified and recolours it. ApplySyntaxHighlighting
        ' detaches this handler while it changes colours.
        AddHandler txtContent.TextChanged, AddressOf ContentChanged
        ' KeyUp is where F3 is caught for find-next.
        AddHandler txtContent.KeyUp, AddressOf ContentKeyUp

        ' Find/Replace Panel
        findReplacePanel = New Panel()
        ' The panel is added to the preview side below the 560-pixel-high browser, so it is hidden
        ' whenever the preview panel is collapsed.
        findReplacePanel.Location = New Point(0, 575)
        findReplacePanel.Size = New Size(380, 140)
        findReplacePanel.BackColor = Color.LightGray
        findReplacePanel.BorderStyle = BorderStyle.FixedSingle

        ' Find fields
        lblFind = New Label()
        lblFind.Text = "Find:"
        lblFind.Location = New Point(5, 10)
        lblFind.Size = New Size(50, 20)

        txtFind = New TextBox()
        txtFind.Location = New Point(60, 10)
        txtFind.Size = New Size(310, 20)
        ' Enter in the Find box runs FindText.
        AddHandler txtFind.KeyDown, AddressOf FindTextBoxKeyDown

        lblReplace = New Label()
        lblReplace.Text = "Replace:"
        lblReplace.Location = New Point(5, 40)
        lblReplace.Size = New Size(80, 20)

        txtReplace = New TextBox()
        txtReplace.Location = New Point(85, 40)
        txtReplace.Size = New Size(285, 20)
        ' Enter in the Replace box runs ReplaceText.
        AddHandler txtReplace.KeyDown, AddressOf ReplaceTextBoxKeyDown

        ' Options
        chkMatchCase = New CheckBox()
        chkMatchCase.Text = "Match case"
        chkMatchCase.Location = New Point(5, 70)
        ' Off means FindText and ReplaceText compare with CurrentCultureIgnoreCase and the regex
        ' paths use IgnoreCase.
        chkMatchCase.Size = New Size(100, 20)

        chkWholeWord = New CheckBox()
        chkWholeWord.Text = "Whole word"
        chkWholeWord.Location = New Point(110, 70)
        ' When ticked, find and replace-all switch to a regex wrapped in \b word boundaries.
        chkWholeWord.Size = New Size(100, 20)

        ' Buttons
        btnFind = New Button()
        btnFind.Text = "Find"
        btnFind.Location = New Point(5, 100)
        btnFind.Size = New Size(80, 30)
        AddHandler btnFind.Click, AddressOf FindText

        btnReplace = New Button()
        btnReplace.Text = "Replace"
        btnReplace.Location = New Point(90, 100)
        btnReplace.Size = New Size(80, 30)
        AddHandler btnReplace.Click, AddressOf ReplaceText

        btnReplaceAll = New Button()
        btnReplaceAll.Text = "Replace All"
        btnReplaceAll.Location = New Point(175, 100)
        btnReplaceAll.Size = New Size(110, 30)
        AddHandler btnReplaceAll.Click, AddressOf ReplaceAllText

        ' Add controls to Find/Replace panel
        findReplacePanel.Controls.AddRange(New Control() {lblFind, txtFind, lblReplace, txtReplace, chkMatchCase, chkWholeWord, btnFind, btnReplace, btnReplaceAll})

        ' Add controls to left panel
        leftPanel.Controls.AddRange(New Control() {lblFileName, txtFileName, btnNew, btnOpen, btnSave, btnView, txtContent})

        ' Preview panel
        Dim previewPanel = New Panel()
        previewPanel.Dock = DockStyle.Fill

        webBrowser = New WebBrowser()
        webBrowser.Size = New Size(740, 560)
        ' Stops script error dialogs from previewed pages.
        webBrowser.ScriptErrorsSuppressed = True
        previewPanel.Controls.Add(webBrowser)
        previewPanel.Controls.Add(findReplacePanel)

        ' Status bar
        lblStatus = New Label()
        lblStatus.Dock = DockStyle.Bottom
        lblStatus.Height = 25
        lblStatus.Text = "Ready"

        ' File info bar
        lblFileInfo = New Label()
        lblFileInfo.Dock = DockStyle.Bottom
        lblFileInfo.Height = 25
        lblFileInfo.Text = "No file loaded | Syntax Highlighting: Enabled"

        ' Add panels to split container
        splitContainer.Panel1.Controls.Add(leftPanel)
        splitContainer.Panel2.Controls.Add(previewPanel)

        ' Add all controls to the form
        Me.Controls.Add(splitContainer)
        Me.Controls.Add(lblStatus)
        Me.Controls.Add(lblFileInfo)
        Me.Controls.Add(menuStrip)

        ' Registers the strip as the form's main menu so Alt-key access goes to it.
        Me.MainMenuStrip = menuStrip
        Me.ActiveControl = lblFileName
    End Sub

    ''' <summary>
    ''' Runs five independent regex checks on the raw text and reports all findings in one box.
    ''' Nothing is parsed, so text inside comments or scripts counts too. For example, `&lt;div
    ''' id="a"&gt;&lt;span id="A"&gt;` reports "Duplicate ID found: A" because IDs are compared
    ''' without case.
    ''' </summary>
    Private Sub ValidateHTML()
        Dim html = txtContent.Text
        Dim errors As New List(Of String)

        ' 1. Check for required tags
        If Not System.Text.RegularExpressions.Regex.IsMatch(html, "<html\b", RegexOptions.IgnoreCase) Then
            errors.Add("Missing <html> tag.")
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(html, "<head\b", RegexOptions.IgnoreCase) Then
            errors.Add("Missing <head> tag.")
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(html, "<body\b", RegexOptions.IgnoreCase) Then
            errors.Add("Missing <body> tag.")
        End If

        ' 2. Check for deprecated tags (HTML5 and up)
        Dim deprecatedTags = New String() {"font", "center", "marquee", "big", "tt"}
        For Each tag As String In deprecatedTags
            If System.Text.RegularExpressions.Regex.IsMatch(html, "<" & tag & "\b", RegexOptions.IgnoreCase) Then
                errors.Add("Deprecated tag found: <" & tag & ">")
            End If
        Next

        ' 3. Check for required attributes (img alt, etc.)
        Dim imgTags = System.Text.RegularExpressions.Regex.Matches(html, "<img\b[^>]*>", RegexOptions.IgnoreCase)
        For Each img As System.Text.RegularExpressions.Match In imgTags
            ' Only the attribute's presence is tested, so alt="" passes.
            If Not System.Text.RegularExpressions.Regex.IsMatch(img.Value, "\balt\s*=", RegexOptions.IgnoreCase) Then
                errors.Add("Image missing ALT attribute: " & img.Value)
            End If
        Next

        ' 4. Check for duplicate IDs
        Dim idMatches = System.Text.RegularExpressions.Regex.Matches(html, "\bid\s*=\s*[""']([^""']+)[""']", RegexOptions.IgnoreCase)
        ' The set compares without case, and each repeat after the first adds a message. Three
        ' id="x" give two messages.
        Dim ids As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each m As System.Text.RegularExpressions.Match In idMatches
            Dim idVal = m.Groups(1).Value
            If ids.Contains(idVal) Then
                errors.Add("Duplicate ID found: " & idVal)
            Else
                ids.Add(idVal)
            End If
        Next

        ' 5. Check for unclosed quotes in attributes (simple check)
        Dim quoteCount = html.Count(Function(c) c = """"c)
        If quoteCount Mod 2 <> 0 Then
            errors.Add("Possible unclosed attribute quote.")
        End If

        If errors.Count = 0 Then
            MessageBox.Show("No problems found." & vbCrLf & "HTML passed basic validation.", "HTML Validation", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Findings appear one per line in the order the checks ran.
            Dim msg = "Validation Results" & vbCrLf & "==================" & vbCrLf & vbCrLf & String.Join(vbCrLf, errors)
            MessageBox.Show(msg, "HTML Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub SetupLayout()
        ' TabIndex applies within each control's parent, so 0 to 5 order the left-panel controls
        ' and 6 to 12 order the find/replace panel.
        Dim tabIndex = 0

        txtFileName.TabIndex = tabIndex
        tabIndex += 1
        btnNew.TabIndex = tabIndex
        tabIndex += 1
        btnOpen.TabIndex = tabIndex
        tabIndex += 1
        btnSave.TabIndex = tabIndex
        tabIndex += 1
        btnView.TabIndex = tabIndex
        tabIndex += 1
        txtContent.TabIndex = tabIndex
        tabIndex += 1
        txtFind.TabIndex = tabIndex
        tabIndex += 1
        txtReplace.TabIndex = tabIndex
        tabIndex += 1
        chkMatchCase.TabIndex = tabIndex
        tabIndex += 1
        chkWholeWord.TabIndex = tabIndex
        tabIndex += 1
        btnFind.TabIndex = tabIndex
        tabIndex += 1
        btnReplace.TabIndex = tabIndex
        tabIndex += 1
        btnReplaceAll.TabIndex = tabIndex
        ' Leaves the counter at 13, the next free index.
        tabIndex += 1
    End Sub

    ''' <summary>
    ''' Counts by regex over the raw editor text and shows one summary box. Each count is a
    ''' text-pattern count, not a parsed element count.
    ''' </summary>
    Private Sub ShowDocumentStatistics()
        Dim html = txtContent.Text
        ' CRLF is listed before LF so a Windows line ending splits once, not twice. An empty
        ' document gives 1, and "a\r\nb\r\n" gives 3 because the trailing newline adds an empty
        ' last piece.
        Dim lineCount = html.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None).Length
        Dim charCount = html.Length
        ' Any "<...>" run counts once, including closing tags, comments and the doctype.
        ' "<p>hi</p>" gives 2.
        Dim tagCount = System.Text.RegularExpressions.Regex.Matches(html, "<[^>]+>", RegexOptions.IgnoreCase).Count
        ' The \b keeps "<abbr" out of the link count. "</a>" is not counted because it starts with
        ' "</".
        Dim linkCount = System.Text.RegularExpressions.Regex.Matches(html, "<a\b", RegexOptions.IgnoreCase).Count
        Dim imgCount = System.Text.RegularExpressions.Regex.Matches(html, "<img\b", RegexOptions.IgnoreCase).Count
        Dim tableCount = System.Text.RegularExpressions.Regex.Matches(html, "<table\b", RegexOptions.IgnoreCase).Count
        Dim formCount = System.Text.RegularExpressions.Regex.Matches(html, "<form\b", RegexOptions.IgnoreCase).Count
        Dim scriptCount = System.Text.RegularExpressions.Regex.Matches(html, "<script\b", RegexOptions.IgnoreCase).Count
        Dim styleCount = System.Text.RegularExpressions.Regex.Matches(html, "<style\b", RegexOptions.IgnoreCase).Count

        ' Estimate word count by removing tags and counting words
        Dim textOnly = System.Text.RegularExpressions.Regex.Replace(html, "<[^>]+>", "")
        ' \w+ also counts digits and underscores, and an entity such as &nbsp; left in the text
        ' counts as the word "nbsp".
        Dim wordCount = System.Text.RegularExpressions.Regex.Matches(textOnly, "\b\w+\b").Count

        Dim stats = $"HTML DOCUMENT STATISTICS" & vbCrLf &
                $"========================" & vbCrLf & vbCrLf &
                $"Lines: {lineCount}" & vbCrLf &
                $"Characters: {charCount}" & vbCrLf &
                $"Words (visible text): {wordCount}" & vbCrLf &
                $"HTML Tags: {tagCount}" & vbCrLf & vbCrLf &
                $"Links: {linkCount}" & vbCrLf &
                $"Images: {imgCount}" & vbCrLf &
                $"Tables: {tableCount}" & vbCrLf &
                $"Forms: {formCount}" & vbCrLf &
                $"Scripts: {scriptCount}" & vbCrLf &
                $"Styles: {styleCount}"

        MessageBox.Show(stats, "Document Statistics", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' Handle KeyDown for Find textbox (Enter triggers Find Next)
    Private Sub FindTextBoxKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' FindText ignores both arguments, so passing the key event through as plain EventArgs
            ' is enough.
            FindText(sender, e)
            ' Marks the key as handled so the text box does not process Enter further.
            e.Handled = True
        End If
    End Sub

    ' Handle KeyDown for Replace textbox (Enter triggers Replace)
    Private Sub ReplaceTextBoxKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Enter here runs a replace, not a find.
            ReplaceText(sender, e)
            e.Handled = True
        End If
    End Sub

    ' Find text in the editor
    Private Sub FindText(sender As Object, e As EventArgs)
        ' The search starts just past the current selection, so repeated calls step forward
        ' through matches. When nothing lies ahead, the search wraps once to the document start;
        ' only if that also fails does it report the text as not found.
        If String.IsNullOrEmpty(txtFind.Text) Then
            MessageBox.Show("Please enter text to find.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim searchText As String = txtFind.Text
        ' With "cat" selected at 10, the search begins at 13 and skips the current match. With a
        ' bare caret at the end, startIndex equals the text length, where Substring gives "" and
        ' IndexOf finds nothing, which leads to the wrap.
        Dim startIndex As Integer = txtContent.SelectionStart + txtContent.SelectionLength
        ' A culture-aware comparison, with case ignored unless Match case is ticked.
        Dim comparisonType As StringComparison = If(chkMatchCase.Checked, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)

        ' Handle whole word search
        If chkWholeWord.Checked Then
            ' Escape makes the typed text literal, and the \b on each side require word
            ' boundaries, so "cat" matches in "a cat." but not in "concat".
            Dim pattern As String = "\b" & System.Text.RegularExpressions.Regex.Escape(searchText) & "\b"
            Dim options As RegexOptions = If(chkMatchCase.Checked, RegexOptions.None, RegexOptions.IgnoreCase)
            ' The regex runs on the tail of the text, so match.Index is relative to startIndex.
            ' startIndex 40 with match.Index 3 selects from 43.
            Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(txtContent.Text.Substring(startIndex), pattern, options)

            If match.Success Then
                ' Found a match after the current position
                txtContent.Select(startIndex + match.Index, match.Length)
                txtContent.ScrollToCaret()
                lastFindPosition = startIndex + match.Index + match.Length

                ' Highlight the found text
                HighlightFoundText(startIndex + match.Index, match.Length)
            Else
                ' Try searching from the beginning of the document
                match = System.Text.RegularExpressions.Regex.Match(txtContent.Text, pattern, options)
                If match.Success Then
                    txtContent.Select(match.Index, match.Length)
                    txtContent.ScrollToCaret()
                    lastFindPosition = match.Index + match.Length

                    ' Highlight the found text
                    HighlightFoundText(match.Index, match.Length)
                Else
                    MessageBox.Show($"Cannot find ""{searchText}""", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Else
            ' Simple text search
            Dim index As Integer = txtContent.Text.IndexOf(searchText, startIndex, comparisonType)

            If index >= 0 Then
                ' Found a match
                txtContent.Select(index, searchText.Length)
                txtContent.ScrollToCaret()
                lastFindPosition = index + searchText.Length

                ' Highlight the found text
                HighlightFoundText(index, searchText.Length)
            Else
                ' Try searching from the beginning
                index = txtContent.Text.IndexOf(searchText, 0, comparisonType)
                If index >= 0 Then
                    txtContent.Select(index, searchText.Length)
                    txtContent.ScrollToCaret()
                    lastFindPosition = index + searchText.Length

                    ' Highlight the found text
                    HighlightFoundText(index, searchText.Length)
                Else
                    MessageBox.Show($"Cannot find ""{searchText}""", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    ' Find Next occurrence
    Private Sub FindNext(sender As Object, e As EventArgs)
        ' F3 lands here. FindText starts after the selection, so each press continues from the
        ' last match.
        FindText(sender, e)
    End Sub

    ' Replace selected text
    Private Sub ReplaceText(sender As Object, e As EventArgs)
        ' When the selection already equals the find text, it is replaced at once. Otherwise
        ' FindText selects the next match, and the second check below replaces it in the same
        ' click. Whole word is not consulted when the selection is compared.
        If String.IsNullOrEmpty(txtFind.Text) Then
            MessageBox.Show("Please enter text to find.", "Replace", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' If there's a selection, replace it
        If txtContent.SelectedText.Equals(txtFind.Text, If(chkMatchCase.Checked, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)) Then
            ' Setting SelectedText leaves the caret after the inserted text with nothing selected,
            ' so the second check below does not fire for this replacement.
            txtContent.SelectedText = txtReplace.Text
        Else
            ' Otherwise, find the next occurrence first
            FindText(sender, e)
        End If

        ' If the selection is now a match, replace it
        If txtContent.SelectionLength > 0 AndAlso txtContent.SelectedText.Equals(txtFind.Text, If(chkMatchCase.Checked, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)) Then
            txtContent.SelectedText = txtReplace.Text
            ' Marks the document, refreshes the status and recolours it, because the replaced text
            ' changes what the patterns match.
            isModified = True
            UpdateStatus()
            If syntaxHighlightingEnabled Then
                ApplySyntaxHighlighting()
            End If
        End If
    End Sub

    ' Replace all occurrences
    Private Sub ReplaceAllText(sender As Object, e As EventArgs)
        ' Both branches build one regex, count its matches and then replace with the same pattern
        ' and options, so the reported number equals the replacements made. For "a cat, a Cat"
        ' with "cat" and Match case off, it replaces 2.
        If String.IsNullOrEmpty(txtFind.Text) Then
            MessageBox.Show("Please enter text to find.", "Replace All", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim searchText As String = txtFind.Text
        Dim replaceText As String = txtReplace.Text
        Dim count As Integer = 0

        ' Handle whole word search
        If chkWholeWord.Checked Then
            ' Uses the same \b-wrapped escaped pattern as the whole-word find.
            Dim pattern As String = "\b" & System.Text.RegularExpressions.Regex.Escape(searchText) & "\b"
            Dim options As RegexOptions = If(chkMatchCase.Checked, RegexOptions.None, RegexOptions.IgnoreCase)
            Dim matches As MatchCollection = System.Text.RegularExpressions.Regex.Matches(txtContent.Text, pattern, options)
            count = matches.Count

            If count > 0 Then
                ' The lambda ignores each match and returns the replacement, so the text goes in
                ' literally with no "$" substitutions. Assigning Text fires ContentChanged for the
                ' whole document.
                txtContent.Text = System.Text.RegularExpressions.Regex.Replace(txtContent.Text, pattern, Function(m) replaceText, options)
            End If
        Else
            ' Simple text search; the replacement text goes in as typed.
            Dim options As RegexOptions = If(chkMatchCase.Checked, RegexOptions.None, RegexOptions.IgnoreCase)
            ' Escaping makes the search text literal, so characters such as "." or "(" match
            ' themselves.
            Dim pattern As String = System.Text.RegularExpressions.Regex.Escape(searchText)
            count = System.Text.RegularExpressions.Regex.Matches(txtContent.Text, pattern, options).Count

            If count > 0 Then
                txtContent.Text = System.Text.RegularExpressions.Regex.Replace(txtContent.Text, pattern, Function(m) replaceText, options)
            End If
        End If

        ' A non-zero count means the text was rewritten; the flag, the status and the colours
        ' follow from that.
        If count > 0 Then
            isModified = True
            UpdateStatus()
            If syntaxHighlightingEnabled Then
                ApplySyntaxHighlighting()
            End If
            MessageBox.Show($"Replaced {count} occurrence(s).", "Replace All", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Zero matches leave the text untouched.
            MessageBox.Show($"Cannot find ""{searchText}""", "Replace All", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ' Highlight found text temporarily
    Private Sub HighlightFoundText(startIndex As Integer, length As Integer)
        ' Clear earlier find highlights
        ClearFindHighlights()

        ' Select the found text
        txtContent.Select(startIndex, length)

        ' Apply a temporary highlight
        txtContent.SelectionBackColor = findHighlightColor

        ' Scroll to make the found text visible
        txtContent.ScrollToCaret()
    End Sub

    ' Clear temporary find highlights
    Private Sub ClearFindHighlights()
        ' Store current selection
        Dim currentStart As Integer = txtContent.SelectionStart
        ' SelectAll below moves the selection, so the start and length are saved first. Restoring
        ' them keeps the caret where the user or FindText left it.
        Dim currentLength As Integer = txtContent.SelectionLength

        ' Select all text
        txtContent.SelectAll()
        ' Clear all background colors
        txtContent.SelectionBackColor = defaultBackground

        ' Restore the original selection
        txtContent.SelectionStart = currentStart
        txtContent.SelectionLength = currentLength
    End Sub

    ' Mark file as modified when name changes
    Private Sub FileNameChanged(sender As Object, e As EventArgs)
        ' Programmatic assignments in OpenFile and NewFile also land here, which is why those
        ' methods clear the flag after setting the name.
        isModified = True
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Every text change passes through here, including the assignments in OpenFile, NewFile,
    ''' FormatHTML and ReplaceAllText, unless ApplySyntaxHighlighting has detached it.
    ''' </summary>
    Private Sub ContentChanged(sender As Object, e As EventArgs)
        ' Prevent infinite recursion
        If isHighlighting Then Return

        ' Edited or replaced text carries no find highlight
        ClearFindHighlights()
        isModified = True
        UpdateStatus()

        ' Apply syntax highlighting if enabled
        If syntaxHighlightingEnabled Then
            ' The flag is raised around the call so that a change event arriving during
            ' recolouring returns at the guard above.
            isHighlighting = True
            ApplySyntaxHighlighting()
            isHighlighting = False
        End If
    End Sub

    Private Sub ContentKeyUp(sender As Object, e As KeyEventArgs)
        ' Track cursor position for F3 find next
        lastCursorPosition = txtContent.SelectionStart

        ' Handle F3 for Find Next
        If e.KeyCode = Keys.F3 Then
            ' FindNext reads the Find box, so pressing F3 with that box empty shows the "enter
            ' text" prompt.
            FindNext(sender, e)
        End If
    End Sub

    ' Syntax highlighting - preserves cursor position and selection
    Private Sub ApplySyntaxHighlighting()
        ' Store current selection
        Dim currentSelectionStart As Integer = txtContent.SelectionStart
        ' HighlightHTML colours by moving the selection and ends with it at 0. The start and
        ' length saved here are what give the user back their caret and selection afterwards.
        Dim currentSelectionLength As Integer = txtContent.SelectionLength

        ' Disable events to prevent recursion
        RemoveHandler txtContent.TextChanged, AddressOf ContentChanged

        ' Apply the highlighting
        HighlightHTML()

        ' Restore selection
        txtContent.SelectionStart = currentSelectionStart
        ' Start is restored before length, so the length applies from the saved start.
        txtContent.SelectionLength = currentSelectionLength

        ' Ensure the cursor is visible
        txtContent.ScrollToCaret()

        ' Re-enable events
        AddHandler txtContent.TextChanged, AddressOf ContentChanged
    End Sub

    ' HTML highlighting logic
    Private Sub HighlightHTML()
        ' Save the current text
        Dim currentText As String = txtContent.Text

        ' Reset formatting for the entire document
        txtContent.SelectAll()
        ' Resets every character to black first, so text that no longer matches a pattern does not
        ' keep an old colour.
        txtContent.SelectionColor = textColor
        txtContent.SelectionStart = 0

        ' For `<a href="x">` the tag pattern colours the whole tag blue, "href=" then turns red,
        ' and `="x"` turns orange, including the "=". These patterns scan the whole text, so `a=1`
        ' inside a script is coloured as an attribute too.
        Dim patterns As New Dictionary(Of String, Color) From {
        {"<\s*[^>]+>", tagColor},               ' All HTML tags
        {"\b(\w+)\s*=", attributeColor},        ' Attribute names
        {"=\s*[""'][^""']*[""']", valueColor},  ' Attribute values in quotes
        {"<!--.*?-->", commentColor}            ' Comments, last so that no tag colour covers them
    }

        ' Apply highlighting for each pattern
        For Each pattern In patterns
            ' Singleline lets "." in the comment pattern cross newlines, so a multi-line comment
            ' is one match, and the lazy .*? stops at the first "-->". Matching here is
            ' case-sensitive.
            Dim matches = System.Text.RegularExpressions.Regex.Matches(currentText, pattern.Key, RegexOptions.Singleline)
            For Each match As System.Text.RegularExpressions.Match In matches
                ' Colouring works only through the selection, which is why every caller saves and
                ' restores it.
                txtContent.Select(match.Index, match.Length)
                txtContent.SelectionColor = pattern.Value
            Next
        Next

        ' Precise highlighting of entire opening and closing tags with their attributes
        Dim openTags As String() = {"<!DOCTYPE", "<h1", "</h1>", "<h2", "</h2>",
                               "<h3", "</h3>", "<div", "</div>", "<span", "</span>",
                               "<input", "<button", "<form", "</form>",
                               "<table", "</table>", "<tr", "</tr>", "<td", "</td>",
                               "<th", "</th>", "<ul", "</ul>", "<li", "</li>",
                               "<script", "</script>", "<style", "</style>"}

        ' A second pass recolours each listed tag from its "<" to the next ">" in the tag colour,
        ' on top of the first pass. `<div class="x">` therefore ends up entirely blue, with no red
        ' or orange inside.
        For Each tag As String In openTags
            ' Escaped literal prefixes with IgnoreCase and no word boundary: "<DIV" matches, and
            ' "<th" also matches "<thead".
            Dim tagMatches = System.Text.RegularExpressions.Regex.Matches(currentText, System.Text.RegularExpressions.Regex.Escape(tag), RegexOptions.IgnoreCase)
            For Each match As System.Text.RegularExpressions.Match In tagMatches
                ' Highlight the entire tag including attributes
                Dim endTagIndex As Integer = currentText.IndexOf(">", match.Index)
                ' IndexOf returns -1 when no ">" follows, which fails this test and leaves an
                ' unterminated tag as the first pass coloured it.
                If endTagIndex > match.Index Then
                    txtContent.Select(match.Index, endTagIndex - match.Index + 1)
                    txtContent.SelectionColor = tagColor
                End If
            Next
        Next

        ' Reset selection back to the beginning
        txtContent.SelectionStart = 0
        ' Leaves a collapsed caret at 0; ApplySyntaxHighlighting then puts back the saved
        ' selection.
        txtContent.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Copies the text character by character, inserting a newline and tabs only before a "&lt;"
    ''' that directly follows "&gt;". Existing whitespace is kept as is.
    ''' "&lt;ul&gt;&lt;li&gt;a&lt;/li&gt;&lt;/ul&gt;" becomes "&lt;ul&gt;", then tab
    ''' "&lt;li&gt;a&lt;/li&gt;", then "&lt;/ul&gt;": "&lt;/li&gt;" stays on its line because "a"
    ''' precedes it.
    ''' </summary>
    Private Sub FormatHTML()
        Dim html As String = txtContent.Text
        Dim sb As New System.Text.StringBuilder()
        Dim indentLevel As Integer = 0
        Dim inTag As Boolean = False
        Dim inComment As Boolean = False

        For i As Integer = 0 To html.Length - 1
            ' Check for comment start
            If i < html.Length - 3 AndAlso html.Substring(i, 4) = "<!--" Then
                ' The flag is set on the comment's own "<", so that "<" is copied plainly with no
                ' newline or indent change.
                inComment = True
            End If

            ' Check for comment end
            If i > 1 AndAlso html.Substring(i - 2, 3) = "-->" Then
                inComment = False
            End If

            ' Handle tags
            If html(i) = "<" AndAlso Not inComment Then
                ' A "<" at the very end gets a space as its next character, so it counts as an
                ' opening tag.
                Dim nextChar As Char = If(i < html.Length - 1, html(i + 1), " "c)
                ' A closing tag steps back before its line
                If nextChar = "/" Then
                    ' The level drops before the newline below, so a closing tag lines up with its
                    ' opening tag.
                    indentLevel = Math.Max(0, indentLevel - 1)
                End If

                ' Add newline before opening tag if not first tag
                If i > 0 AndAlso html(i - 1) = ">" Then
                    ' Only tags that touch the previous tag move to a new line; text between tags
                    ' keeps them together.
                    sb.AppendLine()
                    sb.Append(New String(vbTab, indentLevel))
                End If

                sb.Append(html(i))
                ' inTag limits the self-closing check below to a "/" inside "<...>".
                inTag = True

                ' An opening tag indents what follows; a "<!" tag such as the doctype does not
                If nextChar <> "/" AndAlso nextChar <> "!" Then
                    indentLevel += 1
                End If
            ElseIf html(i) = ">" AndAlso Not inComment Then
                sb.Append(html(i))
                inTag = False
            ElseIf html(i) = "/" AndAlso inTag AndAlso Not inComment Then
                ' Check if next char is > for self-closing tag
                If i < html.Length - 1 AndAlso html(i + 1) = ">" Then
                    ' Self-closing tag
                    indentLevel = Math.Max(0, indentLevel - 1)
                End If
                sb.Append(html(i))
            Else
                sb.Append(html(i))
            End If
        Next

        ' Assigning Text fires ContentChanged, which marks the document modified.
        txtContent.Text = sb.ToString()

        If syntaxHighlightingEnabled Then
            ApplySyntaxHighlighting()
        End If
    End Sub

    ''' <summary>
    ''' Sets the switch and the menu ticks, recolours the current text and rewrites the file-info
    ''' label.
    ''' </summary>
    Private Sub EnableSyntaxHighlighting()
        syntaxHighlightingEnabled = True
        enableSyntaxHighlightingToolStripMenuItem.Checked = True
        disableSyntaxHighlightingToolStripMenuItem.Checked = False
        ' Restores the white background, which also covers any find highlight.
        txtContent.BackColor = defaultBackground
        ApplySyntaxHighlighting()
        UpdateFileInfo()
    End Sub

    ''' <summary>
    ''' Paints all text black but leaves background colours as they are.
    ''' </summary>
    Private Sub DisableSyntaxHighlighting()
        syntaxHighlightingEnabled = False
        enableSyntaxHighlightingToolStripMenuItem.Checked = False
        disableSyntaxHighlightingToolStripMenuItem.Checked = True

        ' Remove all highlighting
        txtContent.SelectAll()
        txtContent.SelectionColor = textColor
        ' Collapses the selection to the start of the document.
        txtContent.SelectionStart = 0

        txtContent.BackColor = defaultBackground
        UpdateFileInfo()
    End Sub

    ''' <summary>
    ''' Produces "Ready" or "Modified", with " - name.html" added when a path is known. The name
    ''' comes from the path, not from the file-name box.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim statusText As String = "Ready"

        If isModified Then
            statusText = "Modified"
        End If

        If Not String.IsNullOrEmpty(currentFilePath) Then
            statusText += $" - {System.IO.Path.GetFileName(currentFilePath)}"
        End If

        lblStatus.Text = statusText
    End Sub

    ''' <summary>
    ''' Builds the file-info label from disk. Size and last-write time come from the saved file, so
    ''' unsaved edits do not change them.
    ''' </summary>
    Private Sub UpdateFileInfo()
        Dim fileInfo As String

        If String.IsNullOrEmpty(currentFilePath) Then
            fileInfo = "New document"
        Else
            ' FileInfo reads Length and LastWriteTime from the file at currentFilePath.
            Dim fileInfoObj As New System.IO.FileInfo(currentFilePath)
            fileInfo = String.Format("Path: {0} | Size: {1} bytes | Modified: {2}",
                                   System.IO.Path.GetDirectoryName(currentFilePath),
                                   fileInfoObj.Length,
                                   fileInfoObj.LastWriteTime)
        End If

        Dim highlightingStatus = If(syntaxHighlightingEnabled, "Enabled", "Disabled")
        ' The highlighting state is added in both cases, whether or not a path is known.
        fileInfo += $" | Syntax Highlighting: {highlightingStatus}"

        lblFileInfo.Text = fileInfo
    End Sub

    Private Sub OpenFile(sender As Object, e As EventArgs)
        ' The save-changes prompt: Yes saves first, No discards the edits and Cancel stops the
        ' open.
        If isModified Then
            Dim result As DialogResult = MessageBox.Show("Current file has been modified. Save changes?",
                                                       "Open File",
                                                       MessageBoxButtons.YesNoCancel,
                                                       MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                SaveFile(sender, e)
                ' SaveFile leaves isModified set when its dialog is cancelled or the write fails;
                ' the open is then abandoned so the unsaved text is not replaced.
                If isModified Then Return
            ElseIf result = DialogResult.Cancel Then
                Return
            End If
        End If

        Using openDialog As New OpenFileDialog()
            openDialog.Filter = "HTML Files (*.html;*.htm)|*.html;*.htm|All Files (*.*)|*.*"
            openDialog.Title = "Open HTML File"

            If openDialog.ShowDialog() = DialogResult.OK Then
                Try
                    ' The file is read before any field changes, so a failed read leaves the
                    ' current document and path as they were.
                    Dim fileText As String = System.IO.File.ReadAllText(openDialog.FileName)
                    currentFilePath = openDialog.FileName
                    txtFileName.Text = System.IO.Path.GetFileName(currentFilePath)
                    txtContent.Text = fileText
                    ' Must follow the two assignments above, because the name box and the editor
                    ' both fire handlers that set the flag.
                    isModified = False

                    ' Apply syntax highlighting
                    If syntaxHighlightingEnabled Then
                        ApplySyntaxHighlighting()
                    End If

                    ' Refreshes the labels after the flag is cleared, so they show the new path
                    ' with no "Modified".
                    UpdateFileInfo()
                    UpdateStatus()
                Catch ex As Exception
                    MessageBox.Show("Error opening file: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub SaveFile(sender As Object, e As EventArgs)
        ' With no path, the dialog picks one. Cancelling leaves both the path and isModified
        ' unchanged, and the callers test that flag.
        If String.IsNullOrEmpty(currentFilePath) Then
            Using saveDialog As New SaveFileDialog()
                saveDialog.Filter = "HTML Files (*.html;*.htm)|*.html;*.htm|All Files (*.*)|*.*"
                saveDialog.Title = "Save HTML File"
                ' Suggests the name typed in the box, or "new_document.html" when the box is
                ' empty.
                saveDialog.FileName = If(String.IsNullOrEmpty(txtFileName.Text), "new_document.html", txtFileName.Text)

                If saveDialog.ShowDialog() = DialogResult.OK Then
                    ' The chosen path is stored before writing, and later saves write to it
                    ' without asking.
                    currentFilePath = saveDialog.FileName
                    SaveFileContent()
                End If
            End Using
        Else
            SaveFileContent()
        End If
    End Sub

    Private Sub SaveFileContent()
        Try
            ' WriteAllText without an encoding argument writes UTF-8 without a byte-order mark.
            System.IO.File.WriteAllText(currentFilePath, txtContent.Text)
            ' The flag clears only after the write returns; an exception skips to the Catch with
            ' the flag still set.
            isModified = False
            UpdateStatus()
            UpdateFileInfo()
            MessageBox.Show("File saved successfully.", "Save", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Error saving file: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub NewFile(sender As Object, e As EventArgs)
        ' Uses the same prompt and stop rule as OpenFile.
        If isModified Then
            Dim result As DialogResult = MessageBox.Show("Current file has been modified. Save changes?",
                                                       "New File",
                                                       MessageBoxButtons.YesNoCancel,
                                                       MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                SaveFile(sender, e)
                If isModified Then Return
            ElseIf result = DialogResult.Cancel Then
                Return
            End If
        End If

        ' Clearing the path makes the next Save ask for a location.
        currentFilePath = ""
        txtFileName.Text = "new_document.html"
        txtContent.Text = "<!DOCTYPE html>" & vbCrLf &
                      "<html>" & vbCrLf &
                      "<head>" & vbCrLf &
                      "    <title>New Document</title>" & vbCrLf &
                      "</head>" & vbCrLf &
                      "<body>" & vbCrLf &
                      "    <h1>New HTML Document</h1>" & vbCrLf &
                      "    <p>Edit this content...</p>" & vbCrLf &
                      "</body>" & vbCrLf &
                      "</html>"
        ' Cleared after both assignments above, which fire handlers that set the flag.
        isModified = False

        ' Apply syntax highlighting
        If syntaxHighlightingEnabled Then
            ApplySyntaxHighlighting()
        End If

        UpdateStatus()
        UpdateFileInfo()
    End Sub

    Private Sub PreviewHtml(sender As Object, e As EventArgs)
        If Not String.IsNullOrEmpty(txtContent.Text) Then
            ' DocumentText loads the string straight into the browser; an empty editor shows the
            ' placeholder page.
            webBrowser.DocumentText = txtContent.Text
        Else
            webBrowser.DocumentText = "<html><body><h3>No content to preview</h3></body></html>"
        End If
    End Sub

    Private Sub SetViewMode(mode As Integer)
        ' Collapsing one panel gives the other the whole container.
        Select Case mode
            Case 0 ' Source Only
                splitContainer.Panel1Collapsed = False
                splitContainer.Panel2Collapsed = True
                splitContainer.SplitterDistance = Me.Width
            Case 1 ' Preview Only
                splitContainer.Panel2Collapsed = False
                splitContainer.Panel1Collapsed = True
            Case 2 ' Both Views
                splitContainer.Panel1Collapsed = False
                splitContainer.Panel2Collapsed = False
                ' Backslash is integer division: a 1801-pixel form gives 900.
                splitContainer.SplitterDistance = Me.Width \ 2 ' Integer division
        End Select
    End Sub

    ''' <summary>
    ''' Yes saves and then closes. If that save is cancelled or fails, the flag stays set and
    ''' OnFormClosing asks again. Cancel does nothing.
    ''' </summary>
    Private Sub ExitApp(sender As Object, e As EventArgs)
        If isModified Then
            Dim result As DialogResult = MessageBox.Show("Save changes before exiting?",
                                                       "Exit",
                                                       MessageBoxButtons.YesNoCancel,
                                                       MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                SaveFile(sender, e)
                Me.Close()
            ElseIf result = DialogResult.No Then
                ' Drop the changes so that OnFormClosing does not ask a second time
                isModified = False
                Me.Close()
            End If
        Else
            ' With no unsaved edits, the form closes; OnFormClosing finds the flag clear and does
            ' not ask.
            Me.Close()
        End If
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        ' Runs the base OnLoad first, so the form's Load event is raised before the setup below.
        MyBase.OnLoad(e)

        ' Initialize view mode
        SetViewMode(2)

        ' Initialize syntax highlighting
        EnableSyntaxHighlighting()

        ' Create new file on startup
        NewFile(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Covers every way the form closes, including Me.Close from ExitApp. Cancel keeps the form
    ''' open, and No lets it close without saving.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If isModified Then
            Dim result As DialogResult = MessageBox.Show("Save changes before closing?",
                                                       "Close",
                                                       MessageBoxButtons.YesNoCancel,
                                                       MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                SaveFile(Nothing, EventArgs.Empty)
                ' Closing is cancelled when the save was cancelled or failed, since the flag is
                ' then still set.
                e.Cancel = isModified
            ElseIf result = DialogResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Windows Forms dialogs and the WebBrowser control need a single-threaded apartment on the UI
    ''' thread.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Runs the message loop until this form closes.
        Application.Run(New Form1())
    End Sub
End Class
