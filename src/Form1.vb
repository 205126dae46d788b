' Edits a 160 by 36 one-bit logo. The Logo array holds one byte per cell. Mouse clicks and drags
' on PictureBox3 set or clear cells through checkpoint, and the Paint handler draws the set cells
' over the grid image that makbgpic builds. PictureBox1 and PictureBox2 hold the background and
' logo colours, and each handler that changes colours or cells rebuilds or refreshes the drawing.
' Cells and colours can be saved to and loaded from a .sav file, imported from a black-and-white
' image, or exported as RGB565 pixels spliced into the payloads of the RP2040_GB resource to write
' a .uf2 file.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Public Class Form1
    ''' <summary>
    ''' Jagged array indexed Logo(x)(y): 160 columns, each a 36-byte array created in Form1_Load. A
    ''' cell counts as set when its byte is above zero.
    ''' </summary>
    Dim Logo(159)() As Byte
    ''' <summary>
    ''' Startline and Devi only feed the resource offset and pad length computed in Button1_Click.
    ''' </summary>
    Private Startline As Integer = &HF8CA
    Private Devi As Integer = 1
    ''' <summary>
    ''' Each logo cell takes 6 px, a 1 px grid line plus 5 px of fill, so the width is 160*6+1 =
    ''' 961. The last horizontal grid line is at y=216.
    ''' </summary>
    Private BGImage As New Bitmap(961, 218)

    ''' <summary>
    ''' Scales each 0-255 channel down to 5, 6 and 5 bits with integer division and packs red
    ''' highest. White gives &amp;HFFFF, and (255,128,0) gives &amp;HF800 Or (31 &lt;&lt; 5) =
    ''' &amp;HFBE0.
    ''' </summary>
    Function ConvertRGB24ToRGB565(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As UInt16
        Return (CUShort(r * 31 \ 255) << 11) Or (CUShort(g * 63 \ 255) << 5) Or (CUShort(b * 31 \ 255))
    End Function
    ''' <summary>
    ''' Points on a grid line (a multiple of 6), on the border or outside the grid (BGImage) return
    ''' 0 and leave inpoint unchanged. For example, x=13 gives column 2, while x=12 is rejected.
    ''' </summary>
    Private Function checkpoint(ByVal x As Integer, ByVal y As Integer, ByRef inpoint As Point) As Integer
        If x <= 0 Or x >= BGImage.Width - 1 Then Return 0
        If y <= 0 Or y >= BGImage.Height - 1 Then Return 0
        If x Mod 6 = 0 Then Return 0
        If y Mod 6 = 0 Then Return 0
        inpoint.X = x \ 6
        inpoint.Y = y \ 6
        Return 1
    End Function
    ''' <summary>
    ''' The left button sets and the right button clears the cell under the pointer. A click on a
    ''' grid line or the border only refreshes.
    ''' </summary>
    Private Sub PictureBox3_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseClick
        Dim inpoint As New Drawing.Point(0, 0)
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If checkpoint(e.X, e.Y, inpoint) > 0 Then
                Logo(inpoint.X)(inpoint.Y) = 1
            End If
            PictureBox3.Refresh()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If checkpoint(e.X, e.Y, inpoint) > 0 Then
                Logo(inpoint.X)(inpoint.Y) = 0
            End If
            PictureBox3.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same logic as the click handler, but it runs while a button is held, so dragging paints or
    ''' erases a stroke of cells. It refreshes on every move.
    ''' </summary>
    Private Sub PictureBox3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseMove

        Dim inpoint As New Drawing.Point(0, 0)
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If checkpoint(e.X, e.Y, inpoint) > 0 Then
                Logo(inpoint.X)(inpoint.Y) = 1
            End If
            PictureBox3.Refresh()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If checkpoint(e.X, e.Y, inpoint) > 0 Then
                Logo(inpoint.X)(inpoint.Y) = 0
            End If
            PictureBox3.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Draws only the set cells, as 5x5 squares inside their 6 px grid cells in the logo colour,
    ''' over the grid image held in PictureBox3.Image. Clear cells let the background show through.
    ''' </summary>
    Private Sub PictureBox3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox3.Paint
        Dim logoBrush As New SolidBrush(PictureBox2.BackColor)
        For i = 0 To 159
            For j = 0 To 35


                If Logo(i)(j) > 0 Then
                    e.Graphics.FillRectangle(logoBrush, New Rectangle(i * 6 + 1, j * 6 + 1, 5, 5))
                End If
            Next
        Next
        logoBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws BGImage in the background colour with a grid line at every multiple of 6 px, and
    ''' shows it in the drawing area.
    ''' </summary>
    Private Sub makbgpic()
        Using g As Graphics = Graphics.FromImage(BGImage)
            g.Clear(PictureBox1.BackColor)
            For i = 0 To 160
                g.FillRectangle(Brushes.Gray, i * 6, 0, 1, 217)
            Next
            For j = 0 To 36
                g.FillRectangle(Brushes.Gray, 0, j * 6, BGImage.Width, 1)
            Next
        End Using
        PictureBox3.Image = BGImage
    End Sub

    ''' <summary>
    ''' Every handler indexes Logo(i)(j), so the 160 column arrays must be created here before any
    ''' click, paint or load uses them.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For i = 0 To 159
            Dim tmpbuf(35) As Byte

            Logo(i) = tmpbuf
        Next

        makbgpic()

    End Sub

    ''' <summary>
    ''' Clears every cell and keeps both colours.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        For i = 0 To 159
            For j = 0 To 35

                Logo(i)(j) = 0

            Next
        Next
        PictureBox3.Refresh()
    End Sub


    ''' <summary>
    ''' Packs a colour as 0x00RRGGBB and drops alpha, so (255,128,0) gives &amp;HFF8000.
    ''' int32tocolor reverses this with alpha 255.
    ''' </summary>
    Function colortoint32(ByVal co As Color) As UInt32
        Dim dat As UInt32 = co.R
        dat = (dat << 8) + co.G
        dat = (dat << 8) + co.B
        Return dat
    End Function
    Function int32tocolor(ByVal dat As UInt32) As Color
        Return Color.FromArgb((dat >> 16) And &HFF, (dat >> 8) And &HFF, dat And &HFF)
    End Function
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Opd1.Filter = "SAV file|*.sav"
        Opd1.FileName = ""
        If Opd1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Using stream As FileStream = New FileStream(Opd1.FileName, FileMode.Open, FileAccess.Read)
                Using reader As BinaryReader = New BinaryReader(stream)
                    ' The file holds the background colour, the logo colour, then 5760 cell bytes
                    ' with x outer, 5768 bytes in all, the same layout Button3_Click writes. A
                    ' shorter file shows a message and changes nothing.
                    If stream.Length < 5768 Then
                        MsgBox("sav file should be 5768 bytes" + vbCrLf + "sav文件应为5768字节")
                        Return
                    End If
                    PictureBox1.BackColor = int32tocolor(reader.ReadInt32())
                    PictureBox2.BackColor = int32tocolor(reader.ReadInt32())
                    For i = 0 To 159
                        For j = 0 To 35

                            ' Cell bytes are copied as stored, so any non-zero byte shows as a set
                            ' cell.
                            Logo(i)(j) = reader.ReadByte()

                        Next
                    Next
                End Using
            End Using
        End If
        ' Runs even when the dialog is cancelled, rebuilding the grid in the possibly new
        ' background colour.
        makbgpic()
        PictureBox3.Refresh()
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Opd1.Filter = "bmp file|*.bmp|png file|*.png|jpg file|*.jpg"
        Opd1.FileName = ""
        If Opd1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tmpImage As Bitmap = Bitmap.FromFile(Opd1.FileName)
            Dim temppixel As Color
            If tmpImage.Width <> 160 Or tmpImage.Height <> 36 Then
                MsgBox("picture size should be 160 x 36,only black and white" + vbCrLf + "图片尺寸应为160x36，且只有黑白二色")

            Else
                For i = 0 To 159
                    For j = 0 To 35

                        temppixel = tmpImage.GetPixel(i, j)
                        ' Only exact opaque white clears a cell. Any other colour, near-white or
                        ' transparent included, sets it.
                        If temppixel.ToArgb = Color.White.ToArgb Then
                            Logo(i)(j) = 0
                        Else
                            Logo(i)(j) = 1
                        End If
                    Next
                Next
                PictureBox3.Refresh()
            End If
            ' Reached on both the size-error path and the import path, so the image is released
            ' either way.
            tmpImage.Dispose()

        End If

    End Sub


    ''' <summary>
    ''' Handles both colour swatches. Because sender is late-bound, the same code edits whichever
    ''' box was clicked, then rebuilds the grid and redraws the cells in the new colours.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click, PictureBox1.Click
        Cod1.Color = sender.BackColor
        If Cod1.ShowDialog = Windows.Forms.DialogResult.OK Then
            sender.BackColor = Cod1.Color
            makbgpic()

            PictureBox3.Refresh()
        End If
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Sad1.Filter = "SAV file|*.sav"
        Sad1.FileName = ""
        If Sad1.ShowDialog = Windows.Forms.DialogResult.OK Then

            Using stream As FileStream = New FileStream(Sad1.FileName, FileMode.Create, FileAccess.Write)
                Using writer As BinaryWriter = New BinaryWriter(stream)


                    ' Each colour takes 4 bytes from the UInt32 write and each cell 1 byte, with x
                    ' outer. This gives the 5768-byte layout that Button2_Click checks.
                    writer.Write(colortoint32(PictureBox1.BackColor))
                    writer.Write(colortoint32(PictureBox2.BackColor))
                    For i = 0 To 159
                        For j = 0 To 35

                            writer.Write(Logo(i)(j))

                        Next
                    Next


                End Using
            End Using

        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' BasicBuf holds the RGB565 pixels to write: 1760 background entries, then the 5760 cells
        ' row by row (y outer, unlike the .sav order), then one logo-colour entry at index 7520.
        ' That makes 7521 entries used.
        Dim BasicBuf(7521) As UInt16
        Dim BasicBufN As Integer
        Dim bglowcolor As UInt16
        Dim bghighcolor As UInt16
        Dim Logoblockoffset As UInt64
        Dim padcnt As Integer
        Dim lastblockstart As Integer

        ' With Startline &HF8CA (63690) and Devi 1, the offset is 63690*16 = 1019040, which lies
        ' 160 bytes into its 512-byte block: past the 32-byte header and 128 bytes into the
        ' 256-byte payload. Since 63690 Mod 32 is 10, padcnt = 16 + (17-10)*16 = 128, exactly the
        ' rest of that payload.
        Logoblockoffset = Startline * 16 + Devi - 1
        padcnt = (16 - (Devi - 1)) + (17 - Startline Mod &H20) * 16

        bglowcolor = ConvertRGB24ToRGB565(PictureBox1.BackColor.R, PictureBox1.BackColor.G, PictureBox1.BackColor.B)
        bghighcolor = ConvertRGB24ToRGB565(PictureBox2.BackColor.R, PictureBox2.BackColor.G, PictureBox2.BackColor.B)
        For i = 0 To 1759
            BasicBuf(BasicBufN) = bglowcolor
            BasicBufN = BasicBufN + 1
        Next
        For j = 0 To 35
            For i = 0 To 159
                If Logo(i)(j) > 0 Then
                    BasicBuf(BasicBufN) = bghighcolor
                Else
                    BasicBuf(BasicBufN) = bglowcolor
                End If
                BasicBufN = BasicBufN + 1
            Next
        Next
        BasicBuf(BasicBufN) = bghighcolor
        ' BasicBufN is reused as the read position while writing.
        BasicBufN = 0

        Sad1.Filter = "uf2 file|*.uf2"
        Sad1.FileName = ""
        If Sad1.ShowDialog = Windows.Forms.DialogResult.OK Then

            Using stream As FileStream = New FileStream(Sad1.FileName, FileMode.Create, FileAccess.Write)
                Using writer As BinaryWriter = New BinaryWriter(stream)
                    'Write base
                    writer.Write(My.Resources.RP2040_GB, 0, Logoblockoffset)
                    ' Writes padcnt/2 UInt16 entries to fill padcnt bytes; a padcnt of 128 writes
                    ' entries 0 to 63.
                    For i = 0 To padcnt / 2 - 1
                        writer.Write(BasicBuf(BasicBufN))
                        BasicBufN = BasicBufN + 1
                    Next
                    'Write padd first
                    Logoblockoffset = Logoblockoffset + padcnt
                    writer.Write(My.Resources.RP2040_GB, Logoblockoffset, 224)
                    Logoblockoffset = Logoblockoffset + 224
                    ' Each pass rewrites one whole block: its 32-byte header from the resource,
                    ' 128 entries as the 256-byte payload, then the 224-byte tail, with the
                    ' resource offset advancing 512 in step. With the defaults, 7457 entries
                    ' remain after the first block, giving 58 full passes and 33 entries left
                    ' over.
                    Do While (7521 - BasicBufN) >= 128
                        writer.Write(My.Resources.RP2040_GB, Logoblockoffset, 32)
                        Logoblockoffset = Logoblockoffset + 32
                        For i = 0 To 127
                            writer.Write(BasicBuf(BasicBufN))
                            BasicBufN = BasicBufN + 1
                        Next
                        Logoblockoffset = Logoblockoffset + 256
                        writer.Write(My.Resources.RP2040_GB, Logoblockoffset, 224)
                        Logoblockoffset = Logoblockoffset + 224
                    Loop

                    ' The leftover entries (33 give 66 bytes) start the last payload. The
                    ' unreplaced rest of that payload plus the tail comes from the resource:
                    ' 256-66+224 = 414 bytes.
                    If 7521 - BasicBufN > 0 Then
                        lastblockstart = BasicBufN
                        writer.Write(My.Resources.RP2040_GB, Logoblockoffset, 32)
                        Logoblockoffset = Logoblockoffset + 32
                        For i = 0 To 7521 - lastblockstart - 1
                            writer.Write(BasicBuf(BasicBufN))
                            BasicBufN = BasicBufN + 1
                        Next
                        Logoblockoffset = Logoblockoffset + ((7521 - lastblockstart) * 2)
                        Dim remaincnt As UInt32

                        remaincnt = 256 - ((7521 - lastblockstart) * 2) + 224
                        writer.Write(My.Resources.RP2040_GB, Logoblockoffset, remaincnt)
                        Logoblockoffset = Logoblockoffset + remaincnt
                    End If


                    ' Copies the rest of the resource unchanged, so the output has the same length
                    ' as the resource.
                    writer.Write(My.Resources.RP2040_GB, Logoblockoffset, My.Resources.RP2040_GB.Length - Logoblockoffset)

                End Using
            End Using


        End If
    End Sub


End Class
