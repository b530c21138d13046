''' <summary>J3: the editor preview and the thumbnail.</summary>
Public Class DrawTests

    ''' <summary>
    ''' The bitmap is 10 pixels larger each way and the panel is drawn at (5, 5), leaving a 5-pixel
    ''' margin; with w = 100 the bitmap is 110 wide and the panel covers x 5 to 104.
    ''' </summary>
    Private Shared Function Drawn(ByVal page As HostPage, Optional ByVal w As Integer = 100, Optional ByVal h As Integer = 100) As Bitmap
        Dim bmp As New Bitmap(w + 10, h + 10)
        Using g As Graphics = Graphics.FromImage(bmp)
            page.Panel.Draw(g, 5, 5, w, h)
        End Using
        Return bmp
    End Function

    <Test>
    Public Sub SolidFillUsesPaletteAndArgbColours()
        Dim page As New HostPage()
        page.Panel.m_BackgroundColor1 = "GlobalColor3"
        ' Pixel (50, 50) lies well inside the panel; the palette name GlobalColor3 is expected to
        ' paint it opaque with RGB 51, 102, 153.
        Assert.AreEqual(Color.FromArgb(255, 51, 102, 153), Drawn(page).GetPixel(50, 50))
        page.Panel.m_BackgroundColor1 = "ARGB:80112233"
        Dim half As Color = Drawn(page).GetPixel(50, 50)
        ' In "ARGB:80112233" the first two hex digits are alpha: &H80 = 128, a half-transparent
        ' fill.
        Assert.AreEqual(128, half.A)
        ' The delta of 2 allows the red channel to differ slightly from &H11 = 17 after blending.
        Assert.AreEqual(&H11, half.R, 2)
        Dim thumb As New Bitmap(40, 30)
        Using g As Graphics = Graphics.FromImage(thumb)
            page.Panel.DrawThumbnail(g, 40, 30)
        End Using
        ' Both opposite corners, (0, 0) and (39, 29), carry alpha 128, so the thumbnail fill
        ' covers the whole 40 x 30 area.
        Assert.AreEqual(128, thumb.GetPixel(0, 0).A)
        Assert.AreEqual(128, thumb.GetPixel(39, 29).A)
    End Sub

    <Test>
    Public Sub GradientStylesRunTheirWay()
        Dim page As New HostPage()
        page.Panel.m_BackgroundColor1 = "ARGB:FF000000"
        page.Panel.m_BackgroundColor2 = "ARGB:FFFFFFFF"
        ' Per style: the point nearest colour 1 and the one nearest colour 2.
        Dim ends As New Dictionary(Of Integer, Point()) From {
            {1, {New Point(7, 55), New Point(102, 55)}},
            {2, {New Point(55, 7), New Point(55, 102)}},
            {3, {New Point(7, 7), New Point(102, 102)}},
            {4, {New Point(7, 102), New Point(102, 7)}},
            {5, {New Point(55, 55), New Point(7, 7)}}}
        ' Keys are gradient style numbers: 1 runs left to right, 2 top to bottom, 3 and 4 along
        ' the two diagonals, and 5 from the centre outward.
        For Each style In ends
            page.Panel.m_GradientStyle = style.Key
            Dim bmp As Bitmap = Drawn(page)
            Dim dark As Integer = bmp.GetPixel(style.Value(0).X, style.Value(0).Y).R
            Dim light As Integer = bmp.GetPixel(style.Value(1).X, style.Value(1).Y).R
            ' Black has R 0 and white R 255; requiring light to exceed dark by more than 100
            ' checks the direction without depending on exact interpolation.
            Assert.Less(dark + 100, light, "style " & style.Key)
        Next
    End Sub

    <Test>
    Public Sub TransparentPanelIsOutlinedWithDashes()
        Dim page As New HostPage()
        Dim bmp As Bitmap = Drawn(page)
        ' Column x = 5 is the panel's left edge for rows 5 to 104, and x = 7 lies two pixels
        ' inside it.
        Dim outer As IEnumerable(Of Color) = Enumerable.Range(5, 100).Select(Function(y) bmp.GetPixel(5, y))
        Dim inner As IEnumerable(Of Color) = Enumerable.Range(7, 96).Select(Function(y) bmp.GetPixel(7, y))
        Assert.IsTrue(outer.Any(Function(c) c.ToArgb() = Color.Black.ToArgb()) And outer.Any(Function(c) c.A = 0))
        Assert.IsTrue(inner.Any(Function(c) c.ToArgb() = Color.White.ToArgb()))
        ' The default background is transparent, so the centre pixel keeps alpha 0 and only the
        ' outline is painted.
        Assert.AreEqual(0, bmp.GetPixel(50, 50).A)

        ' A gradient is outlined only when both colours are transparent.
        page.Panel.m_GradientStyle = 1
        page.Panel.m_BackgroundColor2 = "ARGB:FF00FF00"
        ' With colour 2 opaque green, the gradient is no longer fully transparent, and x = 90,
        ' near the colour 2 end of style 1, is painted.
        Assert.AreNotEqual(0, Drawn(page).GetPixel(90, 50).A)
    End Sub

    <Test>
    Public Sub BackgroundImageCoversAndIsCroppedFromTheCentre()
        Dim page As New HostPage()
        Dim image As New Bitmap(200, 100)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.Red)
            g.FillRectangle(Brushes.Blue, 100, 0, 100, 100)
        End Using
        page.Panel.m_BodyBGFilename = IO.Path.Combine(page.Folder, "halves.png")
        image.Save(page.Panel.m_BodyBGFilename, Imaging.ImageFormat.Png)
        page.PanelObject.w = 100
        page.PanelObject.h = 100
        ' The 200 x 100 image must cover the 100 x 100 panel, so its height fixes the scale at 1
        ' and 50 pixels are cut from each side; that leaves the right half of the red and the left
        ' half of the blue.
        Dim bmp As Bitmap = Drawn(page)
        ' Scaled to 200x100 and cut from x = 50: red on the left half, blue on the right.
        Assert.AreEqual(Color.Red.ToArgb(), bmp.GetPixel(5 + 25, 55).ToArgb())
        Assert.AreEqual(Color.Blue.ToArgb(), bmp.GetPixel(5 + 75, 55).ToArgb())
    End Sub

    <Test>
    Public Sub ImageThatFailsToLoadIsDroppedWithItsMessage()
        Dim page As New HostPage()
        page.Panel.m_BodyBGFilename = IO.Path.Combine(page.Folder, "missing.png")
        Dim messages As List(Of String) = MessagesShownBy(Sub() Drawn(page))
        Assert.AreEqual(1, messages.Count)
        ' The failed load is reported in exactly one message box whose text ends with " due to "
        ' and the path, and m_BodyBGFilename is then emptied.
        StringAssert.EndsWith(" due to " & IO.Path.Combine(page.Folder, "missing.png"), messages(0))
        Assert.AreEqual("", page.Panel.m_BodyBGFilename)
    End Sub

End Class
