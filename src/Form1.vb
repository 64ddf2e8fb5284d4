' Shows a form of eighteen buttons, each labelled with one Polish letter, and copies the clicked
' letter to the clipboard either as the character itself or as its HTML code. Three flags for
' button size, orientation and output form are shared by the menu handlers, the layout builder and
' the settings code. On load the lookup tables are filled, settings come from an XML file beside
' the executable or from defaults, the menu captions are matched to the flags, and the buttons are
' built. Any change of size or orientation resizes the form and replaces every button. The
' settings writer uses the same element names the loader reads.
Partial Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' True gives 50×36 buttons with a 15.75-point font; False gives 30×24 buttons with an
    ''' 11.25-point font.
    ''' </summary>
    Dim bigbuts As Boolean
    Dim horizontal As Boolean
    ''' <summary>
    ''' When True, a click copies the matching myhex entry instead of the letter; this flag is not
    ''' written to the settings file.
    ''' </summary>
    Dim hexcode As Boolean
    ''' <summary>
    ''' Entry i is the HTML code for the character at position i of polishstring, so both must keep
    ''' the same order and length of eighteen.
    ''' </summary>
    Dim myhex(17) As String
    Dim polishstring As String

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Must run before setuplabels, which takes every button caption from polishstring.
    ''' </summary>
    Sub initialisearrays()
        polishstring = "ĄĆĘŁŃÓŚŹŻąćęłńóśźż"
        myhex(0) = "&#260;"
        myhex(1) = "&#262;"
        myhex(2) = "&#280;"
        myhex(3) = "&#321;"
        myhex(4) = "&#323;"
        myhex(5) = "&Oacute;"
        myhex(6) = "&#346;"
        myhex(7) = "&#377;"
        myhex(8) = "&#379;"
        myhex(9) = "&#261;"
        myhex(10) = "&#263;"
        myhex(11) = "&#281;"
        myhex(12) = "&#322;"
        myhex(13) = "&#324;"
        myhex(14) = "&oacute;"
        myhex(15) = "&#347;"
        myhex(16) = "&#378;"
        myhex(17) = "&#380;"

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        hexcode = Not hexcode
        If hexcode Then
            MenuItem4.Text = "Out&put characters"
        Else
            MenuItem4.Text = "Out&put HTML codes"
        End If

    End Sub

    Private Sub butsizeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        bigbuts = Not bigbuts
        If bigbuts Then
            MenuItem2.Text = "&Small Buttons"
        Else
            MenuItem2.Text = "&Big Buttons"
        End If
        ' The buttons are rebuilt because their size, position and font are fixed when each one is
        ' created.
        setuplabels()
    End Sub

    Private Sub horizontalClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        horizontal = Not horizontal
        If horizontal Then
            MenuItem3.Text = "&Vertical"
        Else
            MenuItem3.Text = "&Horizontal"
        End If
        setuplabels()
    End Sub

    Sub setuplabels()
        If horizontal Then
            If bigbuts Then
                Me.Size = New System.Drawing.Size(500, 140)

            Else
                Me.Size = New System.Drawing.Size(320, 112)
            End If

        Else
            If bigbuts Then
                Me.Size = New System.Drawing.Size(124, 420)
            Else
                Me.Size = New System.Drawing.Size(124, 310)
            End If
        End If

        ' Removes the previous buttons, freeing them and their fonts, before the new set is built.
        Dim oldbut As Integer
        ' Counting down from the last index means an entry dropping out of the collection cannot
        ' shift the indices still to be visited.
        For oldbut = Me.Controls.Count - 1 To 0 Step -1
            Me.Controls(oldbut).Font.Dispose()
            Me.Controls(oldbut).Dispose()
        Next
        Me.Controls.Clear()
        Dim xpos As Integer
        Dim ypos As Integer
        Dim mybut As Button
        ' Two rows of nine buttons give eighteen buttons, one for each character of polishstring.
        For ypos = 0 To 1
            For xpos = 0 To 8
                mybut = New Button
                If bigbuts Then
                    mybut.Width = 50
                    mybut.Height = 36
                    If horizontal Then
                        ' Each step is the button size plus a 4-pixel gap; for example, xpos 8 in
                        ' big horizontal mode starts at 8*54+6 = 438, so its right edge at 488
                        ' fits the 500-wide form.
                        mybut.Location = New System.Drawing.Point(xpos * 54 + 6, ypos * 40 + 6)
                    Else
                        mybut.Location = New System.Drawing.Point(ypos * 54 + 6, xpos * 40 + 2)
                    End If
                    mybut.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Else
                    mybut.Width = 30
                    mybut.Height = 24
                    If horizontal Then
                        ' For example, xpos 8 starts at 8*34+4 = 276 and ends at 306 inside the
                        ' 320-wide form.
                        mybut.Location = New System.Drawing.Point(xpos * 34 + 4, ypos * 28 + 2)
                    Else
                        mybut.Location = New System.Drawing.Point(ypos * 54 + 16, xpos * 28 + 2)
                    End If
                    mybut.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                End If
                mybut.BackColor = Color.White
                ' Row-major index: ypos 1, xpos 3 gives 3+9 = 12, so the second row holds
                ' characters 9 to 17.
                mybut.Text = polishstring.Substring(xpos + ypos * 9, 1)
                ' All buttons share one handler, which finds the clicked button through sender.
                AddHandler mybut.Click, AddressOf butClick
                Me.Controls.Add(mybut)
            Next
        Next
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        defaultoptions()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialisearrays()
        settings()
        setuplabels()

        'set location of help
        HelpProvider1.HelpNamespace = Application.StartupPath & "\polskitext_readme.html"
    End Sub

    Private Sub butClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim info As Button
        Dim infostr As String
        ' Static keeps the value between clicks. It is cleared only after the message is shown, so
        ' a clipboard failure leaves the hint to appear on a later click.
        Static tellthemww As Boolean = True
        'first set all to their standard background

        Try
            ' Assumes every control on the form is one of the buttons from setuplabels, so all of
            ' them are reset before the clicked one is highlighted.
            For Each info In Me.Controls
                info.BackColor = Color.White
            Next
            ' sender is typed Object, so these property accesses are resolved late, at run time.
            sender.backcolor = Color.Wheat
            infostr = sender.text
            If hexcode Then infostr = gethexcode(infostr)
            ' Passing True asks for the data to stay on the clipboard after the program exits.
            Clipboard.SetDataObject(infostr, True)
            If tellthemww Then
                MsgBox("The character is now on the clipboard, ready for you to paste." & vbCrLf & _
                "This message will not be shown again.")
                tellthemww = False
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The argument is one button caption, so IndexOf finds its position in polishstring and the
    ''' same index picks the code; for example, the character at position 12 returns myhex(12).
    ''' </summary>
    Function gethexcode(ByVal str As String)
        Dim x As Integer
        x = polishstring.IndexOf(str)
        Return myhex(x)
    End Function

    Sub settings()
        ' When no settings file exists, defaults apply. In both cases menuitemsetup then matches
        ' the menu captions to the flags.
        If IO.File.Exists(Application.StartupPath & "/polskitext_settings.xml") Then
            loadsettings()
        Else
            defaultoptions()
        End If
        menuitemsetup()

    End Sub

    Sub defaultoptions()
        bigbuts = True
        horizontal = False
        hexcode = False
        ' Resetting also moves the window to the top-left corner of the screen and rebuilds the
        ' buttons.
        Me.Location = New Point(0, 0)
        menuitemsetup()
        setuplabels()
    End Sub
    Sub loadsettings()
        Dim textRdr As New Xml.XmlTextReader(Application.StartupPath & "/polskitext_settings.xml")
        ' Leaving the resolver unset stops the reader from fetching any external resources the
        ' file refers to.
        textRdr.XmlResolver = Nothing

        Dim lastx, lasty As Integer

        While textRdr.Read
            Select Case textRdr.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case textRdr.Name
                        Case "horizontal"

                            ' ReadString returns the element's text, which savesettings writes as
                            ' True or False for CBool to parse.
                            horizontal = CBool(textRdr.ReadString())
                        Case "bigbuts"

                            bigbuts = CBool(textRdr.ReadString())
                        Case "locationX"

                            ' If an element is missing, its variable stays at 0, so the window
                            ' falls back to that coordinate. A missing flag keeps its current
                            ' value.
                            lastx = Val(textRdr.ReadString())
                        Case "locationY"

                            lasty = Val(textRdr.ReadString())
                    End Select
            End Select
        End While
        Me.Location = New Point(lastx, lasty)

        textRdr.Close()
    End Sub

    Sub menuitemsetup()
        If hexcode Then
            MenuItem4.Text = "Out&put characters"
        Else
            MenuItem4.Text = "Out&put HTML codes"
        End If
        If horizontal Then
            MenuItem3.Text = "&Vertical"
        Else
            MenuItem3.Text = "&Horizontal"
        End If
        If bigbuts Then
            MenuItem2.Text = "&Small Buttons"
        Else
            MenuItem2.Text = "&Big Buttons"
        End If

    End Sub
    Sub savesettings()
        Dim textWrtr As System.IO.StreamWriter
        ' CreateText replaces any existing settings file completely.
        textWrtr = System.IO.File.CreateText(Application.StartupPath & "/polskitext_settings.xml")
        textWrtr.WriteLine("<?xml version=""1.0""?>")
        textWrtr.Write("<settings>")
        textWrtr.Write("<horizontal>")
        ' Writing a Boolean produces True or False, the form loadsettings reads back with CBool.
        textWrtr.Write(horizontal)
        textWrtr.WriteLine("</horizontal>")
        textWrtr.Write("<bigbuts>")
        textWrtr.Write(bigbuts)
        textWrtr.WriteLine("</bigbuts>")

        ' A minimized window's Location is a placeholder far off-screen, so save where it restores to.
        Dim place As Point = Me.Location
        If Me.WindowState = FormWindowState.Minimized Then place = Me.RestoreBounds.Location
        textWrtr.WriteLine("<locationX>")
        textWrtr.Write(place.X)
        textWrtr.WriteLine("</locationX>")
        textWrtr.WriteLine("<locationY>")
        textWrtr.Write(place.Y)
        textWrtr.WriteLine("</locationY>")
        textWrtr.WriteLine("</settings>")
        textWrtr.Close()

    End Sub
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Try
            ' If the help file cannot be opened, a message tells the user which file to look for.
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
        Catch
            MsgBox("helppage not found - search for a file called polskitext_readme.html")
        End Try

    End Sub
End Class
