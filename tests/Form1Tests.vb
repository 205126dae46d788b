''' <summary>
''' One test a job of Form1, shown as the program shows it, with its dialogs answered from a timer.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Form As New Form1()
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Background As Color = Color.FromArgb(222, 255, 82)
    Private ReadOnly LogoColor As Color = Color.FromArgb(66, 113, 66)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own form and its own empty
    ''' temporary folder; the form is shown and its pending messages are pumped so that its handles
    ''' exist and the grid image is drawn before any assertion reads it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        ' Deleting recursively also removes every file the tests saved into the folder.
        Directory.Delete(Folder, True)
    End Sub

    Private ReadOnly Property Area As PictureBox
        Get
            ' This looks the picture box up by name among the form's top-level controls only.
            Return Form.Controls("PictureBox3")
        End Get
    End Property

    Private ReadOnly Property Grid As Bitmap
        Get
            Return Area.Image
        End Get
    End Property

    Private Function Cell(x As Integer, y As Integer) As Byte
        ' This reads the form's private Logo field through reflection and indexes it late-bound as
        ' column x, then row y.
        Return GetType(Form1).GetField("Logo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)(x)(y)
    End Function

    ''' <summary>
    ''' The tests expect 0 or 1 in each cell, so this sum is the number of set cells over the 160 by
    ''' 36 grid.
    ''' </summary>
    Private Function CellCount() As Integer
        Dim count = 0
        For x = 0 To 159
            For y = 0 To 35
                count += Cell(x, y)
            Next
        Next
        Return count
    End Function

    ''' <summary>Raises a protected event method (OnClick, OnMouseMove ...) as the control itself would.</summary>
    Private Shared Sub Raise(target As Control, method As String, e As EventArgs)
        ' Calling the protected On… method runs the form's own handlers without real input, so no
        ' window focus or mouse position is needed.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Private Sub Mouse(method As String, button As MouseButtons, x As Integer, y As Integer)
        Raise(Area, method, New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' This searches depth-first and returns the first control of type T that passes the test, or
    ''' Nothing. Press then fails with a null reference when no button has that text.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control, test As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso test(child) Then Return child
            Dim inner = Find(child, test)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Sub Press(parent As Control, text As String)
        Find(Of Button)(parent, Function(b) b.Text = text).PerformClick()
    End Sub

    ''' <summary>Answers the next modal dialog from a timer that ticks inside the dialog's loop.</summary>
    Private Sub Answer(act As Action(Of Form))
        ' ShowDialog runs its own message loop, so this timer still ticks while the Press that
        ' opens the dialog is blocked. Answer must therefore be called before that Press.
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms
                                       If dialog IsNot Form AndAlso dialog.Visible Then
                                           ' The timer is disposed before act runs, so each call
                                           ' answers exactly one dialog, even if act opens another
                                           ' one.
                                           timer.Dispose()
                                           act(dialog)
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Types the file name into the next file dialog and presses its button; then answers the dialog after it, if given.</summary>
    Private Sub AnswerFile(fileName As String, button As String, Optional nextDialog As Action(Of Form) = Nothing)
        Answer(Sub(dialog)
                   ' The file dialog's name box is its editable drop-down combo box.
                   Find(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                   Press(dialog, button)
                   ' The follow-up handler is armed only after this dialog is answered, so the
                   ' dialog it catches is the one the form shows next.
                   If nextDialog IsNot Nothing Then Answer(nextDialog)
               End Sub)
    End Sub

    <Fact>
    Public Sub StartShowsTheGridInTheBackgroundColour()
        Assert.Equal("Form1", Form.Text)
        Assert.Equal(Background.ToArgb(), Form.Controls("PictureBox1").BackColor.ToArgb())
        Assert.Equal(LogoColor.ToArgb(), Form.Controls("PictureBox2").BackColor.ToArgb())
        For Each caption In {"Load Picture", "Clear", "Load file", "Save file", "Make uf2 file"}
            Assert.NotNull(Find(Of Button)(Form, Function(b) b.Text = caption))
        Next
        ' Pixel (957, 3) lies inside the last column of cells, so it shows the background colour.
        Assert.Equal(Background.ToArgb(), Grid.GetPixel(957, 3).ToArgb())
        ' These points lie on the outer grid lines at x 0 and 960 and y 0 and 216. Each must match
        ' the line pixel at (6, 3).
        For Each line In {New Point(0, 3), New Point(960, 3), New Point(3, 0), New Point(3, 216)}
            Assert.NotEqual(Background.ToArgb(), Grid.GetPixel(line.X, line.Y).ToArgb())
            Assert.Equal(Grid.GetPixel(6, 3), Grid.GetPixel(line.X, line.Y))
        Next
    End Sub

    <Fact>
    Public Sub DrawSetsAndClearsTheCellUnderThePointer()
        ' The test expects 6-pixel cells with lines on multiples of 6. For example, x 13 and 19
        ' fall in columns 13\6 = 2 and 19\6 = 3, and y 13 falls in row 2.
        Mouse("OnMouseClick", MouseButtons.Left, 13, 13)
        Mouse("OnMouseMove", MouseButtons.Left, 19, 13)
        Assert.Equal(1, Cell(2, 2))
        Assert.Equal(1, Cell(3, 2))
        Dim shown As New Bitmap(Area.Width, Area.Height)
        Area.DrawToBitmap(shown, New Rectangle(0, 0, Area.Width, Area.Height))
        Assert.Equal(LogoColor.ToArgb(), shown.GetPixel(15, 15).ToArgb())

        Mouse("OnMouseClick", MouseButtons.Right, 13, 13)
        ' A move with no button held must leave the cells unchanged; only the later right-button
        ' move clears cell (3, 2).
        Mouse("OnMouseMove", MouseButtons.None, 19, 13)
        Assert.Equal(0, Cell(2, 2))
        Assert.Equal(1, Cell(3, 2))
        Mouse("OnMouseMove", MouseButtons.Right, 19, 13)
        Assert.Equal(0, Cell(3, 2))
    End Sub

    <Fact>
    Public Sub DrawIgnoresGridLinesBorderAndPointsOutsideTheGrid()
        For Each button In {MouseButtons.Left, MouseButtons.Right}
            ' 12 and 0 lie on grid lines, and 960 and 216 lie on the border. The remaining points
            ' lie past the 960 by 216 grid or outside the box.
            For Each p In {New Point(12, 13), New Point(13, 12), New Point(0, 13), New Point(-5, 13),
                           New Point(960, 13), New Point(965, 13), New Point(13, 217), New Point(13, 221),
                           New Point(Area.Width - 2, 13), New Point(13, Area.Height - 2)}
                Mouse("OnMouseClick", button, p.X, p.Y)
                Mouse("OnMouseMove", button, p.X, p.Y)
            Next
        Next
        Assert.Equal(0, CellCount())
        ' (959, 215) is the last drawable pixel: 959\6 = 159 and 215\6 = 35.
        Mouse("OnMouseClick", MouseButtons.Left, 959, 215)
        Assert.Equal(1, Cell(159, 35))
    End Sub

    <Fact>
    Public Sub ClearEmptiesEveryCell()
        Mouse("OnMouseClick", MouseButtons.Left, 1, 1)
        Mouse("OnMouseClick", MouseButtons.Left, 959, 215)
        Press(Form, "Clear")
        Assert.Equal(0, CellCount())
    End Sub

    <Fact>
    Public Sub ColourSwatchTakesTheChosenColourOnOkOnly()
        Dim swatch = Form.Controls("PictureBox1")
        ' Clicking the first colour swatch control inside the colour dialog selects that colour
        ' without pressing OK.
        Dim pickFirstBaseColour = Sub(dialog As Form) Raise(Find(Of Control)(dialog, Function(c) c.GetType().Name = "SmallColorControl"), "OnClick", EventArgs.Empty)
        Answer(Sub(dialog)
                   pickFirstBaseColour(dialog)
                   Press(dialog, "Cancel")
               End Sub)
        Raise(swatch, "OnClick", EventArgs.Empty)
        Assert.Equal(Background.ToArgb(), swatch.BackColor.ToArgb())

        Dim chosen As Color
        Answer(Sub(dialog)
                   pickFirstBaseColour(dialog)
                   ' The test reads the chosen colour from the fourth, fifth and sixth text boxes,
                   ' which it takes as red, green and blue.
                   Dim rgb = dialog.Controls.OfType(Of TextBox)().Skip(3).Select(Function(box) CInt(box.Text)).ToArray()
                   chosen = Color.FromArgb(rgb(0), rgb(1), rgb(2))
                   Press(dialog, "OK")
               End Sub)
        Raise(swatch, "OnClick", EventArgs.Empty)
        Assert.NotEqual(Background.ToArgb(), chosen.ToArgb())
        Assert.Equal(chosen.ToArgb(), swatch.BackColor.ToArgb())
        ' The grid is redrawn in the new background, so cell pixel (3, 3) shows it.
        Assert.Equal(chosen.ToArgb(), Grid.GetPixel(3, 3).ToArgb())
    End Sub

    <Fact>
    Public Sub LoadPictureSetsEveryCellButOpaqueWhiteAndRefusesOtherSizes()
        Dim picture As New Bitmap(160, 36)
        Using g = Graphics.FromImage(picture)
            g.Clear(Color.White)
        End Using
        picture.SetPixel(5, 6, Color.Black)
        ' A fully transparent white pixel counts as set: only opaque white leaves a cell empty.
        picture.SetPixel(7, 8, Color.FromArgb(0, 255, 255, 255))
        Dim fileName = Path.Combine(Folder, "logo.png")
        picture.Save(fileName, Imaging.ImageFormat.Png)
        Mouse("OnMouseClick", MouseButtons.Left, 1, 1)
        AnswerFile(fileName, "Open")
        Press(Form, "Load Picture")
        ' Cell (0, 0), set by the earlier click, is cleared by the load, so only the two drawn
        ' pixels remain.
        Assert.Equal(2, CellCount())
        Assert.Equal(1, Cell(5, 6))
        Assert.Equal(1, Cell(7, 8))

        Dim wrongSize = Path.Combine(Folder, "small.bmp")
        ' A 36 by 36 picture must be refused with a message box, and the cells stay unchanged.
        picture.Clone(New Rectangle(0, 0, 36, 36), picture.PixelFormat).Save(wrongSize, Imaging.ImageFormat.Bmp)
        Dim message As Form = Nothing
        AnswerFile(wrongSize, "Open", Sub(box)
                                          message = box
                                          Press(box, "OK")
                                      End Sub)
        Press(Form, "Load Picture")
        Assert.Contains("MessageBox", message.GetType().Name)
        Assert.Equal(2, CellCount())
    End Sub

    <Fact>
    Public Sub SaveWritesBothColoursThenTheCellsXOuter()
        Mouse("OnMouseClick", MouseButtons.Left, 7, 13)
        Dim fileName = Path.Combine(Folder, "logo.sav")
        AnswerFile(fileName, "Save")
        Press(Form, "Save file")
        Dim saved = File.ReadAllBytes(fileName)
        ' The file is 8 colour bytes plus 160 × 36 = 5760 cell bytes.
        Assert.Equal(5768, saved.Length)
        ' Each colour is written as blue, green, red and a zero byte: the background 222,255,82
        ' becomes 52 FF DE 00, and the logo colour follows.
        Assert.Equal(New Byte() {&H52, &HFF, &HDE, 0, &H42, &H71, &H42, 0}, saved.Take(8))
        ' Click (7, 13) sets cell (1, 2). With the column as the outer index, that cell is at 8 +
        ' 1×36 + 2 = 46.
        Assert.Equal(1, saved(8 + 1 * 36 + 2))
        Assert.Equal(1, saved.Skip(8).Sum(Function(b) CInt(b)))
    End Sub

    <Fact>
    Public Sub LoadRestoresColoursAndCellsAndRedrawsTheGrid()
        Dim saved(5767) As Byte
        ' The bytes are stored as blue, green, red, so 30 20 10 must load as the colour R=10,
        ' G=20, B=30 in hex.
        saved(0) = &H30 : saved(1) = &H20 : saved(2) = &H10
        saved(4) = &H60 : saved(5) = &H50 : saved(6) = &H40
        ' Cell (159, 34) sits at byte 8 + 159×36 + 34 = 5766.
        saved(8 + 159 * 36 + 34) = 1
        Dim fileName = Path.Combine(Folder, "old.sav")
        File.WriteAllBytes(fileName, saved)
        ' The cell set here must be cleared by the load, which the count of 1 below proves.
        Mouse("OnMouseClick", MouseButtons.Left, 1, 1)
        AnswerFile(fileName, "Open")
        Press(Form, "Load file")
        Assert.Equal(Color.FromArgb(&H10, &H20, &H30).ToArgb(), Form.Controls("PictureBox1").BackColor.ToArgb())
        Assert.Equal(Color.FromArgb(&H40, &H50, &H60).ToArgb(), Form.Controls("PictureBox2").BackColor.ToArgb())
        Assert.Equal(Color.FromArgb(&H10, &H20, &H30).ToArgb(), Grid.GetPixel(3, 3).ToArgb())
        Assert.Equal(1, CellCount())
        Assert.Equal(1, Cell(159, 34))
    End Sub

    <Fact>
    Public Sub MakeUf2PutsTheLogoPixelsIntoTheBaseImagePayloads()
        ' The base image is the RP2040_GB resource from the program's own assembly. The output
        ' must equal it except at the logo pixels.
        Dim base As Byte() = New Resources.ResourceManager("EvreDor.Resources", GetType(Form1).Assembly).GetObject("RP2040_GB")
        Mouse("OnMouseClick", MouseButtons.Left, 1, 1)
        Dim cancelled = Path.Combine(Folder, "cancelled.uf2")
        AnswerFile(cancelled, "Cancel")
        Press(Form, "Make uf2 file")
        ' Cancelling the save dialog must write no file.
        Assert.False(File.Exists(cancelled))

        Dim fileName = Path.Combine(Folder, "logo.uf2")
        AnswerFile(fileName, "Save")
        Press(Form, "Make uf2 file")
        ' Pixel k lies 128 + 2k bytes into the payloads that start in block 1990 (byte 1,019,040).
        Dim pixelAt = Function(k As Integer) (1990 + (128 + 2 * k) \ 256) * 512 + 32 + (128 + 2 * k) Mod 256
        Dim expected = CType(base.Clone(), Byte())
        ' Pixels 0 to 7520 are written as 16-bit values, low byte first. The test expects one
        ' value at pixels 1760 and 7520 and the other value everywhere else.
        For k = 0 To 7520
            Dim value = If(k = 1760 OrElse k = 7520, &H4368, &HD7E9)
            expected(pixelAt(k)) = value And &HFF
            expected(pixelAt(k) + 1) = value >> 8
        Next
        Dim written = File.ReadAllBytes(fileName)
        Assert.Equal(1019040, pixelAt(0))
        Assert.Equal(&H43, written(pixelAt(1760) + 1))
        Assert.Equal(&HD7, written(pixelAt(1761) + 1))
        Assert.Equal(expected, written)
    End Sub
End Class
