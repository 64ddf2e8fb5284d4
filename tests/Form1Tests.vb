' Each test starts Form1 as its own Sub Main does and uses it through its menu and buttons.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each xUnit test gets a fresh instance, so the constructor and Dispose delete this file
    ''' around every test, and Form1 starts with no saved settings unless a test writes one first.
    ''' </summary>
    ReadOnly settingsFile As String = Application.StartupPath & "/polskitext_settings.xml"
    ''' <summary>
    ''' These are the expected rows for the vertical layout: nine rows of two buttons, each holding
    ''' a capital and its small letter.
    ''' </summary>
    ReadOnly vertical As String() = {"Ąą", "Ćć", "Ęę", "Łł", "Ńń", "Óó", "Śś", "Źź", "Żż"}
    ''' <summary>
    ''' These are the expected rows for the horizontal layout: two rows of nine buttons, the
    ''' capitals above the small letters.
    ''' </summary>
    ReadOnly horizontal As String() = {"ĄĆĘŁŃÓŚŹŻ", "ąćęłńóśźż"}
    ' Closes the notice that the first click of each Form1 shows as a modal MsgBox.
    ReadOnly closer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' CloseNotice adds one for each notice it closes, and
    ''' ClickCopiesLetterAndMarksItsButtonWithOneNotice checks it.
    ''' </summary>
    Dim noticesClosed As Integer

    Public Sub New()
        File.Delete(settingsFile)
        AddHandler closer.Tick, AddressOf CloseNotice
        ' A Windows Forms timer raises Tick on the UI thread, so it still fires while a modal
        ' MsgBox runs its own message loop, which would otherwise block the test.
        closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        File.Delete(settingsFile)
    End Sub

    Sub CloseNotice(sender As Object, e As EventArgs)
        ' Any open form that is not a Form1 counts as a notice. ToList takes a snapshot first,
        ' because closing a form changes Application.OpenForms during the loop.
        For Each notice In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is Form1).ToList()
            notice.Close()
            noticesClosed += 1
        Next
    End Sub

    Function Started() As Form1
        Dim form As New Form1
        ' Show, not ShowDialog, returns at once, so the test can keep driving the form.
        form.Show()
        Return form
    End Function

    Function Buttons(form As Form1) As Button()
        ' Cast throws if any control on the form is not a Button, so this also asserts that the
        ' form holds only buttons.
        Return form.Controls.Cast(Of Button)().ToArray()
    End Function

    ' The buttons' letters, a string for each row from top to bottom, read left to right.
    Function Rows(form As Form1) As String()
        ' Buttons with the same Top form one row. For example, the vertical layout gives nine
        ' groups of two, and each group's texts are joined in order of Left.
        Return Buttons(form).GroupBy(Function(b) b.Top).OrderBy(Function(row) row.Key) _
            .Select(Function(row) String.Concat(row.OrderBy(Function(b) b.Left).Select(Function(b) b.Text))).ToArray()
    End Function

    Function Captions(form As Form1) As String()
        ' This returns the captions of MenuItem1's sub-items in their menu order.
        Return form.MenuItem1.MenuItems.Cast(Of MenuItem)().Select(Function(item) item.Text).ToArray()
    End Function

    Function Copy(form As Form1, letter As String) As String
        ' Single fails the test if no button, or more than one, has this text. The clipboard is
        ' read right after the click.
        Buttons(form).Single(Function(b) b.Text = letter).PerformClick()
        Return Clipboard.GetText()
    End Function

    ' Small buttons, horizontal, HTML codes, and the window moved.
    Sub ChangeAllOptions(form As Form1, location As Point)
        ' The tests show that each of these items toggles one option: MenuItem2 the button size,
        ' MenuItem3 the layout, and MenuItem4 the output.
        form.MenuItem2.PerformClick()
        form.MenuItem3.PerformClick()
        form.MenuItem4.PerformClick()
        form.Location = location
    End Sub

    <Fact>
    Sub StartWithoutSettingsShowsBigVerticalButtons()
        Using form = Started()
            Assert.Equal("Polski", form.Text)
            Assert.Equal("&Options", form.Menu.MenuItems(0).Text)
            Assert.Equal({"&Small Buttons", "&Horizontal", "Out&put HTML codes", "&Restore Defaults", "H&elp"}, Captions(form))
            Assert.Equal(vertical, Rows(form))
            Assert.All(Buttons(form), Sub(b) Assert.Equal(New Size(50, 36), b.Size))
            Assert.Equal(New Size(124, 420), form.Size)
        End Using
    End Sub

    <Fact>
    Sub ClickCopiesLetterAndMarksItsButtonWithOneNotice()
        Using form = Started()
            ' Only the first click should raise the notice, and both copies must still reach the
            ' clipboard.
            Assert.Equal("ł", Copy(form, "ł"))
            Assert.Equal("Ż", Copy(form, "Ż"))
            ' Only the most recently clicked button stays Wheat, and the earlier "ł" is back to
            ' White.
            Assert.All(Buttons(form), Sub(b) Assert.Equal(If(b.Text = "Ż", Color.Wheat, Color.White), b.BackColor))
            Assert.Equal(1, noticesClosed)
        End Using
    End Sub

    <Fact>
    Sub HtmlCodesItemSwitchesOutputBothWays()
        Using form = Started()
            form.MenuItem4.PerformClick()
            Assert.Equal("Out&put characters", form.MenuItem4.Text)
            Assert.Equal("&#280;", Copy(form, "Ę"))
            form.MenuItem4.PerformClick()
            Assert.Equal("Out&put HTML codes", form.MenuItem4.Text)
            Assert.Equal("ó", Copy(form, "ó"))
        End Using
    End Sub

    <Fact>
    Sub EachLetterGivesItsOwnHtmlCode()
        ' Ó and ó use named entities, while the other letters use decimal code points. For
        ' example, Ą is U+0104, which is 260.
        Dim codes = {"&#260;", "&#262;", "&#280;", "&#321;", "&#323;", "&Oacute;", "&#346;", "&#377;", "&#379;",
                     "&#261;", "&#263;", "&#281;", "&#322;", "&#324;", "&oacute;", "&#347;", "&#378;", "&#380;"}
        Using form = Started()
            form.MenuItem4.PerformClick()
            ' Each Char from the string is widened to a String for Copy, so it matches the button
            ' texts.
            Assert.Equal(codes, "ĄĆĘŁŃÓŚŹŻąćęłńóśźż".Select(Function(letter) Copy(form, letter)).ToArray())
        End Using
    End Sub

    <Fact>
    Sub SizeItemLaysButtonsOutAtTheOtherSize()
        Using form = Started()
            form.MenuItem2.PerformClick()
            Assert.Equal("&Big Buttons", form.MenuItem2.Text)
            Assert.Equal(vertical, Rows(form))
            Assert.All(Buttons(form), Sub(b) Assert.Equal(New Size(30, 24), b.Size))
            ' The small buttons shrink only the height, from 420 to 310, and the width stays 124.
            Assert.Equal(New Size(124, 310), form.Size)
            form.MenuItem2.PerformClick()
            Assert.Equal("&Small Buttons", form.MenuItem2.Text)
            Assert.All(Buttons(form), Sub(b) Assert.Equal(New Size(50, 36), b.Size))
            Assert.Equal(New Size(124, 420), form.Size)
        End Using
    End Sub

    <Fact>
    Sub LayoutItemSwitchesBetweenRowsAndColumns()
        Using form = Started()
            form.MenuItem3.PerformClick()
            Assert.Equal("&Vertical", form.MenuItem3.Text)
            Assert.Equal(horizontal, Rows(form))
            Assert.Equal(New Size(500, 140), form.Size)
            form.MenuItem3.PerformClick()
            Assert.Equal("&Horizontal", form.MenuItem3.Text)
            Assert.Equal(vertical, Rows(form))
        End Using
    End Sub

    <Fact>
    Sub RestoreDefaultsGoesBackToBigVerticalCharactersAtOrigin()
        Using form = Started()
            ChangeAllOptions(form, New Point(70, 80))
            ' MenuItem5 is the Restore Defaults item.
            form.MenuItem5.PerformClick()
            Assert.Equal({"&Small Buttons", "&Horizontal", "Out&put HTML codes"}, Captions(form).Take(3))
            Assert.Equal(vertical, Rows(form))
            Assert.Equal(New Size(124, 420), form.Size)
            Assert.Equal(New Point(0, 0), form.Location)
            ' A plain letter here shows that the HTML output was switched back off.
            Assert.Equal("ą", Copy(form, "ą"))
        End Using
    End Sub

    <Fact>
    Sub ClosingKeepsLayoutAndPositionButNotHtmlCodes()
        Using form = Started()
            ChangeAllOptions(form, New Point(30, 40))
            ' Closing is what writes the settings file; Dispose at End Using comes after.
            form.Close()
        End Using
        Assert.Contains("<horizontal>True</horizontal>", File.ReadAllText(settingsFile))
        Using form = Started()
            ' The size and layout survive the restart, but the output caption shows that HTML mode
            ' does not.
            Assert.Equal({"&Big Buttons", "&Vertical", "Out&put HTML codes"}, Captions(form).Take(3))
            Assert.Equal(horizontal, Rows(form))
            ' Small buttons in the horizontal layout give 320 by 112.
            Assert.Equal(New Size(320, 112), form.Size)
            Assert.Equal(New Point(30, 40), form.Location)
            Assert.Equal("Ś", Copy(form, "Ś"))
        End Using
    End Sub

    <Fact>
    Sub SettingsLackingElementsLeavePositionAtOriginAndFlagsUnset()
        ' Only the horizontal element is present, so the size must stay big and the position must
        ' fall back to the origin.
        File.WriteAllText(settingsFile, "<?xml version=""1.0""?><settings><horizontal>True</horizontal></settings>")
        Using form = Started()
            Assert.Equal({"&Big Buttons", "&Vertical"}, Captions(form).Take(2))
            Assert.Equal(horizontal, Rows(form))
            Assert.Equal(New Point(0, 0), form.Location)
        End Using
    End Sub

    <Fact>
    Sub HelpHandsThePageBesideTheProgramToTheViewer()
        Dim viewer = Path.GetTempFileName()
        Dim seen = viewer & ".seen"
        ' The script writes its first argument to a .part file and then renames it, so the .seen
        ' file appears only once it is complete.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > " & viewer & ".part && mv " & viewer & ".part " & seen & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & viewer).WaitForExit()
        ' The test expects Help to launch the program named here, passing the page's path.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Try
            Using form = Started()
                form.MenuItem6.PerformClick()
            End Using
            Dim waited = Diagnostics.Stopwatch.StartNew()
            ' The viewer runs as a separate process, so the test polls for up to ten seconds
            ' instead of reading at once.
            While Not File.Exists(seen) AndAlso waited.ElapsedMilliseconds < 10000
                Threading.Thread.Sleep(50)
            End While
            Assert.Equal(Application.StartupPath & "/polskitext_readme.html", File.ReadAllText(seen).Trim())
            ' Under dotnet test the built program's folder is the tests' own, not Application.StartupPath.
            Dim built = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "polskitext_readme.html")
            Assert.Contains("Restore Defaults", File.ReadAllText(built))
        Finally
            ' The Finally block removes both temporary files even when an assertion fails.
            File.Delete(viewer)
            File.Delete(seen)
        End Try
    End Sub
End Class
