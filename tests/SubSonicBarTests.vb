' The control's windows and message boxes belong to the thread that runs the test.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for each test, so each test starts from the fresh 200 by 40 bar that
''' HostedBar's constructor shows and ends with its Dispose.
''' </summary>
Public Class SubSonicBarTests
    Inherits HostedBar

    ''' <summary>
    ''' Text of the message box the control shows for an image path it cannot load; tests compare it
    ''' in the "title: text" form that Message returns.
    ''' </summary>
    Private Const BadPath As String = "The path you gived me appear to be not valid."

    ''' <summary>
    ''' Writes the picture to a PNG with a new Guid name in the temp folder and returns that path,
    ''' so the path-based loaders get a file whose pixels are known.
    ''' </summary>
    Private Shared Function SavedPng(picture As Bitmap) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
        picture.Save(path, ImageFormat.Png)
        Return path
    End Function

    <Fact>
    Sub PlacingLaysOutBothLayersUntilAValueIsShown()
        ' Before any direction or value is set, both layers cover the whole bar and follow it when
        ' it is resized.
        Assert.Equal(New Rectangle(0, 0, 200, 40), Bar.BackGround.Bounds)
        Assert.Equal(New Rectangle(0, 0, 200, 40), Bar.ForeGround.Bounds)

        Bar.Size = New Size(150, 30)
        Assert.Equal(New Size(150, 30), Bar.BackGround.Size)
        Assert.Equal(New Size(150, 30), Bar.ForeGround.Size)

        ' Once a value is shown, resizing the bar no longer changes the layers: 60 of 120 on the
        ' 150 wide bar gives a foreground 150 * 60 / 120 = 75 wide, and it stays 75 when the bar
        ' grows to 300.
        Bar.SetFillDirectionLeftToRight()
        Bar.SetValue(60, 120)
        Bar.Size = New Size(300, 50)
        Assert.Equal(New Size(150, 30), Bar.BackGround.Size)
        Assert.Equal(New Size(75, 30), Bar.ForeGround.Size)
    End Sub

    <Fact>
    Sub ImagesLoadOntoTheirLayers()
        ' Each file holds one solid colour, so reading pixel (1, 1) shows which layer each file
        ' landed on.
        Bar.LoadBackGroundImageByPath(SavedPng(Filled(4, 4, Color.Red)))
        Bar.LoadForeGroundImageByPath(SavedPng(Filled(4, 4, Color.Blue)))
        Assert.Equal(Color.Red.ToArgb(), CType(Bar.BackGround.Image, Bitmap).GetPixel(1, 1).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), CType(Bar.ForeGround.Image, Bitmap).GetPixel(1, 1).ToArgb())
        Assert.Same(Bar.BackGround.Image, Bar.myBackGroundImage)

        Dim back = Filled(3, 3, Color.Green)
        Dim fore = Filled(3, 3, Color.Yellow)
        ' Assert.Same shows that loading by image puts the given Bitmap object itself on the
        ' layer.
        Bar.LoadBackGroundImageByImage(back)
        Bar.LoadForeGroundImageByImage(fore, False)
        Assert.Same(back, Bar.BackGround.Image)
        Assert.Same(fore, Bar.ForeGround.Image)
        Assert.Same(fore, Bar.myForeGroundImage)
    End Sub

    <Fact>
    Sub AMissingImagePathShowsTheMessageAndKeepsThePreviousImage()
        Dim back = Filled(3, 3, Color.Green)
        Dim fore = Filled(3, 3, Color.Yellow)
        Bar.LoadBackGroundImageByImage(back)
        Bar.LoadForeGroundImageByImage(fore, False)
        ' The loaders report a path that does not exist with a message box and leave the images
        ' loaded just before on both layers.
        Dim missing = IO.Path.Combine(IO.Path.GetTempPath(), "no-such-image.png")

        Assert.Equal("SubSonicBar Control: " & BadPath, Message(Sub() Bar.LoadBackGroundImageByPath(missing)))
        Assert.Equal("SubSonicBar Control: " & BadPath, Message(Sub() Bar.LoadForeGroundImageByPath(missing)))
        Assert.Same(back, Bar.BackGround.Image)
        Assert.Same(fore, Bar.ForeGround.Image)
    End Sub

    <Fact>
    Sub ClearImagesEmptiesBothLayers()
        ' ClearImages leaves both layers with no image, whatever was loaded.
        Bar.LoadBackGroundImageByImage(Filled(3, 3, Color.Green))
        Bar.LoadForeGroundImageByImage(Filled(3, 3, Color.Yellow), False)
        Bar.ClearImages()
        Assert.Null(Bar.BackGround.Image)
        Assert.Null(Bar.ForeGround.Image)
    End Sub

    <Fact>
    Sub ColoursGoOnTheirLayers()
        Bar.SetBackGroundColor(Color.Navy)
        Bar.SetForeGroundColor(Color.Orange)
        Assert.Equal(Color.Navy, Bar.BackGround.BackColor)
        Assert.Equal(Color.Orange, Bar.ForeGround.BackColor)
    End Sub

    ' On the 200 by 40 bar: the layer that moves, and its width or height after a quarter, after
    ' 0 and after a value above the maximum.
    <Theory>
    <InlineData(1, "ForeGround", "Width", 50, 0, 200)>
    <InlineData(2, "BackGround", "Width", 150, 200, 0)>
    <InlineData(3, "BackGround", "Height", 30, 40, 0)>
    <InlineData(4, "ForeGround", "Height", 10, 0, 40)>
    Sub SetValueFillsInEachDirection(direction As Integer, layer As String, dimension As String, atQuarter As Integer, atZero As Integer, atFull As Integer)
        ' Codes 1 to 4 select the four fill directions; the layer that resizes must be child 0,
        ' the front of the z-order, so it is drawn over the other.
        Select Case direction
            Case 1 : Bar.SetFillDirectionLeftToRight()
            Case 2 : Bar.SetFillDirectionRightToLeft()
            Case 3 : Bar.SetFillDirectionBottomToTop()
            Case 4 : Bar.SetFillDirectionTopToBottom()
        End Select
        Dim moving As Control = If(layer = "ForeGround", Bar.ForeGround, Bar.BackGround)
        Assert.Equal(0, Bar.Controls.GetChildIndex(moving))

        ' 30 of 120 is a quarter: left to right the foreground is 200 / 4 = 50 wide, right to left
        ' the background keeps 200 - 50 = 150, bottom to top it keeps 40 - 10 = 30 high.
        Bar.SetValue(30, 120)
        Assert.Equal(atQuarter, CallByName(moving, dimension, CallType.Get))
        Bar.SetValue(0, 120)
        Assert.Equal(atZero, CallByName(moving, dimension, CallType.Get))
        ' 121 is above the maximum of 120, yet the sizes stop at the full 200 or 40, or at 0, so
        ' the value is capped at the maximum.
        Bar.SetValue(121, 120)
        Assert.Equal(atFull, CallByName(moving, dimension, CallType.Get))
    End Sub

    <Fact>
    Sub SetValueWithNoDirectionResizesNoLayer()
        ' With no fill direction chosen, SetValue leaves both layers at the bar's full size.
        Bar.SetValue(30, 120)
        Assert.Equal(New Size(200, 40), Bar.BackGround.Size)
        Assert.Equal(New Size(200, 40), Bar.ForeGround.Size)
    End Sub

    <Fact>
    Sub BordersGoOnAndOff()
        ' Each border setting applies the same style to both layers.
        Bar.SetBorderToOn()
        Assert.Equal(BorderStyle.FixedSingle, Bar.BackGround.BorderStyle)
        Assert.Equal(BorderStyle.FixedSingle, Bar.ForeGround.BorderStyle)
        Bar.SetBorderToOff()
        Assert.Equal(BorderStyle.None, Bar.BackGround.BorderStyle)
        Assert.Equal(BorderStyle.None, Bar.ForeGround.BorderStyle)
    End Sub

    <Fact>
    Sub MakeBackGroundGrayGreysEveryPixel()
        ' Ten pixels a row leave padding at the end of each row of the 24-bit copy.
        Dim picture = Filled(10, 3, Color.FromArgb(200, 100, 60))
        ' The white pixel checks an inner pixel beside the four corners.
        picture.SetPixel(5, 1, Color.White)
        Bar.LoadBackGroundImageByImage(picture)
        ' The test reads pixels from picture itself after the call, so the loaded bitmap is
        ' converted in place.
        Bar.MakeBackGroundGray()

        ' 0.299 * 200 + 0.587 * 100 + 0.114 * 60 = 125.34, which CType to Byte rounds to 125.
        Dim grey = CType(0.299 * 200 + 0.587 * 100 + 0.114 * 60, Byte)
        ' The corners include the last column of the first and last rows, the pixels just before
        ' each row's padding.
        For Each corner In {New Point(0, 0), New Point(9, 0), New Point(0, 2), New Point(9, 2)}
            Assert.Equal(Color.FromArgb(grey, grey, grey).ToArgb(), picture.GetPixel(corner.X, corner.Y).ToArgb())
        Next
        ' The weights add up to 1, so white stays white.
        Assert.Equal(Color.White.ToArgb(), picture.GetPixel(5, 1).ToArgb())
    End Sub

    <Fact>
    Sub MakeBackGroundGrayRefusesAMissingOrIndexedImage()
        ' With no background image loaded, the control shows a message instead of converting.
        Assert.Equal("SubSonicBar Control: BackGround Image should not be empty in order to convert it to GrayScale!",
                     Message(Sub() Bar.MakeBackGroundGray()))

        ' An 8bpp indexed bitmap gets its own message, and the layer keeps the same image in its
        ' original pixel format.
        Dim indexed As New Bitmap(4, 4, PixelFormat.Format8bppIndexed)
        Bar.LoadBackGroundImageByImage(indexed)
        Assert.Equal("Error: 256 colors bitmap are not supported.", Message(Sub() Bar.MakeBackGroundGray()))
        Assert.Same(indexed, Bar.BackGround.Image)
        Assert.Equal(PixelFormat.Format8bppIndexed, indexed.PixelFormat)
    End Sub

    <Fact>
    Sub RectangleAndEllipseSkinsShapeTheControl()
        ' Region.GetBounds needs a Graphics. The ellipse region is inset 5 pixels on each side:
        ' 200 - 10 = 190 by 40 - 10 = 30. Its point (6, 6) lies outside the curve, while the
        ' centre is inside.
        Using g = Bar.CreateGraphics()
            Bar.MakeRectangleSkin()
            Assert.Equal(New RectangleF(0, 0, 200, 40), Bar.Region.GetBounds(g))

            Bar.MakeEllipseSkin()
            Assert.Equal(New RectangleF(5, 5, 190, 30), Bar.Region.GetBounds(g))
            Assert.False(Bar.Region.IsVisible(6, 6))
            Assert.True(Bar.Region.IsVisible(100, 20))
        End Using
    End Sub

    ' The skin image: white but for a dark cross, so the region is the cross.
    Private Shared Function Cross() As Bitmap
        ' The result is a 7 by 5 white image with black in row 2 and column 3, so the expected
        ' region is exactly that cross.
        Dim skin = Filled(7, 5, Color.White)
        For x = 0 To 6
            skin.SetPixel(x, 2, Color.Black)
        Next
        For y = 0 To 4
            skin.SetPixel(3, y, Color.Black)
        Next
        Return skin
    End Function

    ''' <summary>
    ''' This check is shared by both custom-skin loaders. The bar takes the image's size, its
    ''' borders go off, and each pixel is in the region exactly when it is not white.
    ''' </summary>
    Private Sub AssertRegionIsTheCross(skin As Bitmap)
        Assert.Equal(New Size(7, 5), Bar.Size)
        Assert.False(Bar.Borders)
        Assert.Equal(BorderStyle.None, Bar.BackGround.BorderStyle)
        For x = 0 To 6
            For y = 0 To 4
                Assert.Equal(skin.GetPixel(x, y).ToArgb() <> Color.White.ToArgb(), Bar.Region.IsVisible(x, y))
            Next
        Next
    End Sub

    <Fact>
    Sub MakeCustomSkinByPathTakesTheImagesShape()
        Dim skin = Cross()
        ' Borders are turned on first so that AssertRegionIsTheCross shows the skin turns them
        ' off.
        Bar.SetBorderToOn()

        Bar.MakeCustomSkinByPath(SavedPng(skin))
        AssertRegionIsTheCross(skin)
        Assert.True(Bar.Visible)
    End Sub

    <Fact>
    Sub MakeCustomSkinImageTakesTheImagesShapeAndHonoursForceInvisible()
        Dim skin = Cross()
        ' With ForceInvisible set before skinning, the bar ends up hidden, while the by-path test
        ' without it leaves the bar visible.
        Bar.ForceInvisible = True

        Bar.MakeCustomSkinImage(skin)
        AssertRegionIsTheCross(skin)
        Assert.False(Bar.Visible)
    End Sub

    ''' <summary>Whether the colour shows anywhere on the bar on the screen.</summary>
    Private Function OnScreen(colour As Color) As Boolean
        ' Copies the bar's area from the real screen, so the result depends on the host form being
        ' shown and not covered by other windows.
        Using shot As New Bitmap(Bar.Width, Bar.Height)
            Using g = Graphics.FromImage(shot)
                g.CopyFromScreen(Bar.PointToScreen(Point.Empty), Point.Empty, Bar.Size)
            End Using
            For x = 0 To shot.Width - 1
                For y = 0 To shot.Height - 1
                    If shot.GetPixel(x, y).ToArgb() = colour.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    <Fact>
    Sub ThePercentageCaptionIsDrawnUntilDeactivated()
        ' 60 of 120 draws the caption in red, so red pixels appear over the bar.
        Bar.SetFillDirectionLeftToRight()
        Bar.ActivateAutoPercentage(Color.Red, Color.Yellow, True)
        Bar.SetValue(60, 120)
        Assert.True(OnScreen(Color.Red))

        Bar.DeActivateAutoPercentage()
        ' DoEvents lets the repaint after deactivation finish before the screen is read again.
        Application.DoEvents()
        Assert.False(OnScreen(Color.Red))
    End Sub

    ''' <summary>
    ''' The expected start of the about box, built from the same dApp value the control reads.
    ''' </summary>
    Private Shared ReadOnly About As String = "SubSonicBar: Something about SubSonicBar:" & vbCrLf & vbCrLf & "FullName: SubSonicBar.dll" & vbCrLf &
        "Release Date: " & Variables.dApp & vbCrLf & "App. Version: 1.1.0" & vbCrLf

    <Fact>
    Sub DoubleClickOnEitherLayerShowsTheAboutBox()
        ' OnDoubleClick is Protected on Control, so it is called through reflection to raise
        ' DoubleClick on each layer without a real mouse double-click.
        Dim onDoubleClick = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.StartsWith(About, Message(Sub() onDoubleClick.Invoke(Bar.BackGround, {EventArgs.Empty})))
        Assert.StartsWith(About, Message(Sub() onDoubleClick.Invoke(Bar.ForeGround, {EventArgs.Empty})))
        ' ParseExact throws, failing the test, unless the BuildDate metadata has the form
        ' yyyy-MM-dd.
        DateTime.ParseExact(Variables.dApp, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Sub

    <Fact>
    Sub WithNoKeyStoredTheFirstTickShowsTheAboutBoxAndStopsTheTimer()
        ' Timer1 is already running once the bar is shown. Setting its Interval to 1 brings the
        ' first tick almost at once. That tick shows the about box, stops the timer and leaves
        ' Unlock.Unlocked False.
        Assert.True(Bar.Timer1.Enabled)
        Assert.StartsWith(About, Message(Sub() Bar.Timer1.Interval = 1))
        Assert.False(Bar.Timer1.Enabled)
        Assert.False(Unlock.Unlocked)
    End Sub

    <Fact>
    Sub AKeyThatIsNotListedLeavesTheControlUnregistered()
        ' Passing this key to RegMe still leaves Unlock.Unlocked False.
        Unlock.RegMe("1234567890")
        Assert.False(Unlock.Unlocked)
    End Sub

End Class
